' Runs a status window for an automatic sync: an indeterminate progress bar driven by a timer, and
' a ListView log of communication messages. Worker code passes each CommListenerItem to the public
' AddCommMSGToList, which moves the call onto the form's thread before the private overload builds
' and appends a coloured row. StartProgressBar and StopProgressBar switch the timer animation on
' and off. The Cancel button sets ComCancelled on the assigned CommunicationManager and closes the
' form.
Imports L337Toolkit.UnexpectedExceptionHandler
Public Class frmAutoSyncStatus
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every Catch block in the form hands its exception to this handler, which is created with the
    ''' form's name, and each call passes False.
    ''' </summary>
    Private oUnhandledException As New L337Toolkit.UnexpectedExceptionHandler("frmAutoSyncStatus")


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This is set after InitializeComponent so that it overrides any start position set by the
        ' designer code.
        Me.StartPosition = FormStartPosition.CenterScreen
        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' The manager is reachable both through this public field and through the ComMGR property. The
    ''' form only uses it in btnCancel_Click, and does nothing there when it is Nothing.
    ''' </summary>
    Public WithEvents _ComMGR As CommunicationManager
    ''' <summary>
    ''' A Forms timer raises Tick on the UI thread, and the Interval is not set here, so the default
    ''' applies.
    ''' </summary>
    WithEvents _tmr As New System.Windows.Forms.Timer
    ''' <summary>
    ''' dblProgBar is not reset here, so the animation resumes from its last value. The bar shows 0
    ''' only until the next tick.
    ''' </summary>
    Public Sub StartProgressBar()
        Try

            _tmr.Start()
            SetProgBarPercentage(0)
            Me.Refresh()
        Catch ex As Exception
            oUnhandledException.HandleException(ex, False)
        End Try
    End Sub
    Public Sub StopProgressBar()
        Try
            _tmr.Stop()
            SetProgBarPercentage(0)
            Me.Refresh()
        Catch ex As Exception
            oUnhandledException.HandleException(ex, False)
        End Try
    End Sub
    Public Property ComMGR() As CommunicationManager
        Get
            Return _ComMGR

        End Get
        Set(ByVal Value As CommunicationManager)
            _ComMGR = Value
        End Set
    End Property

