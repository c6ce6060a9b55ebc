' Declares a millisecond timer import from winmm and a blocking delay. Waits up to 2000 ms are one
' sleep; longer waits sleep in 50 ms slices and pump Windows messages between slices when
' IsMessageThread reports true.
Option Strict On

Module mdlShared

    Public Declare Function timeGetTime Lib "winmm.dll" () As Integer

    Public Sub delay_ms(ByVal ms_count As Long)
        Try
            If ms_count <= 2000 Then
                System.Threading.Thread.Sleep(CInt(ms_count))
            Else
                Dim i As Integer
                ' Integer division drops any remainder: 2030 ms gives 40 slices, so 2000 ms in
                ' total.
                For i = 1 To CInt(ms_count \ 50)
                    System.Threading.Thread.Sleep(50)
                    If AccServerCore.AccCoreFramework.AccCore.IsMessageThread() Then System.Windows.Forms.Application.DoEvents()
                Next i
            End If
        Catch ex As System.Exception
        End Try
    End Sub

End Module
