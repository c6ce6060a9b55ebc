Option Strict Off
Option Explicit On

Imports AccServerCore
Imports System.IO.Ports.SerialPort
Imports System.threading

Namespace Global.ab
Friend Class modQueue
    '   =======================================================================================
    '   CLASS MODQUEUE
    '   USED TO CHECK THE APPLICATIONS QUEUE FOR WINDOWS MESSAGES (I.E. MOUSE MOVE, KEYPRESS,
    '   ETC.)
    '
    '   1.  SET QUEUEUSED TO SPECIFY WHICH MESSAGES TO CHECK. IF IT IS NEVER SET,
    '       A DEFAULT QUEUE LEVEL OF ALL INPUTS IS USED.
    '   2.  CALL CHECKMESSAGEQUEUE TO CHECK FOR WINDOWS MESSAGES. DOEVENTS IS CALLED IF A
    '       MESSAGE IS WAITING IN THE QUEUE.
    '   =======================================================================================
    Private Const QS_HOTKEY As Integer = 128
    Private Const QS_KEY As Integer = 1
    Private Const QS_MOUSEBUTTON As Integer = 4
    Private Const QS_MOUSEMOVE As Integer = 2
    Private Const QS_PAINT As Integer = 32
    Private Const QS_POSTMESSAGE As Integer = 8
    Private Const QS_SENDMESSAGE As Integer = 64
    Private Const QS_TIMER As Integer = 16
    Private Const QS_MOUSE As Integer = 6
    Private Const QS_INPUT As Integer = 7
    Private Const QS_ALLEVENTS As Integer = 191
    Private Const QS_ALLINPUT As Integer = 255
    Private Const QS_MESSAGES As Integer = 72
    Private Const QS_STANDARD As Integer = 165

    ''' <summary>
    ''' Each value is a sum of the QS_ flags above: Standard &amp;HA5 = 165 = KEY 1 + MOUSEBUTTON 4
    ''' + PAINT 32 + HOTKEY 128; Messages &amp;H48 = POSTMESSAGE 8 + SENDMESSAGE 64; All_Events
    ''' &amp;HBF leaves out SENDMESSAGE.
    ''' </summary>
    Public Enum QueueMessagesUsed
        All_Inputs = &HFF
        All_Events = &HBF
        Standard = &HA5
        Messages = &H48
        InputOnly = &H7
        Mouse = &H6
        MouseMove = &H2
        Timer = &H10
    End Enum

    Private mlngQueueLevel As QueueMessagesUsed

    ' =======================================================================================
    Private Declare Function GetQueueStatus Lib "user32" (ByVal uFlags As Integer) As Integer
    ' =======================================================================================

    Public Sub New()
        mlngQueueLevel = QueueMessagesUsed.All_Inputs
    End Sub

    Public Property QueueUsed() As QueueMessagesUsed
        Get
            ' Returns the queue level that is checked
            Return mlngQueueLevel
        End Get
        Set(ByVal Value As QueueMessagesUsed)
            ' Sets the queue level that is checked
            mlngQueueLevel = Value
        End Set
    End Property

    ''' <summary>
    ''' GetQueueStatus reads only the calling thread's queue and is nonzero when a matching message
    ''' is queued or newly arrived, so DoEvents runs only then and only pumps the UI when called on
    ''' the UI thread.
    ''' </summary>
    Public Sub CheckMessageQueue()
        '   Checks queue for messages, calls doevents if a message is waiting
        If GetQueueStatus(mlngQueueLevel) <> 0 Then System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
End Namespace
