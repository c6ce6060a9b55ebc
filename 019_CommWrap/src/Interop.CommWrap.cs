/*
 * Declares the .NET bindings for a COM serial-communications wrapper: a creatable COM class, its
 * property interface, the event interface it raises, and a managed sink that turns those events
 * into delegate calls. Every property is exposed as a get_/set_ method pair that shares one
 * DispId, and the runtime routes each call into the COM object, so none of these methods has a
 * managed body. Control comes back into .NET only through the event path. The COM object calls
 * OnComm on an object that implements __CommWrapper, and __CommWrapper_SinkHelper forwards that
 * call to whatever __CommWrapper_OnCommEventHandler is stored in its delegate field. Enumerated
 * settings use types from MSCommLib.
 */
namespace CommWrap
{
    /// <summary>
    /// The FHidden flag hides this type from type library browsers. ClassInterfaceType.None stops
    /// the runtime from generating a class interface, so COM reaches this object only through the
    /// __CommWrapper methods it implements.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __CommWrapper_SinkHelper : __CommWrapper
    {
        /// <summary>
        /// Integer cookie that the constructor sets to zero. Nothing in this class reads or changes
        /// it; it is public so that other code can store a value here alongside the sink.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Target of every OnComm callback; null means no handler is attached. It is a public field
        /// with no locking, so attaching or detaching while the COM side is firing can race with
        /// the null check in OnComm.
        /// </summary>
        public __CommWrapper_OnCommEventHandler m_OnCommDelegate;

        /// <summary>
        /// Entry point the COM object calls when it raises its single event. The call takes no
        /// arguments, so a handler learns only that the event fired. Any detail must be read back
        /// from the wrapper object itself.
        /// </summary>
        public void OnComm()
        {
            // The null check makes an unattached sink a silent no-op instead of throwing
            // NullReferenceException back across the COM boundary. If the delegate is multicast,
            // each subscriber runs in turn on the calling thread. An exception from a subscriber
            // skips the rest and propagates to the COM caller.
            if (m_OnCommDelegate != null) { m_OnCommDelegate(); return; }
        }

        /// <summary>
        /// The constructor is internal, so only code in this assembly can create a sink. It starts
        /// with no handler and a zero cookie, so a new sink does nothing until its delegate field
        /// is assigned.
        /// </summary>
        internal __CommWrapper_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnCommDelegate = null;
        }
    }

    /// <summary>
    /// ComImport means instances are created through COM using the class GUID rather than by
    /// managed code. The ComSourceInterfaces string is a nul-separated list ended by a double nul;
    /// here it names one source interface, __CommWrapper. That is the event interface a sink must
    /// implement to receive OnComm.
    /// </summary>
    [System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("4BEEE7EC-B3D0-486D-AC5B-54E51A2B921F"), System.Runtime.InteropServices.TypeLibType((short)11), System.Runtime.InteropServices.ClassInterface((short)0), System.Runtime.InteropServices.ComSourceInterfaces("CommWrap.__CommWrapper\0\0")]
    public class CommWrapperClass : _CommWrapper, CommWrapper, __CommWrapper_Event
    {

        /// <summary>
        /// Each member is extern with InternalCall, so the runtime supplies the body and dispatches
        /// into the COM object. The DispId here is repeated on the matching setter below. Sharing
        /// the DispId is what makes the pair read and write one COM property, so changing either
        /// value splits the pair.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027089)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual short get_InBufferCount();

        /// <summary>
        /// Every setter takes its value by ref, marked In and Out. The value is marshaled to COM,
        /// and whatever COM leaves in it is copied back to the caller's variable. Callers must
        /// therefore pass an assignable variable, not a literal, and should not assume the variable
        /// still holds what they wrote.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027089)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_InBufferCount(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        /// <summary>
        /// bool properties cross the COM boundary using the runtime's default COM marshaling for
        /// Boolean. Managed code sees only true or false.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027088)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual bool get_EOFEnable();

        [System.Runtime.InteropServices.DispId(1745027088)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_EOFEnable(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        /// <summary>
        /// Returned as a 16-bit short, so every count or length property in this class is limited
        /// to the range -32768 to 32767. A larger value from the COM side would not fit this
        /// signature.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027087)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual short get_InPutLen();

        [System.Runtime.InteropServices.DispId(1745027087)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_InPutLen(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        /// <summary>
        /// Buffer sizes share the short range. Code that computes a size in int must narrow it
        /// before calling the setter, or the cast will wrap.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027086)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual short get_OutBufferSize();

        [System.Runtime.InteropServices.DispId(1745027086)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_OutBufferSize(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        /// <summary>
        /// Read and written with the same DispId pair as InBufferSize's setter below. The paired
        /// setter returns the value COM actually kept through its ref argument.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027085)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual short get_InBufferSize();

        [System.Runtime.InteropServices.DispId(1745027085)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_InBufferSize(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027084)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual short get_SThreshold();

        [System.Runtime.InteropServices.DispId(1745027084)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_SThreshold(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027083)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual bool get_DTRenable();

        [System.Runtime.InteropServices.DispId(1745027083)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_DTRenable(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        [System.Runtime.InteropServices.DispId(1745027082)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual bool get_RTSenable();

        [System.Runtime.InteropServices.DispId(1745027082)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_RTSenable(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        /// <summary>
        /// The string comes back as a BSTR that the marshaler converts to a managed string and then
        /// frees.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027081)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public extern virtual string get_Settings();

        /// <summary>
        /// The ref string goes out as a BSTR. Any replacement string COM writes into it is
        /// converted back into the caller's variable.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027081)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_Settings(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// Port number as a short. The port is chosen through this property pair rather than
        /// through a constructor argument.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027080)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual short get_CommPort();

        [System.Runtime.InteropServices.DispId(1745027080)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_CommPort(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        /// <summary>
        /// Marshaling as UnmanagedType.Struct makes the object a VARIANT. The runtime type of the
        /// result depends on what the COM object places in it, so callers must test or cast the
        /// returned object rather than assume a string or an array.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027079)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public extern virtual object get_PortInput();

        /// <summary>
        /// Also passed as a VARIANT by ref. Whatever object is supplied must be convertible to a
        /// VARIANT, or marshaling fails before the COM method runs.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027079)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_PortInput(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object p0);

        /// <summary>
        /// The Output pair uses the same VARIANT marshaling as PortInput. The value handed to the
        /// setter is converted according to its runtime type.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027078)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public extern virtual object get_Output();

        [System.Runtime.InteropServices.DispId(1745027078)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_Output(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object p0);

        [System.Runtime.InteropServices.DispId(1745027077)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual short get_RThreshold();

        [System.Runtime.InteropServices.DispId(1745027077)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_RThreshold(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027076)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual short get_OutBufferCount();

        [System.Runtime.InteropServices.DispId(1745027076)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_OutBufferCount(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        /// <summary>
        /// Port state is exposed as a plain bool property pair, so opening and closing are both
        /// done by calling the setter with a ref bool.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027075)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual bool get_PortOpen();

        [System.Runtime.InteropServices.DispId(1745027075)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_PortOpen(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        /// <summary>
        /// Enumerated properties use MSCommLib enum types. They marshal as their underlying
        /// integer, and the runtime does not check that the value is a defined member.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual MSCommLib.HandshakeConstants get_Handshaking();

        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_Handshaking(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref MSCommLib.HandshakeConstants p0);

        /// <summary>
        /// Exposes an MSCommLib.OnCommConstants value. This is the only typed state here that names
        /// events, which is useful to a handler since OnComm itself carries no arguments.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027073)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual MSCommLib.OnCommConstants get_CommEvent();

        [System.Runtime.InteropServices.DispId(1745027073)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_CommEvent(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref MSCommLib.OnCommConstants p0);

        /// <summary>
        /// Last property pair. Like the others, its setter returns through the ref argument the
        /// value the COM object leaves there.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual MSCommLib.InputModeConstants get_InputMode();

        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void set_InputMode(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref MSCommLib.InputModeConstants p0);
    }

    /// <summary>
    /// The property interface the class implements. No InterfaceType attribute is given, so the
    /// runtime treats it as dual. Callers may then bind through the vtable, where member order must
    /// match the COM definition, or through IDispatch, where the DispIds must match. Reordering,
    /// adding or removing members, or editing a DispId breaks one path or the other.
    /// </summary>
    [System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.TypeLibType((short)4304), System.Runtime.InteropServices.Guid("3209FBFD-F1BE-403D-BE08-3AF140772E17")]
    public interface _CommWrapper
    {

        /// <summary>
        /// Members mirror the class declarations one for one and in the same order. The class
        /// exposes them to managed callers that hold only this interface type.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027089)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short get_InBufferCount();

        [System.Runtime.InteropServices.DispId(1745027089)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_InBufferCount(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027088)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool get_EOFEnable();

        [System.Runtime.InteropServices.DispId(1745027088)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_EOFEnable(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        [System.Runtime.InteropServices.DispId(1745027087)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short get_InPutLen();

        [System.Runtime.InteropServices.DispId(1745027087)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_InPutLen(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027086)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short get_OutBufferSize();

        [System.Runtime.InteropServices.DispId(1745027086)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_OutBufferSize(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027085)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short get_InBufferSize();

        [System.Runtime.InteropServices.DispId(1745027085)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_InBufferSize(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027084)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short get_SThreshold();

        [System.Runtime.InteropServices.DispId(1745027084)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_SThreshold(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027083)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool get_DTRenable();

        [System.Runtime.InteropServices.DispId(1745027083)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_DTRenable(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        [System.Runtime.InteropServices.DispId(1745027082)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool get_RTSenable();

        [System.Runtime.InteropServices.DispId(1745027082)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_RTSenable(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        /// <summary>
        /// Same BSTR return marshaling as the class member. Each string-returning member needs the
        /// MarshalAs attribute so that the interface and class agree.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027081)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string get_Settings();

        [System.Runtime.InteropServices.DispId(1745027081)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_Settings(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string p0);

        [System.Runtime.InteropServices.DispId(1745027080)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short get_CommPort();

        [System.Runtime.InteropServices.DispId(1745027080)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_CommPort(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        /// <summary>
        /// VARIANT result, as in the class. Declaring it without MarshalAs here would not match the
        /// signature the class uses.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027079)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object get_PortInput();

        [System.Runtime.InteropServices.DispId(1745027079)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_PortInput(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object p0);

        [System.Runtime.InteropServices.DispId(1745027078)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object get_Output();

        [System.Runtime.InteropServices.DispId(1745027078)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_Output(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object p0);

        [System.Runtime.InteropServices.DispId(1745027077)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short get_RThreshold();

        [System.Runtime.InteropServices.DispId(1745027077)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_RThreshold(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027076)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short get_OutBufferCount();

        [System.Runtime.InteropServices.DispId(1745027076)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_OutBufferCount(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short p0);

        [System.Runtime.InteropServices.DispId(1745027075)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool get_PortOpen();

        [System.Runtime.InteropServices.DispId(1745027075)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_PortOpen(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref bool p0);

        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        MSCommLib.HandshakeConstants get_Handshaking();

        [System.Runtime.InteropServices.DispId(1745027074)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_Handshaking(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref MSCommLib.HandshakeConstants p0);

        [System.Runtime.InteropServices.DispId(1745027073)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        MSCommLib.OnCommConstants get_CommEvent();

        [System.Runtime.InteropServices.DispId(1745027073)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_CommEvent(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref MSCommLib.OnCommConstants p0);

        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        MSCommLib.InputModeConstants get_InputMode();

        /// <summary>
        /// The setter takes a ref enum, as everywhere else in this interface. Any implementer must
        /// keep the In and Out semantics.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void set_InputMode(
            [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref MSCommLib.InputModeConstants p0);
    }

    /// <summary>
    /// Event interface raised by the COM class and implemented by __CommWrapper_SinkHelper. Its
    /// single member is matched by DispId when the COM object fires the event, so the DispId on
    /// OnComm must stay as declared.
    /// </summary>
    [System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.TypeLibType((short)4240), System.Runtime.InteropServices.InterfaceType((short)2), System.Runtime.InteropServices.Guid("C53B2457-5CE7-4873-AF1C-4170933C6672")]
    public interface __CommWrapper
    {
        /// <summary>
        /// PreserveSig keeps the declared signature unchanged: the runtime does not rewrite the
        /// call into an HRESULT-returning form or translate failures into exceptions. Because the
        /// method returns void, the COM caller gets no result back from the handler.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnComm();
    }

    /// <summary>
    /// Handler type stored in the sink's delegate field. ComVisible(false) keeps it out of what COM
    /// sees. Its parameterless signature matches OnComm, so a handler gets no event data from the
    /// call.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CommWrapper_OnCommEventHandler();
}
