' Finds images embedded in the executing assembly by the last two dot-separated parts of each
' manifest resource name, returning a Bitmap with magenta made transparent or an Icon. Wraps
' verification violations from the core framework in VerificationItem objects that turn their
' type, level and times into display strings through I18n. VerificationItems holds those wrappers
' in a CollectionBase list. IMMSGUIEnumerations supplies the navigation-mode and main-toolbar
' enumerations.
Imports System.Resources
Imports System.Reflection
Imports System.ComponentModel
Imports System.Text
Imports System.Management
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Permissions

Imports GenericCommManager.modBasicConvertors
Imports GenericCommManager.XmlCommandStrings
Imports L337Toolkit.ProgramExecution
Imports L337Toolkit.UnexpectedExceptionHandler
Imports IMSCore.CoreFramework
Imports IMMSGUI.IMMSGUIEnumerations

Public Module modGUISupport

    ''' <summary>
    ''' If no resource name matches, the loop ends without a Return and the function returns
    ''' Nothing, so callers must test the result.
    ''' </summary>
    Public Function GetEmbeddedImageResource(ByVal imageName As String, _
        ByVal resType As ImageResType_e) As Object
        'Embedded .bmp and .ico's internally have the hidden progid prefix of imagename.resfiletype. For example if the file regenDefault.bmp was
        'the image in the IMMSGUI project it has the hidden prog prefix of IMMSGUI.regenDefault.bmp. We know it is this when querying the resource stream names.
        'Each file is stored in the bundled application as output and we pull it out from there and reconstruct it from a filestream wrapping the bitmap or icon object.
        'Command buttons grab bitmaps, if that image bitmap has a magenta colored background it's made transparent
        Dim resNames() As String
        Dim resFileNameParts() As String
        Dim bmp As System.Drawing.Bitmap
        Dim m As System.Reflection.Assembly
        Dim x As Int32
        Dim ic As System.Drawing.Icon
        Dim stAssemblyName As String
        Dim strm As System.IO.Stream
        Dim narrowedImageResourceName As String
        Try

            m = System.Reflection.Assembly.GetExecutingAssembly
            stAssemblyName = m.GetName.Name.ToString
            resNames = m.GetManifestResourceNames
            For x = 0 To resNames.GetUpperBound(0)
                ' A Split limit of -1 keeps every part; for example "IMMSGUI.regenDefault.bmp"
                ' gives three parts with upper bound 2, so parts 1 and 2 rebuild
                ' "regenDefault.bmp" and the assembly prefix is dropped.
                resFileNameParts = Split(resNames(x), ".", -1, CompareMethod.Text)

                ' Only the Bitmap value selects the .bmp branch; every other resType value is
                ' matched against .ico names.
                Select Case resType
                    Case ImageResType_e.Bitmap
                        'Get out of here when we find it
                        narrowedImageResourceName = resFileNameParts(resFileNameParts.GetUpperBound(0) - 1) + "." + resFileNameParts(resFileNameParts.GetUpperBound(0))
                        ' For imageName "regenDefault" this matches "regenDefault.bmp" whatever
                        ' namespace prefix the resource carries, so the first resource with that
                        ' file name wins.
                        If narrowedImageResourceName = imageName + ".bmp" Then
                            strm = m.GetManifestResourceStream(resNames(x))
                            bmp = New System.Drawing.Bitmap(strm)
                            If bmp IsNot Nothing Then
                                ' Magenta pixels become transparent, which lets the bitmap show
                                ' the button's own background behind it.
                                bmp.MakeTransparent(Color.Magenta)
                                Return bmp
                            End If
                        End If

                    Case Else


                        narrowedImageResourceName = resFileNameParts(resFileNameParts.GetUpperBound(0) - 1) + "." + resFileNameParts(resFileNameParts.GetUpperBound(0))
                        If narrowedImageResourceName = imageName + ".ico" Then
                            strm = m.GetManifestResourceStream(resNames(x))
                            ic = New System.Drawing.Icon(strm)
                            If ic IsNot Nothing Then
                                Return ic
                            End If
                        End If
                End Select

            Next
        Catch ex As Exception
            ' Callers receive a plain Exception that carries only the original message, not its
            ' type or inner exception.
            Throw New System.Exception(ex.Message)
        End Try

    End Function

