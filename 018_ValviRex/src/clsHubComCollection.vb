' Event handlers that feed the polling loops of clsHub: the timer handlers set tick flags or add
' 1000 ms to counters, DataReceived flags newly arrived bytes, and the pin handler reacts to
' carrier changes. None of them reads the port; they only change shared fields, and the waiting
' loops do the reading and reset the flags.
Imports System.Threading

Partial Public Class clsHub

#Region " Timer Event Handlers "

    ''' <summary>
    ''' Attached to _Tmr through Handles, so a timer assigned through PrimaryTimer still reaches it;
    ''' HailHub and HailLoopTest count and clear the flag.
    ''' </summary>
    Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _Tmr.Elapsed
        m_hailTick = True
    End Sub

    Private Sub modemTmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _modemTmr.Elapsed
        Try
            modemElapsedTime = modemElapsedTime + 1000
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This handler and the next three are attached with AddHandler to the per-call timers of
    ''' Send_and_HandleEOT, SendBuff, HailOK and ReceiveAlarms, and removed in their Finally blocks.
    ''' </summary>
    Private Sub Tmr_EotTick(ByVal sender As Object, ByVal e As EventArgs)
        m_EotTimer = m_EotTimer + 1000
    End Sub

    Private Sub Tmr_SendBufferTick(ByVal sender As Object, ByVal e As EventArgs)
        m_SendBufferTimer = m_SendBufferTimer + 1000
    End Sub

    Private Sub Tmr_AlarmCmdTick(ByVal sender As Object, ByVal e As EventArgs)
        m_alarmCmdTick = True
    End Sub

    Private Sub Tmr_AlarmTick(ByVal sender As Object, ByVal e As EventArgs)
        m_alarmTick = True
    End Sub

    Private Sub ParentCommServer_PostCommCancelled(ByVal sender As Object) Handles _parentCommServer.PostCommCancelled
    End Sub

#End Region

#Region " SerialPort Event Handlers "

    ''' <summary>
    ''' Waits 60 ms so more of a reply can reach the driver, then sets the flag the readers poll.
    ''' The waits in HailHub, HailOK, ReceiveAlarms, Send_and_HandleEOT and SendBuff see a reply
    ''' only after this call.
    ''' </summary>
    Public Sub DataReceived()
        Try
            'Property read for the sendbuffer
            RaiseEvent ACCLEDchange(True, False)
            delay_ms(60)
            SerialPortBytesReceived = True
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub OnSerialError(ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs)
        'Not event code is investigated here.  No implementation coded
        Try
            RaiseEvent MessagePost(Me, "CommPort Error : oCommport_ErrorReceived : EventType = " & e.EventType.ToString & " : @ " & Now.ToString)
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    Friend Sub OnPinChanged(ByVal e As System.IO.Ports.SerialPinChangedEventArgs)
        Dim returnStr As String
        Try
            Select Case e.EventType
                Case IO.Ports.SerialPinChange.Break
                    'Break is set
                    Exit Sub

                ' Only a carrier change during a live link matters, and only a modem link then
                ' clears CarrierDetect, which makes the next send reconnect; a hardwired link
                ' ignores it.
                Case IO.Ports.SerialPinChange.CDChanged
                    'Change in carrier detect
                    If CarrierDetect Then
                        'change the connection flag for communication lost
                        If ComType = IMSCore.IMMSEnums.CommType_e.Modem Then
                            CarrierDetect = False
                        End If

                        Try
                            If ComType = IMSCore.IMMSEnums.CommType_e.Modem Then
                                returnStr = "<Carrier Detect Change signal changed state while communicating> @ " & Now
                                RaiseEvent MessagePost(Me, returnStr)
                            End If
                        Catch ex As Exception
                        End Try

                        Exit Sub
                    End If

                Case IO.Ports.SerialPinChange.CtsChanged
                    'Change in Clear To Send state
                    Exit Sub

                Case IO.Ports.SerialPinChange.DsrChanged
                    'Change in Data Set Ready state
                    Exit Sub
                Case IO.Ports.SerialPinChange.Ring
                    'Ring signal detected
            End Select
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try

    End Sub

#End Region

End Class
