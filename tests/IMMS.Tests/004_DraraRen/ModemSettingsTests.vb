Imports System.IO
Imports DraraRen
Imports Xunit

Public Class ModemSettingsTests
    <Fact>
    Public Sub DtrOptionIsSavedAndReadBackAndAnyOtherSavedAsD3()
        ' The settings live in the program's data folder, which the installed program has.
        Directory.CreateDirectory(GlobalUtility.GetCommonApplicationDataFolderPath())
        ' The current setting is saved here and written back in Finally, so the test leaves the
        ' machine's setting as it found it.
        Dim before As String = GlobalUtility.GetModemDTR()
        Try
            GlobalUtility.SetModemDTROption("&D2")
            Assert.Equal("&D2", GlobalUtility.GetModemDTR())
            GlobalUtility.SetModemDTROption("&D0")
            ' An option other than the ones kept is read back as &D3.
            Assert.Equal("&D3", GlobalUtility.GetModemDTR())
        Finally
            GlobalUtility.SetModemDTROption(before)
        End Try
    End Sub
End Class
