' Holds shared globals: a verify manager and a resource manager for localized strings.
' Localize(CultureInfo) sets the current thread's UI culture, which ResourceManager.GetString uses
' by default when the ID overloads look up their "_" plus ID keys.
Imports IMSCore
Imports System.Globalization
Imports System.Resources
Imports System.Reflection
Imports System.Threading
Imports GenericCommManager

Namespace Global.Globals
Module VerifyGlobals
    Friend VerifyMgr As New IMSCore.CVerifyMgr
End Module
End Namespace

Namespace Global.Globals
Module MultiLangStrings
    Dim m_strBaseName As String = I18n.GetString("MLST_IMSCORE_1986")
    ''' <summary>
    ''' The base name comes from an I18n lookup with ".MultiLang" appended, and the resources are
    ''' searched in this assembly.
    ''' </summary>
    Public ResourceMgr As New ResourceManager(m_strBaseName & ".MultiLang", Reflection.Assembly.GetExecutingAssembly)
    Public Languages() As String = {"en", "fr", "it", "es", "de"}

    Public Sub Localize(ByVal loc As CultureInfo)
        System.Threading.Thread.CurrentThread.CurrentUICulture = loc
    End Sub


    ''' <summary>
    ''' context is ignored. ID 42 looks up key "_42", and a missing key returns Nothing.
    ''' </summary>
    Public Function Localize(ByVal ID As Integer, Optional ByVal context As String = "") As String
        Dim strOut As String = ResourceMgr.GetString("_" & ID.ToString)

        Return strOut
    End Function


    Public Function LocalizeId(ByVal ID As Integer) As String
        Dim strOut As String = ResourceMgr.GetString("_" & ID.ToString)

        Return strOut
    End Function

End Module
End Namespace
