Imports AccServerCore.AccCoreFramework

''' <summary>
''' Base of ACCCommServer: the byte and logging helpers its pieces call on Me and that no piece
''' holds. Multi-byte values on the ACC wire are low byte first.
''' </summary>
Public MustInherit Class CommServerBase

    Public MustOverride Sub WriteToLog(ByVal parStr As String, Optional ByVal blnIsBlankLine As Boolean = False)

    ' Low (or high) byte of a 16-bit value
    Protected Function GetIntByte(ByVal Value As Integer, ByVal HighByte As Boolean) As Byte
        If HighByte Then Return CByte((Value >> 8) And 255)
        Return CByte(Value And 255)
    End Function

    Protected Function ACCGetByte(ByVal Value As Integer, Optional ByVal HighByte As Boolean = False) As Byte
        Return GetIntByte(Value, HighByte)
    End Function

    ' The mode/alarm flags: one bit each, in the order of structModeAlarms, bit 0 of buf(Start) first
    Protected Function ACCGetByte(ByVal buf() As Byte, ByVal Start As Integer) As structModeAlarms
        Dim MA As ValueType = New structModeAlarms
        Dim bit As Integer = 0
        For Each fld As System.Reflection.FieldInfo In GetType(structModeAlarms).GetFields()
            fld.SetValue(MA, (buf(Start + bit \ 8) And (1 << (bit Mod 8))) <> 0)
            bit += 1
        Next
        Return CType(MA, structModeAlarms)
    End Function

    ' Unsigned 16-bit value, low byte first
    Protected Function ACCGetUint(ByVal buf() As Byte, ByVal Start As Integer) As Integer
        Return buf(Start) + buf(Start + 1) * 256
    End Function

    Protected Function ACCGetInt16(ByVal buf() As Byte, ByVal Start As Integer) As Integer
        Return ACCGetUint(buf, Start)
    End Function

    ' Writes a sent (blnOut) or received buffer to the comm log as hex
    Protected Sub LogABuff(ByVal buf() As Byte, ByVal blnOut As Boolean, ByVal blnIsBlankLine As Boolean)
        If buf Is Nothing Then Return
        Dim sb As New System.Text.StringBuilder(If(blnOut, "OUT: ", "IN:  "))
        For Each b As Byte In buf
            sb.Append(b.ToString("X2")).Append(" "c)
        Next
        WriteToLog(sb.ToString(), blnIsBlankLine)
    End Sub

    ' Tells the trace listeners which file the comm log now goes to
    Protected Sub sendLoggingEvent(ByVal logPath As String)
        Trace.WriteLine(logPath, "CommServerLog")
    End Sub

End Class