#Region " LVW Report "

    ''' <summary>
    ''' The signature matches the private overload below, so Invoke can call it with a six-element
    ''' argument array in this order.
    ''' </summary>
    Private Delegate Sub AddCommMSGToListCallback(ByVal indentVal As Integer, ByVal timeVal As DateTime, ByVal strMSG As String, _
                                        ByVal msgType As CommMSGType_e, ByVal osite As Object, ByVal octlr As Object)

    ''' <summary>
    ''' Builds one row with the columns time, message, site and controller. Three message types
    ''' (SendingMSGInitial, FinishedOkay and FinishedFailure) first insert an empty row to separate
    ''' groups, then add a bold row. LineFeed gives a row with an empty time column.
    ''' </summary>
    Private Sub AddCommMSGToList(ByVal indentVal As Integer, ByVal timeVal As DateTime, ByVal strMSG As String, _
                                        ByVal msgType As CommMSGType_e, ByVal osite As Object, ByVal octlr As Object)
        Try
            Dim i As Short
            Dim itm As System.Windows.Forms.ListViewItem
            Dim sIndent As String


            If strMSG Is Nothing Then strMSG = ""

            Select Case msgType
                Case CommMSGType_e.SendingMSG
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.ForeColor = Color.Black
                Case CommMSGType_e.SendingMSGInitial
                    itm = New System.Windows.Forms.ListViewItem("")
                    Me.lvwReport.Items.Add(itm)
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.Font = New Font(Me.Font, FontStyle.Bold)
                    itm.ForeColor = Color.Black
                Case CommMSGType_e.Failure
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.ForeColor = Color.Red
                Case CommMSGType_e.Success
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.ForeColor = Color.Green
                Case CommMSGType_e.FinishedOkay
                    itm = New System.Windows.Forms.ListViewItem("")
                    Me.lvwReport.Items.Add(itm)
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.Font = New Font(Me.Font, FontStyle.Bold)
                    itm.ForeColor = Color.DarkSlateBlue
                Case CommMSGType_e.FinishedFailure
                    itm = New System.Windows.Forms.ListViewItem("")
                    Me.lvwReport.Items.Add(itm)
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.Font = New Font(Me.Font, FontStyle.Bold)
                    itm.ForeColor = Color.DarkRed
                Case CommMSGType_e.LineFeed
                    itm = New System.Windows.Forms.ListViewItem("")
                Case CommMSGType_e.SendingControllerMSG
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.Font = New Font(Me.Font, FontStyle.Bold)
                    itm.ForeColor = Color.Black
                Case CommMSGType_e.SendingHubMSG
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.Font = New Font(Me.Font, FontStyle.Bold)
                    itm.ForeColor = Color.Black
                Case CommMSGType_e.ComCancelled
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.Font = New Font(Me.Font, FontStyle.Bold)
                    itm.ForeColor = Color.Red
                Case CommMSGType_e.Connected
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.ForeColor = Color.Black
                Case Else
                    itm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    itm.ForeColor = Color.Black
            End Select
            ' sIndent starts as Nothing and i as 0, so indentVal 3 yields three spaces before the
            ' message. Zero or negative values add no indent.
            If indentVal > 0 Then


                Do Until i = indentVal
                    sIndent = " " + sIndent
                    i = i + 1
                Loop
                strMSG = sIndent & strMSG
            End If

            itm.SubItems.Add(strMSG)
            Dim strvalue As String
            Dim stroValue As String
            If Not osite Is Nothing Then
                strvalue = osite.ToString
            Else
                strvalue = ""
            End If

            ' A String is used as is, an ISystemDevice shows its fullname through a late-bound
            ' call, and anything else uses ToString. A failure here is swallowed and leaves
            ' stroValue Nothing, which becomes an empty cell below.
            If Not octlr Is Nothing Then
                Try
                    If TypeOf octlr Is String Then
                        stroValue = CType(octlr, String)

                    Else
                        If TypeOf octlr Is mdlDeclarations.ISystemDevice Then

                            stroValue = octlr.fullname

                        Else
                            stroValue = octlr.ToString
                        End If
                    End If
                Catch ex As Exception

                End Try
            Else
                stroValue = ""
            End If

            ' Each of the site and controller cells is always added, even if empty, so every row
            ' keeps the same column count.
            If Not strvalue Is Nothing Then
                If Len(strvalue) > 0 Then
                    itm.SubItems.Add(strvalue)
                Else
                    itm.SubItems.Add("")
                End If
            Else
                itm.SubItems.Add("")
            End If
            If Not stroValue Is Nothing Then
                If Len(stroValue) > 0 Then
                    itm.SubItems.Add(stroValue)
                Else
                    itm.SubItems.Add("")
                End If
            Else
                itm.SubItems.Add("")
            End If


            Me.lvwReport.Items.Add(itm)
            ' Scrolls to the newest row so the log follows the latest message.
            Dim i1 As Integer = Me.lvwReport.Items.Count - 1
            Me.lvwReport.EnsureVisible(CInt(i1))
        Catch ex As Exception
            oUnhandledException.HandleException(ex, False)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The timestamp is taken on the calling thread before marshaling, so the row shows when the
    ''' message arrived and not when the UI handled it. Control.Invoke is synchronous, so a worker
    ''' thread waits until the row has been added.
    ''' </summary>
    Public Sub AddCommMSGToList(ByVal indentVal As Integer, ByVal cli As CommListenerItem)
        Try

            Dim timeVal As DateTime = Now
            If cli Is Nothing Then Exit Sub
            Dim strMSG As String = cli.Message
            Dim msgType As CommMSGType_e = cli.CommMSGType
            Dim osite As Object = cli.SiteRef
            Dim octlr As Object = cli.ControllerRef

            If Me.InvokeRequired Then
                Dim d As New AddCommMSGToListCallback(AddressOf AddCommMSGToList)
                Me.Invoke(d, New Object() {indentVal, timeVal, strMSG, msgType, osite, octlr})
            Else
                AddCommMSGToList(indentVal, timeVal, strMSG, msgType, osite, octlr)
            End If
        Catch ex As Exception
            oUnhandledException.HandleException(ex, False)
        End Try

    End Sub
    ''' <summary>
    ''' Only sets the cancel flag and closes the form; how the sync reacts to the flag is up to
    ''' CommunicationManager.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If ComMGR IsNot Nothing Then
            ComMGR.ComCancelled = True
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Holds the animated bar position across timer ticks; only _tmr_Tick advances or wraps it.
    ''' </summary>
    Dim dblProgBar As Double
    Delegate Sub SetProgBarPercentageCallBack(ByVal dblVal As Double)
    ''' <summary>
    ''' Ticks arrive on the UI thread and take the direct branch; Start/StopProgressBar may be
    ''' called from elsewhere and use the Invoke branch.
    ''' </summary>
    Private Sub SetProgBarPercentage(ByVal dblVal As Double)
        Try
            ' Determine whether the caller (the form and the ProgressBar) are on the
            ' same thread.

            If (Me.CtlProgressBar1.InvokeRequired) Then

                ' Not on the same thread so invoke this same method using
                ' the main (starting) thread

                ' Create a new instance of the delegate 
                Dim d As New SetProgBarPercentageCallBack(AddressOf SetProgBarPercentage)
                ' Invoke this method on the thread that created the form
                ' and pass the argument to it.
                Me.Invoke(d, New Object() {dblVal})
            Else

                ' Caller is on the same thread as the ProgressBar, so just
                ' let ProgressBar object do its thing.
                Me.CtlProgressBar1.Percentage = dblVal
            End If
        Catch ex As Exception
            oUnhandledException.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick adds 0.038. After 32 ticks the value is about 1.216, and the 33rd gives about
    ''' 1.254, which is over 1.25, so it wraps to 0 and the bar restarts.
    ''' </summary>
    Private Sub _tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tmr.Tick
        Try
            Me.dblProgBar += 0.038
            If Me.dblProgBar > 1.25 Then
                Me.dblProgBar = 0.0
            End If
            SetProgBarPercentage(Me.dblProgBar)
        Catch ex As Exception
            oUnhandledException.HandleException(ex, False)
        End Try
    End Sub

End Class