#Region "Verification Object Access and Holder Objects"

    ''' <summary>
    ''' Add accepts only VerificationItem, and AddRange silently skips any element of another type,
    ''' so a mixed collection adds only the matching items.
    ''' </summary>
    Public Class VerificationItems
        Inherits System.Collections.CollectionBase

        Public Sub Add(ByVal obj As VerificationItem)
            Me.InnerList.Add(obj)
        End Sub
        Public Sub AddRange(ByVal objs As System.Collections.ICollection)
            Dim m As Object
            For Each m In objs
                If TypeOf m Is VerificationItem Then Me.Add(DirectCast(m, VerificationItem))
            Next

        End Sub

        ''' <summary>
        ''' The indexer is typed Object, so its setter can put any value into the list, unlike Add.
        ''' </summary>
        Default Public Property Item(ByVal iindex As Integer) As Object
            Get
                Return Me.InnerList(iindex)
            End Get
            Set(ByVal Value As Object)
                Me.InnerList(iindex) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each instance wraps one violation. With no violation, the text properties return an empty
    ''' string, the time properties return "&lt;N/A&gt;" and ObjectRef returns Nothing.
    ''' </summary>
    Public Class VerificationItem
        Dim m_vio As IMSCore.CoreFramework.VerificationViolation

        Public Sub New(ByVal obj As IMSCore.CoreFramework.VerificationViolation)
            m_vio = obj
        End Sub

        Public ReadOnly Property EntityName() As String
            Get
                If m_vio Is Nothing Then Return ""
                Return m_vio.ObjectRef.ToString()
            End Get
        End Property

        Public ReadOnly Property ViolationType() As String
            Get
                If m_vio Is Nothing Then Return ""
                ' A violation type other than the two listed leaves the Get without a Return, so
                ' the property yields Nothing instead of a string.
                Select Case m_vio.ViolationType
                    Case IMSCore.CoreFramework.ViolationType_e.FlowViolation
                        Return GenericCommManager.I18n.GetString("FRMD_FLOW_332")
                    Case IMSCore.CoreFramework.ViolationType_e.NonWaterWindowViolation
                        Return GenericCommManager.I18n.GetString("FRMV_NONWATE_1065")
                End Select
            End Get
        End Property

        Public ReadOnly Property ViolationLevel() As String
            Get
                If m_vio Is Nothing Then Return ""
                ' Levels outside these four cases also return Nothing.
                Select Case m_vio.ViolationLevel
                    Case IMSCore.CoreFramework.ViolationLevel_e.SystemLevel
                        Return GenericCommManager.I18n.GetString("FRMV_SYSTEM_1078")
                    Case IMSCore.CoreFramework.ViolationLevel_e.SiteLevel
                        Return GenericCommManager.I18n.GetString("CTLL_SITE_271")
                    Case IMSCore.CoreFramework.ViolationLevel_e.ControllerLevel
                        Return GenericCommManager.I18n.GetString("CTLL_CONTROL_272")
                    Case IMSCore.CoreFramework.ViolationLevel_e.ProgramLevel
                        Return GenericCommManager.I18n.GetString("CTLA_PROGRAM_1213")
                End Select
            End Get
        End Property

        Public ReadOnly Property ViolationStart() As String
            Get
                If m_vio Is Nothing Then Return "<N/A>"
                Return m_vio.ViolationStart.ToString
            End Get
        End Property

        Public ReadOnly Property ViolationEnd() As String
            Get
                If m_vio Is Nothing Then Return "<N/A>"
                Return m_vio.ViolationEnd.ToString
            End Get
        End Property
        ''' <summary>
        ''' Browsable(False) hides the raw object reference from components that build their columns
        ''' or fields from browsable properties, while code can still reach it.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property ObjectRef() As Object
            Get
                If m_vio Is Nothing Then Return Nothing
                Return m_vio.ObjectRef
            End Get
        End Property

    End Class
#End Region

End Module

Public Class IMMSGUIEnumerations

    ''' <summary>
    ''' The first ten members count up from 0, from HomeScreen_e = 0 to Login = 9, and each alias
    ''' reuses one of those values; for example Reports and Report are both 7 and MonthForcast and
    ''' Month are both 8. Comparisons treat each pair as equal, and ToString of such a value may
    ''' return either name.
    ''' </summary>
    Public Enum NavMode_gui
        HomeScreen_e
        SystemProgramming_e
        SiteProgramming_e
        ControllerProgramming_e
        Overview_e
        Analysis_e
        Settings
        Report
        Month
        Login
        ' Other spellings the main form uses for the same screens
        Home = HomeScreen_e
        Program = SystemProgramming_e
        Overview = Overview_e
        Analysis = Analysis_e
        Reports = Report
        MonthForcast = Month
    End Enum


    ''' <summary>
    ''' The button values are the even numbers from 2 to 46, and notSet = 100 lies outside that
    ''' range, so it never equals a real button.
    ''' </summary>
    Public Enum GUIMainToolBar_gui

        homebutton = 2
        backbutton = 4
        printbutton = 6
        syncallbutton = 8
        savebutton = 10
        programbutton = 12
        overviewbutton = 14
        analysisbutton = 16
        loginbutton = 18
        settingsbutton = 20
        helpbutton = 22
        addbutton = 24
        deletebutton = 26
        verifybutton = 28
        exportbutton = 30
        reportbutton = 32
        monthbutton = 34
        waterbutton = 36
        alarmsbutton = 38
        notesbutton = 40
        nonWWbutton = 42
        retrievebutton = 44
        accflowsummary = 46

        notSet = 100

    End Enum

End Class
