Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Resolves the program and data folders of the running product.
''' </summary>
Public Class ProgramPaths

    ' Contains the subfolder used in the application data folders of both the current user and
    ' all users.
    Private Const COMPANY_NAME As [String] = "GarviNia"

    ''' <summary>
    ''' Name of the entry assembly without its extension. This throws when there is no managed entry
    ''' assembly.
    ''' </summary>
    Public Shared Function ExeName() As [String]
        Dim ThisAssemblyName As AssemblyName
        Dim ThisAssembly As Assembly

        ThisAssembly = System.Reflection.Assembly.GetEntryAssembly()
        ThisAssemblyName = ThisAssembly.GetName

        Return ThisAssemblyName.Name
    End Function


    ''' <summary>
    ''' Data path for this product
    ''' </summary>
    ''' <returns>Data directory for this product</returns>
    Public Shared Function DataPathName() As String
        Try
            ' For an entry assembly named App, this gives <CommonApplicationData>\<company>\App.
            ' On failure it returns "Error: ", which is not a path, so callers must check for it.
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\" + COMPANY_NAME + "\" + ExeName()
        Catch ex As Exception
            Return "Error: "
        End Try
    End Function


    Public Shared Function ExePath() As String
        Dim path As String
        Try
            path = Application.StartupPath
            Return path
        Catch ex As Exception
            ' Callers get "Error: " instead of an exception.
            Return "Error: "
        End Try
    End Function
End Class
