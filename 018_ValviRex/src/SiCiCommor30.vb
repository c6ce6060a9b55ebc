Option Strict Off
Option Explicit On

''' <summary>
''' ENQ, EOT, NAK, ACK and CAN name ASCII control characters.
''' </summary>
Public Enum SiCiCommActionType
    SendENQ
    SendEOT
    SendNAK
    SendACK
    SendCAN
    SendPackets
    ReceivePackets
    ReceiveEOT
End Enum

''' <summary>
''' Idle is 0, so an unset field reads as Idle.
''' </summary>
Public Enum SiCiCommContext
    Idle
    HailHub
    InitializeHub
    AlarmReturnCommand
    ReceiveAlarms
    SendProgramBuffer
    SendSensorBuffer
End Enum

''' <summary>
''' The byte the hub is expected to answer with.
''' </summary>
Public Enum SIResponse As Byte
    ACK = &H6
End Enum
