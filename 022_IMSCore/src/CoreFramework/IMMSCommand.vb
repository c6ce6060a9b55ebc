Imports IMSCore.CoreFramework.IMMSEnums
Imports System.Windows.Forms
Imports GenericCommManager.mdlDeclarations



Namespace CoreFramework
''' <summary>
''' Represents an operation that can be performed against a given IMMSCommander
''' </summary>
''' <remarks></remarks>
Public Class IMMSCommand
    'Can be used to create new imsobjects, delete imsobjects, Read Values, Write Values or create custom object

    Private lbl As String
    Private lev As IMMSCommandType_e
    Private cmd As IMMSMenuCommand_e
    Private objectReference As Object
    ''' <summary>
    ''' Backs Tag. It is separate from objectReference, so Tag and ObjectRef can hold different
    ''' objects.
    ''' </summary>
    Private att As Object
    Private att_portsettings As PortSettings

    ''' <summary>
    ''' Defaults are System level, None command and empty text, so DisplayText is never Nothing
    ''' after this constructor. The references start as Nothing.
    ''' </summary>
    Public Sub New()
        Me.lev = IMMSCommandType_e.System_e
        Me.cmd = IMMSMenuCommand_e.None_e
        Me.lbl = String.Empty
    End Sub
    ''' <summary>
    ''' displayTxt is stored as given, Nothing included.
    ''' </summary>
    Public Sub New(ByVal lev As IMMSCommandType_e, ByVal cmd As IMMSMenuCommand_e, ByVal displayTxt As String)
        Me.lbl = displayTxt
        Me.lev = lev
        Me.cmd = cmd
    End Sub

    Public Property Tag() As Object
        Get
            Return att
        End Get
        Set(ByVal Value As Object)
            att = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and returned here; nothing in this class reads it.
    ''' </summary>
    Public Property PortSettings() As PortSettings
        Get
            Return att_portsettings
        End Get
        Set(ByVal Value As PortSettings)
            att_portsettings = Value
        End Set
    End Property

    ''' <summary>
    ''' Attribute displayed to the user.
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Not modifiable by the user at runtime.</remarks>
    Public Property DisplayText() As String
        Get
            Return lbl
        End Get
        Set(ByVal Value As String)
            lbl = Value
        End Set
    End Property

    ''' <summary>
    ''' Attribute which holds a reference to an object which the command might be associated with.
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Not modifiable by the user at runtime.</remarks>
    Public Property ObjectRef() As Object
        Get
            Return Me.objectReference
        End Get
        Set(ByVal Value As Object)
            Me.objectReference = Value
        End Set
    End Property
    ''' <summary>
    ''' Represents an operation which can be performed against the given IMMSCommander object.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Command() As IMMSMenuCommand_e
        Get
            Return Me.cmd
        End Get
        Set(ByVal Value As IMMSMenuCommand_e)
            Me.cmd = Value
        End Set
    End Property

    ''' <summary>
    ''' Level and Command are independent; no combination of them is checked.
    ''' </summary>
    Public Property Level() As IMMSCommandType_e
        Get
            Return lev
        End Get
        Set(ByVal Value As IMMSCommandType_e)
            Me.lev = Value
        End Set
    End Property

End Class
End Namespace
