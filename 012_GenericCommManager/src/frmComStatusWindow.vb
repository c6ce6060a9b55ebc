' Drives a Windows Forms status window for a communication run against a comm server. It shows
' timestamped, colour-coded message rows in a list view, a summary list, LED and progress-bar
' indicators, and buttons for print, Excel export and log files. Server threads feed rows through
' the public AddCommMSGToList overloads, AddControllerMessage and AddHubMessage; these marshal
' onto the UI thread with Invoke before the private Object-typed overload builds the ListViewItem.
' Assigning ComMGR hooks the server's LED event and uses the interface the server implements to
' choose which progress bars and timers run. Print and export rebuild their rows from the server's
' last transmission report, not from the list view, and every close path flags the server as
' cancelled.
Imports Infragistics.Win.UltraWinGrid.DocumentExport
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports GenericCommManager.mdlDeclarations

Partial Public Class frmComStatusWindow
    Implements ControllerEmulation.IGetDataSourceForPrinting

#Region " Windows Generated Code "

    ''' <summary>
    ''' Builds the designer controls first, then sets the runtime state that the rest of the form
    ''' depends on: a hidden printer control, single-row selection in the report list, a disabled OK
    ''' button and a stopped activity timer.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _ctlUltraReportPrinter = New ctlUltraReportPrinter
        ' The printer control is never shown on its own; it only supplies the preview dialog, the
        ' grid and the Excel exporter used by btnPrint_Click and btnExport_Click.
        _ctlUltraReportPrinter.Visible = False

        Me.lvwReport.MultiSelect = False

        ' OK stays disabled until DisplayReportButton runs at the end of a run, and stays disabled
        ' if HideOkayButton is set.
        Me.btnOkay.Enabled = False

        'SiCi user cannot view Acc comm log
        Me.btnViewAccCommLog.Enabled = False

        ' The 50 ms interval belongs to tmrProgressBar, which StartAnimation and
        ' ConfigureFormForServerActivityType turn on; its Tick handler does no work.
        tmrProgressBar.Interval = 50
        ' The activity timer stays off until ConfigureFormForServerActivityType enables it for ACC
        ' or mixed servers; at 60 ms per tick it animates the ACC progress bar.
        _activityTMR.Enabled = False
        _activityTMR.Interval = 60


    End Sub

    ''' <summary>
    ''' Closes the form from outside (for example on application exit) and swallows any failure.
    ''' mIsForceClosing is True only while Close runs, so handlers that run during that close can
    ''' tell this path apart from a user close.
    ''' </summary>
    Public Sub ForceClose()
        Try
            mIsForceClosing = True
            Me.Close()
            mIsForceClosing = False
        Catch Exc As Exception
            'eat this error since user is exiting the app
        End Try
    End Sub

#End Region

#Region "Declarations"

    ''' <summary>
    ''' Raised by btnCancel_Click after the server has been flagged as cancelled and the LED reset,
    ''' just before the form closes.
    ''' </summary>
    Public Event CancelButtonPushed(ByVal sender As Object, ByVal args As System.EventArgs)

    Public Event PostCommListenerItem(ByVal sender As Object, ByVal cli As mdlDeclarations.CommListenerItem, _
                                     ByVal transType As CommServerActivityType_e)

    ''' <summary>
    ''' Declared WithEvents so _activityTMR_Tick receives its ticks; it is enabled and disabled by
    ''' the configure methods and stopped by StopAnimation.
    ''' </summary>
    Private WithEvents _activityTMR As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Position of the animated ACC progress bar; it rises 0.038 per tick and drops back to 0 once
    ''' it passes 1.25.
    ''' </summary>
    Private _progbarVal As Double
    Private ReadOnly mClassUnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("frmComStatusWindow")

    ''' <summary>
    ''' Set only by btnOkay_Click just before Close, so that a close caused by OK can be told apart
    ''' from other closes.
    ''' </summary>
    Private mDisableValidation As Boolean 'set when the OK button is clicked

    Private _priorTransmissionReportToReload As mdlDeclarations.CommTransmissionReport

    ''' <summary>
    ''' WithEvents reference to the hidden report printer control created in the constructor.
    ''' </summary>
    Private WithEvents _ctlUltraReportPrinter As ctlUltraReportPrinter

    ''' <summary>
    ''' Filled by GetDataSource on each print or export; mColInfoCollection is filled by the same
    ''' call and describes the four printed columns.
    ''' </summary>
    Private mListItemCollection As System.Collections.IList
    Private mColInfoCollection As ControllerEmulation.ColInfoCollection

    ''' <summary>
    ''' Last LED state assigned through the LEDStatus property; LED changes that arrive from the
    ''' server event update the LED control only, not this field.
    ''' </summary>
    Private mCurrentLEDStatus As mdlShared.LEDCommStatus_e = mdlShared.LEDCommStatus_e.Idle

    Private mIsForceClosing As Boolean = False

    ''' <summary>
    ''' When True, DisplayReportButton leaves OK disabled at the end of a run, so the window can
    ''' only be closed another way.
    ''' </summary>
    Public HideOkayButton As Boolean

#End Region

#Region "Properties"

    ''' <summary>
    ''' WithEvents so SetLEDStatus handles the server's LEDStatusCh event; replacing it through
    ''' ComMGR moves that subscription to the new server.
    ''' </summary>
    Private WithEvents _comMGR As mdlDeclarations.ICommServer
    Private mHasReportBeenShown As Boolean

    ''' <summary>
    ''' Assigning a non-Nothing report appends its rows to the current list without clearing it;
    ''' assigning Nothing only clears the field.
    ''' </summary>
    Public Property PriorReportToReload() As mdlDeclarations.CommTransmissionReport
        Get
            Return _priorTransmissionReportToReload
        End Get
        Set(ByVal Value As mdlDeclarations.CommTransmissionReport)
            _priorTransmissionReportToReload = Value

            If Value IsNot Nothing Then Me.AddCommMSGToList(Value, False)
        End Set
    End Property

    ''' <summary>
    ''' Overload taking string site and controller names. It marshals to the UI thread and then
    ''' passes the names through CObj so that overload resolution picks the Object-typed worker
    ''' rather than this method again.
    ''' </summary>
    Private Sub AddCommMSGToList(ByVal c As Integer, ByVal t As Date, ByVal txt As String, ByVal d As CommMSGType_e, _
                                       Optional ByVal Site As String = "", Optional ByVal Controller As String = "", Optional ByVal bold As Boolean = False)

        Try

            If InvokeRequired Then
                ' AddressOf resolves against the delegate's Object-typed signature, so the
                ' marshalled call also reaches the worker that builds the row.
                Dim d1 As New AddCommMessageDelegate(AddressOf AddCommMsgToList)
                Invoke(d1, New Object() {c, t, txt, d, Site, Controller, bold})
            Else
                AddCommMsgToList(c, t, txt, d, CObj(Site), CObj(Controller), bold)
            End If

        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Replays every listener item of a stored report into the list, keeping each item's own
    ''' recorded time and indent rather than stamping the current time.
    ''' </summary>
    Private Sub AddCommMSGToList(ByVal report As mdlDeclarations.CommTransmissionReport, ByVal clearList As Boolean)
        Dim strControllerName As String
        Dim cli As mdlDeclarations.CommListenerItem
        Dim msgType As CommMSGType_e
        Dim strSiteName As String
        Dim strMsg As String
        Dim t As DateTime
        Dim items As System.Collections.ArrayList
        Dim i As Integer

        Try
            If clearList Then
                lvwReport.Items.Clear()
            End If

            ' An empty report adds nothing, and with clearList it leaves the list blank.
            If report.ListenerItems.Count > 0 Then
                items = New System.Collections.ArrayList
                ' The loop works on the array produced by ToArray, not on the report's live
                ' collection.
                items.AddRange(report.ListenerItems.ToArray())
                For i = 0 To items.Count - 1
                    cli = CType(items(i), mdlDeclarations.CommListenerItem)
                    strMsg = cli.Message
                    msgType = cli.CommMSGType
                    strSiteName = cli.SiteName
                    strControllerName = cli.ControllerName
                    t = cli.Time
                    ' Passing string names selects the String overload, which handles thread
                    ' marshalling before the row is drawn.
                    AddCommMSGToList(cli.Indent, t, strMsg, msgType, strSiteName, strControllerName, False)
                Next
            End If

        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Setting this updates both the stored state and the LED control directly, without
    ''' marshalling, so it must be set from the UI thread (as btnCancel_Click does).
    ''' </summary>
    Public Property LEDStatus() As mdlShared.LEDCommStatus_e
        Get
            Return mCurrentLEDStatus
        End Get
        Set(ByVal Value As mdlShared.LEDCommStatus_e)
            mCurrentLEDStatus = Value
            CtlCommLEDs1.LEDStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Worker that must run on the UI thread. It builds one ListViewItem whose text is the time and
    ''' whose sub-items are the message, site and controller, in that order, matching the four
    ''' report columns. Some types also insert a blank spacer row first, and the list then scrolls
    ''' to the newest row.
    ''' </summary>
    Private Sub AddCommMsgToList(ByVal indentVal As Integer, ByVal timeVal As DateTime, ByVal strMsg As String, _
                                 ByVal msgType As CommMSGType_e, ByVal osite As Object, ByVal octlr As Object, _
                                 ByVal blnBold As Boolean)
        Dim iSpaces As Short
        Dim sPadding As String
        Dim indViz As Integer
        Dim listItm As System.Windows.Forms.ListViewItem
        Dim strControllerName As String

        Try

            ' A Nothing message becomes empty so the padding, Len and sub-item steps below work on
            ' a string.
            If (strMsg Is Nothing) Then
                strMsg = ""
            End If


            Select Case msgType

                Case CommMSGType_e.SendingMSG
                    ' Plain send rows are black, and bold only when the caller asks.
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.ForeColor = Color.Black
                    If blnBold = True Then
                        listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    End If

                Case CommMSGType_e.SendingMSGInitial
                    ' The start of a send block gets an empty spacer row above it, and its own row
                    ' is always bold.
                    listItm = New System.Windows.Forms.ListViewItem("")
                    Me.lvwReport.Items.Add(listItm)
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    listItm.ForeColor = Color.Black

                Case CommMSGType_e.Warning
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    ' Warnings use an orange RGB colour (255,153,102); they are bold only on
                    ' request.
                    listItm.ForeColor = Color.FromArgb(255, 153, 102)
                    If blnBold = True Then
                        listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    End If

                Case CommMSGType_e.Failure
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.ForeColor = Color.Red
                    If blnBold = True Then
                        listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    End If

                Case CommMSGType_e.Success
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.ForeColor = Color.Green
                    If blnBold = True Then
                        listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    End If

                Case CommMSGType_e.FinishedOkay

                    ' Both finished types insert a spacer row and are always bold; success is dark
                    ' slate blue and failure dark red.
                    listItm = New System.Windows.Forms.ListViewItem("")
                    Me.lvwReport.Items.Add(listItm)
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    listItm.ForeColor = Color.DarkSlateBlue

                Case CommMSGType_e.FinishedFailure
                    listItm = New System.Windows.Forms.ListViewItem("")
                    Me.lvwReport.Items.Add(listItm)
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    listItm.ForeColor = Color.DarkRed

                Case CommMSGType_e.LineFeed
                    ' LineFeed rows carry no time text, so they act as blank separators.
                    listItm = New System.Windows.Forms.ListViewItem("")

                Case CommMSGType_e.SendingControllerMSG
                    ' Controller, hub, cancelled and disabled rows are always bold, whatever
                    ' blnBold says; cancelled and disabled rows are red.
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    listItm.ForeColor = Color.Black

                Case CommMSGType_e.SendingHubMSG
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    listItm.ForeColor = Color.Black

                Case CommMSGType_e.ComCancelled
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    listItm.ForeColor = Color.Red

                Case CommMSGType_e.Connected
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.ForeColor = Color.Black
                    If blnBold = True Then
                        listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    End If
                Case CommMSGType_e.ComDisabled
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    listItm.ForeColor = Color.Red

                Case Else
                    ' Any other message type falls back to the plain black style, bold on request.
                    listItm = New System.Windows.Forms.ListViewItem(timeVal.ToLongTimeString)
                    listItm.ForeColor = Color.Black
                    If blnBold = True Then
                        listItm.Font = New Font(Me.Font, FontStyle.Bold)
                    End If
            End Select

            'Indent listview display line to represent NIM SIO --
            'Port -- Controller heirarchey
            If indentVal > 0 Then
                ' Prepends one space per indent level, so an indent of 3 turns "Port 1" into "
                ' Port 1". Zero or negative indents skip the loop.
                Do Until iSpaces = indentVal
                    sPadding = " " & sPadding
                    iSpaces = iSpaces + 1
                Loop
                strMsg = sPadding & strMsg
            End If
            ' A row with an empty message also loses its time text, because SubItems(0) is the
            ' item's own text; blank messages therefore show as fully empty rows.
            If Len(strMsg) = 0 Then
                If listItm.SubItems.Count > 0 Then
                    listItm.SubItems(0).Text = ""
                End If
            End If

            listItm.SubItems.Add(strMsg)

            'Convert Site and Controller objects to String names
            Dim strSiteName As String
            If osite IsNot Nothing Then
                strSiteName = osite.ToString
            Else
                strSiteName = ""
            End If

            If octlr IsNot Nothing Then
                Try
                    If TypeOf octlr Is String Then
                        strControllerName = CType(octlr, String)
                    ElseIf TypeOf octlr Is mdlDeclarations.ISystemDevice Then
                        ' Devices show their fullname, which is read through a late-bound member
                        ' call on the Object parameter.
                        strControllerName = octlr.fullname
                    Else
                        strControllerName = octlr.ToString()
                    End If

                Catch exc As Exception
                    'trap exceptions and continue
                End Try
            Else
                strControllerName = ""
            End If

            ' Site and controller columns always get a sub-item, empty when there is no name, so
            ' every row keeps the four-column shape.
            If strSiteName IsNot Nothing Then
                If Len(strSiteName) > 0 Then
                    listItm.SubItems.Add(strSiteName)
                Else
                    listItm.SubItems.Add("")
                End If
            Else
                listItm.SubItems.Add("")
            End If


            If strControllerName IsNot Nothing Then
                If Len(strControllerName) > 0 Then
                    listItm.SubItems.Add(strControllerName)
                Else
                    listItm.SubItems.Add("")
                End If
            Else
                listItm.SubItems.Add("")
            End If

            ' Adds the row and scrolls to the last index so the newest message stays visible
            ' during a run.
            Me.lvwReport.Items.Add(listItm)
            indViz = lvwReport.Items.Count - 1
            lvwReport.EnsureVisible(indViz)

        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a listener item, stamped with the current time rather than cli.Time. It passes the
    ''' item's SiteRef and ControllerRef objects, so a device controller is shown by its fullname. A
    ''' Nothing item is ignored.
    ''' </summary>
    Public Sub AddCommMSGToList(ByVal indentVal As Integer, ByVal cli As CommListenerItem)
        Try
            Dim t As DateTime = Now

            If cli Is Nothing Then
                Return
            End If

            Dim strVal As String = cli.Message
            Dim msgType As CommMSGType_e = cli.CommMSGType
            Dim oSite As Object = cli.SiteRef
            Dim oCtlr As Object = cli.ControllerRef

            ' Invoke waits until the UI thread has added the row, so messages from one worker
            ' thread appear in call order.
            If InvokeRequired Then 'must assume we are in a different thread
                Dim d As New AddCommMessageDelegate(AddressOf AddCommMsgToList)
                Invoke(d, New Object() {indentVal, t, strVal, msgType, oSite, oCtlr, cli.BoldOverride})
            Else
                AddCommMsgToList(indentVal, t, strVal, msgType, oSite, oCtlr, cli.BoldOverride)
            End If

        Catch exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(exc, False)
        End Try
    End Sub


    ''' <summary>
    ''' General entry point for callers on any thread; it stamps the message with the current time
    ''' before marshalling to the worker.
    ''' </summary>
    Public Sub AddCommMSGToList(ByVal indentVal As Integer, ByVal strVal As String, ByVal msgType As CommMSGType_e, _
                                Optional ByVal oSite As Object = Nothing, Optional ByVal oCtlr As Object = Nothing, Optional ByVal blnBold As Boolean = False)
        '--------------------------------------------------------
        'based on message type - add time to message on listview
        'display.
        '--------------------------------------------------------
        Dim t As Date
        Try
            t = Now

            If InvokeRequired Then 'must assume we are in a different thread
                Dim d As New AddCommMessageDelegate(AddressOf AddCommMsgToList)
                Invoke(d, New Object() {indentVal, t, strVal, msgType, oSite, oCtlr, blnBold})
            Else
                AddCommMsgToList(indentVal, t, strVal, msgType, oSite, oCtlr, blnBold)
            End If

        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the printing data source from LastCommTransmissionReport rather than from what the
    ''' list view shows. As a side effect it rebuilds mColInfoCollection, which btnPrint_Click and
    ''' btnExport_Click check next. If anything throws (for example when there is no report), the
    ''' handler runs and the function returns Nothing.
    ''' </summary>
    Public Function GetDataSource() As System.Collections.IList Implements ControllerEmulation.IGetDataSourceForPrinting.GetDataSource

        Try

            Dim oColInfo As ControllerEmulation.ColInfoForPrinting
            Dim ci As System.Globalization.CultureInfo
            Dim strShrtTimePattern As String
            Dim i As Byte

            'Add column layout info to printer's collection of ColLayout info used
            'to create columns on printer.
            mColInfoCollection = New ControllerEmulation.ColInfoCollection
            ci = New System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            ' Column 0 is formatted with the current culture's long time pattern, which matches
            ' the ToLongTimeString text put in DisplayedTime.
            strShrtTimePattern = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
            ' One layout entry per list view column 0 to 3. Each takes its current on-screen
            ' width, and VisiblePosition runs 1 to 4 in the same order.
            For i = 0 To 3
                'Add a ColInfoForPrinting object representing the current column.
                oColInfo = New ControllerEmulation.ColInfoForPrinting
                Select Case i
                    Case 0
                        oColInfo.ColumnKey = "DisplayedTime"
                        oColInfo.Caption = "Time"
                        oColInfo.ColumnWidth = lvwReport.Columns(0).Width
                        oColInfo.DateTimeFormat = strShrtTimePattern
                    Case 1
                        oColInfo.ColumnKey = "Message"
                        oColInfo.Caption = "Message"
                        oColInfo.ColumnWidth = lvwReport.Columns(1).Width
                    Case 2
                        oColInfo.ColumnKey = "SiteName"
                        oColInfo.Caption = "Site"
                        oColInfo.ColumnWidth = lvwReport.Columns(2).Width
                    Case 3
                        oColInfo.ColumnKey = "ControllerName"
                        oColInfo.Caption = "Controller"
                        oColInfo.ColumnWidth = lvwReport.Columns(3).Width
                End Select

                oColInfo.VisiblePosition = i + 1

                'Add each ColInfoForPrinting to the ColInfoCollection of ColInfoForPrinting
                'objects representing the current columns(layout) in the listview.
                mColInfoCollection.Add(oColInfo)
            Next

            'Build a CollectionBase Dervived object of CommListenerPrintItems
            'the comm listener items to print and populate
            'its values from the Listener items.
            Dim oListenerPrintItemCollection As New CommListenerPrintItems
            Dim cli As CommListenerItem
            ' Listener rows come first, in report order, followed by the failure section if there
            ' is one.
            For Each cli In LastCommTransmissionReport.ListenerItems

                Dim oPrintItem As New CommListenerPrintItem
                oPrintItem.DisplayedTime = cli.Time.ToLongTimeString

                'Add space to the begining(indent) of ListenerItems that were
                'indented in the ListView display
                oPrintItem.Message = cli.Message.PadLeft(cli.Message.Length + cli.Indent, " "c)

                oPrintItem.SiteName = cli.SiteName
                oPrintItem.ControllerName = cli.ControllerName

                Dim strDate As String = cli.Time.ToShortDateString
                oListenerPrintItemCollection.Add(oPrintItem)

            Next

            'Build a PrintItem object representing the item in the failure
            'ListView and add it to a new instance of CommListenerPrintItems Object.
            If LastCommTransmissionReport.CommFailures.Count > 0 Then
                Dim intFailureDivider As New CommListenerPrintItem

                intFailureDivider.DisplayedTime = ""
                intFailureDivider.Message = "COMM FAILURES"
                intFailureDivider.SiteName = ""
                intFailureDivider.ControllerName = ""

                oListenerPrintItemCollection.Add(intFailureDivider)

                intFailureDivider = New CommListenerPrintItem
                intFailureDivider.DisplayedTime = ""
                intFailureDivider.Message = ""
                intFailureDivider.SiteName = ""
                intFailureDivider.ControllerName = ""

                oListenerPrintItemCollection.Add(intFailureDivider)

                Dim cif As CommFailureItem
                For Each cif In LastCommTransmissionReport.CommFailures
                    Dim oFailurePrintItem As New CommListenerPrintItem
                    oFailurePrintItem.DisplayedTime = cif.Time.ToLongTimeString
                    oFailurePrintItem.Message = "Command " & cif.Command & " failed"
                    oFailurePrintItem.SiteName = cif.SiteName
                    oFailurePrintItem.ControllerName = cif.ControllerName

                    oListenerPrintItemCollection.Add(oFailurePrintItem)
                Next
            End If
            Return oListenerPrintItemCollection
        Catch exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(exc, False)

        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the summary list: a blank line, the sync type, the command name, a separator and
    ''' the warning/failure count. It returns without doing anything when called off the UI thread,
    ''' so callers must already be on the UI thread. totalFailed of 0 shows in dark slate blue; any
    ''' other value shows in red.
    ''' </summary>
    Public Sub UpdateCommSummaries(ByVal rootCMD As CommAction, ByVal totalTransmitted As Int16, ByVal totalFailed As Int16)
        Dim lViewItm As System.Windows.Forms.ListViewItem
        Dim strFullCMD As String

        Try
            If InvokeRequired Then Exit Sub

            'handle root command name
            lvwCommSummary.Items.Clear()
            ' A Nothing root command shows as "-----".
            If rootCMD Is Nothing Then
                strFullCMD = "-----"
            Else
                strFullCMD = rootCMD.ToString
            End If

            lViewItm = New System.Windows.Forms.ListViewItem(vbLf)
            lvwCommSummary.Items.Add(lViewItm)

            ' Reads IsAutoSynch from the server, so ComMGR must be assigned before this is called.
            lViewItm = New System.Windows.Forms.ListViewItem("Type: " & CStr(IIf(_comMGR.IsAutoSynch, "Auto Sync", "Manual Sync")))
            lViewItm.ForeColor = Color.Black
            lViewItm.Font = New Font(Me.Font, FontStyle.Bold)
            lvwCommSummary.Items.Add(lViewItm)

            lViewItm = New System.Windows.Forms.ListViewItem("Command: ")
            lViewItm.ForeColor = Color.Black
            lViewItm.Font = New Font(Me.Font, FontStyle.Bold)
            lvwCommSummary.Items.Add(lViewItm)

            lViewItm = New System.Windows.Forms.ListViewItem(" --> " & strFullCMD)
            lViewItm.ForeColor = Color.Black
            lViewItm.Font = New Font(Me.Font, FontStyle.Bold)
            lvwCommSummary.Items.Add(lViewItm)

            lViewItm = New System.Windows.Forms.ListViewItem("- - - - - - - - - - - - - - - - - - - - - - - - - - - - -")
            lvwCommSummary.Items.Add(lViewItm)

            lViewItm = New System.Windows.Forms.ListViewItem("Warnings / Failures = " & totalFailed)
            lViewItm.ForeColor = IIf(totalFailed = 0, Color.DarkSlateBlue, Color.Red)
            lViewItm.Font = New Font(Me.Font, FontStyle.Bold)
            lvwCommSummary.Items.Add(lViewItm)

        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)

        End Try
    End Sub

    ''' <summary>
    ''' Picks the report from the server's Parent according to the interface it implements. ACC is
    ''' checked first, so a server implementing both interfaces uses the ACC parent. Any other
    ''' server, or Nothing, gives Nothing.
    ''' </summary>
    Public ReadOnly Property LastCommTransmissionReport() As mdlDeclarations.CommTransmissionReport
        Get
            If TypeOf ComMGR Is mdlDeclarations.IACCComServer Then
                Return CType(ComMGR, mdlDeclarations.IACCComServer).Parent.LastCommReport
            ElseIf TypeOf ComMGR Is mdlDeclarations.IConventionalCommServer Then
                Return CType(ComMGR, mdlDeclarations.IConventionalCommServer).Parent.LastCommReport
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Controller messages are added unindented and stamped with the current time.
    ''' </summary>
    Public Sub AddControllerMessage(ByVal msg As String, ByVal cmt As CommMSGType_e, Optional ByVal oSite As Object = Nothing, _
                                    Optional ByVal oCtlr As Object = Nothing, Optional ByVal blnBold As Boolean = False)
        Try
            AddCommMSGToList(0, msg, cmt, oSite, oCtlr, blnBold)
        Catch exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Hub messages are unindented, carry no controller and are never forced bold.
    ''' </summary>
    Public Sub AddHubMessage(ByVal msg As String, ByVal cmt As CommMSGType_e, ByVal oSite As Object)
        Try
            AddCommMSGToList(0, msg, cmt, oSite)
        Catch exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(exc, False)
        End Try
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Lets the server show its own summary box; a failure here goes to the handler with True
    ''' rather than False.
    ''' </summary>
    Private Sub btnReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReport.Click
        Try
            ComMGR.DisplayCommSummaryBox()
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, True)
        Finally
            '----------------------------------------------------------------
            'outta here
            '---------------------------------------------------------------
        End Try
    End Sub

    ''' <summary>
    ''' Flags the server first so running comms can stop, resets the LED, tells listeners, then
    ''' closes. The Closing handler sets the same flag again, which has no further effect.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            If ComMGR IsNot Nothing Then
                ComMGR.ComCancelled = True 'let server know we're aborting comms
            End If
            'Reset the LED status
            LEDStatus = mdlShared.LEDCommStatus_e.Idle
            RaiseEvent CancelButtonPushed(Me, New System.EventArgs)
            Me.Close()
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        Finally
            '----------------------------------------------------------------
            'outta here 
            '---------------------------------------------------------------
        End Try
    End Sub

    ''' <summary>
    ''' Maps the server's interface to an activity type: ACC interface gives ACC, conventional gives
    ''' legacy, and any other object gives Mixed. A Nothing server or an exception leaves the enum's
    ''' default value.
    ''' </summary>
    Private ReadOnly Property CommServerActivityType() As CommServerActivityType_e
        Get
            Try
                If ComMGR Is Nothing Then
                    Exit Property
                End If

                If TypeOf ComMGR Is mdlDeclarations.IACCComServer Then
                    'means ACC communication is occuring 
                    Return CommServerActivityType_e.ACCCommunication
                ElseIf TypeOf ComMGR Is mdlDeclarations.IConventionalCommServer Then
                    'means conventional communcation is occuring 
                    Return CommServerActivityType_e.LegacyCommunication
                Else
                    'means ACC and conventional communication is occuring 
                    Return CommServerActivityType_e.Mixed
                End If
            Catch Exc As Exception
                mClassUnexpectedExceptionHandler.HandleException(Exc, False)
            Finally
                '----------------------------------------------------------------
                'outta here 
                '----------------------------------------------------------------
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Resizes the form appropriately based on which protocol is in use.
    ''' </summary>
    Public Sub ConfigureFormForServerActivityType()
        Try
            Me.SuspendLayout()
            Me.lvwReport.Visible = True
            Me.pnlSummary.Visible = True

            If CommServerActivityType = mdlDeclarations.CommServerActivityType_e.ACCCommunication Then
                'set SiCi progress bar UI
                SiCiProgressBar.Visible = False

                'set ACC/TIX progress bar ui in
                AccProgBar.Visible = True
                comProgress.Visible = True

                'set comm led indicator ui in
                CtlCommLEDs1.Visible = True

                Me._activityTMR.Enabled = True
                Me.tmrProgressBar.Enabled = False

            ElseIf CommServerActivityType = mdlDeclarations.CommServerActivityType_e.LegacyCommunication Then
                'set SiCi progress bar UI
                SiCiProgressBar.Visible = True

                'set ACC/TIX progress bar ui in
                comProgress.Visible = False
                AccProgBar.Visible = False

                'set comm led indicator ui in
                CtlCommLEDs1.Visible = True

                Me._activityTMR.Enabled = False
                Me.tmrProgressBar.Enabled = True

            Else 'unanticipated - set both progress bar  UIs in
                'set SiCi progress bar UI
                SiCiProgressBar.Visible = True

                'set ACC/TIX progress bar ui in
                AccProgBar.Visible = True
                comProgress.Visible = True

                'set comm led indicator ui in
                CtlCommLEDs1.Visible = True

                Me.tmrProgressBar.Enabled = True
                Me._activityTMR.Enabled = True

            End If
            ' This line dereferences ComMGR and its ActiveCommand, so an unassigned server or
            ' command sends control to the handler.
            lblActiveCommandValue.Text = ComMGR.ActiveCommand.GetNameForGUI

            Me.ResumeLayout()
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        Finally
            '----------------------------------------------------------------
            'outta here 
            '----------------------------------------------------------------
        End Try
    End Sub

    ''' <summary>
    ''' Resizes the form appropriately based on which protocol is in use.
    ''' </summary>
    Public Sub ConfigureFormForServerActivityType(ByVal srvType As mdlDeclarations.CommServerActivityType_e)
        Try
            Me.SuspendLayout()
            Me.lvwReport.Visible = True
            Me.pnlSummary.Visible = True
            If srvType = mdlDeclarations.CommServerActivityType_e.ACCCommunication Then
                'set SiCi progress bar UI
                SiCiProgressBar.Visible = False
                'set ACC/TIX progress bar ui in
                AccProgBar.Visible = True
                comProgress.Visible = True
                'set comm led indicator ui in
                CtlCommLEDs1.Visible = True
                Me._activityTMR.Enabled = True
                Me.tmrProgressBar.Enabled = False
            ElseIf srvType = mdlDeclarations.CommServerActivityType_e.LegacyCommunication Then
                'set SiCi progress bar UI
                SiCiProgressBar.Visible = True
                'set ACC/TIX progress bar ui in
                comProgress.Visible = False
                AccProgBar.Visible = False

                'set comm led indicator ui in
                CtlCommLEDs1.Visible = True
                Me._activityTMR.Enabled = False
                Me.tmrProgressBar.Enabled = True
            Else 'unanticipated - set both progress bar  UIs in
                'set SiCi progress bar UI
                SiCiProgressBar.Visible = True
                'set ACC/TIX progress bar ui in
                AccProgBar.Visible = True
                comProgress.Visible = True
                'set comm led indicator ui in
                CtlCommLEDs1.Visible = True
                Me.tmrProgressBar.Enabled = True
                Me._activityTMR.Enabled = True
            End If
            Me.ResumeLayout()
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Setting the server immediately reconfigures the bars, timers and command label for its type,
    ''' so assign it before starting a run.
    ''' </summary>
    Public Property ComMGR() As mdlDeclarations.ICommServer
        Get
            Return _comMGR
        End Get
        Set(ByVal Value As mdlDeclarations.ICommServer)
            _comMGR = Value
            'now resize form to handle either COMM1 or new COMM Server
            ConfigureFormForServerActivityType()
        End Set
    End Property

    ''' <summary>
    ''' Called at the end of a run to unlock the report button, restore the cursor and re-enable the
    ''' closing buttons; mHasReportBeenShown records that this has happened.
    ''' </summary>
    Public Sub DisplayReportButton()
        Try
            btnReport.Visible = True
            btnReport.Enabled = True
            mHasReportBeenShown = True
            Me.Cursor = Cursors.Default
            If Not HideOkayButton Then btnOkay.Enabled = True
            btnCancel.Enabled = True
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the close as user-approved, then closes; the Closing handler still flags the server as
    ''' cancelled.
    ''' </summary>
    Private Sub btnOkay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOkay.Click
        Try
            mDisableValidation = True 'so we allow close
            Me.Close()
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every close path (OK, cancel, ForceClose or the window frame), so the server is
    ''' always told to stop. Errors are ignored because this can happen during application exit.
    ''' </summary>
    Private Sub frmComStatusWindow_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If ComMGR IsNot Nothing Then
                ComMGR.ComCancelled = True 'let server know we're aborting comms
            End If

        Catch Exc As Exception
            'skip on exiting app
        End Try
    End Sub

    Private Sub frmComStatusWindow_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Keeps the width fixed at 816 pixels while leaving the height free to change.
            If Me.Width <> 816 Then Me.Width = 816
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    Private Sub tmrProgressBar_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrProgressBar.Tick
        Try

        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Sets the LED control on its own thread; when called from another thread it re-invokes itself
    ''' through the delegate and waits for the UI thread.
    ''' </summary>
    Private Sub InvokeSetLEDStatus(ByVal s As mdlShared.LEDCommStatus_e)
        Try
            If CtlCommLEDs1.InvokeRequired Then
                'this msg will be received in a different thread so don't handle event in this thread
                Dim d As New SetLEDStatusCallBack(AddressOf InvokeSetLEDStatus)
                Invoke(d, New Object() {s})
            Else
                CtlCommLEDs1.LEDStatus = s
            End If
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Marshalling signature for the progress-bar message setter.
    ''' </summary>
    Public Delegate Sub SetMSGCallBack(ByVal strMSG As String)

    Public Delegate Sub SetProgBarPercentageCallBack(ByVal dblVal As Double)

    ''' <summary>
    ''' Sets the ACC bar position, marshalling to the UI thread first when needed; both the activity
    ''' timer and the LED event handler use it.
    ''' </summary>
    Private Sub SetACCProgBarPercentage(ByVal dblVal As Double)

        Try
            If AccProgBar.InvokeRequired = True Then
                Dim d As New SetProgBarPercentageCallBack(AddressOf SetACCProgBarPercentage)
                Invoke(d, New Object() {dblVal})
            Else
                AccProgBar.Percentage = dblVal
            End If

        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' SiCi counterpart of SetACCProgBarPercentage, used to reset the legacy bar.
    ''' </summary>
    Private Sub SetSiCiProgBarPercentage(ByVal dblVal As Double)

        Try
            If SiCiProgressBar.InvokeRequired = True Then
                Dim d As New SetProgBarPercentageCallBack(AddressOf SetSiCiProgBarPercentage)
                Invoke(d, New Object() {dblVal})
            Else
                SiCiProgressBar.Percentage = dblVal
            End If

        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Marshals the ACC bar caption onto the UI thread; the LED handler and the animation methods
    ''' rewrite this caption.
    ''' </summary>
    Private Sub SetACCProgBarMSG(ByVal strMSG As String)
        Try
            If AccProgBar.InvokeRequired = True Then
                Dim d As New SetMSGCallBack(AddressOf SetACCProgBarMSG)
                Invoke(d, New Object() {strMSG})
            Else
                AccProgBar.Message = strMSG
            End If

        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the bar or bars that match the server type to 0. It then sets the ACC caption
    ''' whatever the type and enables tmrProgressBar. The activity timer is not started here;
    ''' ConfigureFormForServerActivityType does that.
    ''' </summary>
    Public Sub StartAnimation(Optional ByVal progBarMSG As String = "Communicating ... ")
        Try
            Select Case CommServerActivityType
                Case mdlDeclarations.CommServerActivityType_e.ACCCommunication
                    'reset progress bar to zero percent
                    SetACCProgBarPercentage(0)
                Case mdlDeclarations.CommServerActivityType_e.LegacyCommunication
                    'reset progress bar to zero percent
                    SetSiCiProgBarPercentage(0)
                Case mdlDeclarations.CommServerActivityType_e.Mixed
                    'reset both progress bars to zero percent
                    SetACCProgBarPercentage(0)
                    SetSiCiProgBarPercentage(0)
            End Select
            SetACCProgBarMSG(progBarMSG)
            Me.tmrProgressBar.Enabled = True
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the bars as StartAnimation does and sets the idle caption. It disables tmrProgressBar
    ''' and stops the activity timer, which only runs again after ConfigureFormForServerActivityType
    ''' is called again (for example by assigning ComMGR).
    ''' </summary>
    Public Sub StopAnimation(Optional ByVal progBarMSG As String = "Idle .... ")
        Try
            Select Case CommServerActivityType
                Case mdlDeclarations.CommServerActivityType_e.ACCCommunication
                    'reset progress bar to zero percent
                    SetACCProgBarPercentage(0)
                Case mdlDeclarations.CommServerActivityType_e.LegacyCommunication
                    'reset progress bar to zero percent
                    SetSiCiProgBarPercentage(0)
                Case mdlDeclarations.CommServerActivityType_e.Mixed
                    'reset both progress bars to zero percent
                    SetACCProgBarPercentage(0)
                    SetSiCiProgBarPercentage(0)
            End Select

            SetACCProgBarMSG(progBarMSG)
            tmrProgressBar.Enabled = False
            _activityTMR.Stop()
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Signature of the Object-typed worker. Every AddressOf AddCommMsgToList in the form binds to
    ''' that overload through this type.
    ''' </summary>
    Private Delegate Sub AddCommMessageDelegate(ByVal indentVal As Integer, ByVal timeVal As Date, ByVal strMsg As String, _
                                                ByVal msgType As CommMSGType_e, ByVal osite As Object, ByVal octlr As Object, ByVal blnBold As Boolean)

    Private Delegate Sub SetLEDStatusCallBack(ByVal led As mdlShared.LEDCommStatus_e)

    ''' <summary>
    ''' Handles the server's LED event, which may arrive on a server thread, so each UI update goes
    ''' through the marshalling helpers. Idle also resets the ACC bar to 0; any other state only
    ''' changes the caption.
    ''' </summary>
    Private Sub SetLEDStatus(ByVal sender As Object, ByVal newStatus As mdlShared.LEDCommStatus_e) Handles _comMGR.LEDStatusCh
        Try
            'here we handle how long the go and stop signs are displayed.
            'when idle the stop sign will be displayed and when coms are ocuring the 
            'go sign will be displayed.
            InvokeSetLEDStatus(newStatus)

            If newStatus = mdlShared.LEDCommStatus_e.Idle Then
                SetACCProgBarPercentage(0)
                SetACCProgBarMSG("Idle ....")
            Else
                SetACCProgBarMSG("Communicating .... ")
            End If


        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub


    Private Sub frmComStatusWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Advances the ACC bar animation by 0.038 per 60 ms tick. Starting from 0, the 33rd tick
    ''' reaches about 1.254, which is over 1.25, so the value wraps to 0. One cycle therefore takes
    ''' roughly two seconds.
    ''' </summary>
    Private Sub _activityTMR_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _activityTMR.Tick
        Try
            _progbarVal = _progbarVal + 0.038

            If _progbarVal > 1.25 Then
                _progbarVal = 0
            End If
            SetACCProgBarPercentage(_progbarVal)
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, True)
        Finally
            '-------------------------------------------------------------------------
            'out'ta here.
            '-------------------------------------------------------------------------
        End Try
    End Sub

    ''' <summary>
    ''' GetDataSource must run first because it fills both collections. The preview opens only when
    ''' both are present and the printer control's CanShowPreview accepts them.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            mListItemCollection = GetDataSource()
            If mListItemCollection IsNot Nothing AndAlso Not mColInfoCollection Is Nothing AndAlso _
                          _ctlUltraReportPrinter.CanShowPreview(mListItemCollection, mColInfoCollection) Then
                _ctlUltraReportPrinter.UltraPrintPreviewDialog1.ShowDialog(CType(Me, System.Windows.Forms.IWin32Window))
            End If
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, True)
        End Try
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' This method will export the data in the grid to Excel.  It checks for a 
        ' valid file name, then calls the Export() method of the ExcelExporter object
        ' and opens the resulting file.

        Dim strFileToExport As String
        Dim dlgSave As SaveFileDialog
        Dim result As DialogResult

        dlgSave = New SaveFileDialog
        Try
            ' The default name is "CommReport_" plus the report date as zero-padded month, day and
            ' four-digit year (month 3, day 7 gives "0307" followed by the year), placed under the
            ' Data folder beside the executable.
            Dim FilePath As String = Application.StartupPath & "\Data"
            ' Reads LastCommReport directly from ComMGR, so a missing server or report sends
            ' control to the handler before the dialog opens.
            Dim reportDate As Date = Me.ComMGR.LastCommReport.ReportDate
            Dim strReportDate As String = Format(reportDate.Month, "00") & Format(reportDate.Day, "00") & _
            Format(reportDate.Year, "0000")
            Dim strFileName As String = "\CommReport_" & strReportDate

            dlgSave.DefaultExt = "xls"

            dlgSave.InitialDirectory = FilePath
            dlgSave.Filter = "Excel files (*.xls)|*.xls"

            FilePath = FilePath + strFileName
            dlgSave.FileName = FilePath
            result = dlgSave.ShowDialog(CType(Me, System.Windows.Forms.IWin32Window))

            Select Case result
                ' Negative dialog results fall through without exporting.
                Case System.Windows.Forms.DialogResult.Abort, System.Windows.Forms.DialogResult.Cancel, _
                System.Windows.Forms.DialogResult.Ignore, System.Windows.Forms.DialogResult.No, _
                System.Windows.Forms.DialogResult.Retry
                Case System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Yes

                    'Ensure that the user put in a file name before calling 
                    'export.
                    If dlgSave.FileName.Length > 0 Then
                        ' The chosen name replaces the default; FilePath is then used both for the
                        ' export and for opening the file.
                        FilePath = dlgSave.FileName 'use file name else file name supplied during .Filename assignment is ignored 

                        ' The same data checks as printing run before export, and the grid is
                        ' exported only if CanShowPreview accepts the data.
                        mListItemCollection = GetDataSource()
                        If mListItemCollection IsNot Nothing AndAlso Not mColInfoCollection Is Nothing AndAlso _
                                    _ctlUltraReportPrinter.CanShowPreview(mListItemCollection, mColInfoCollection) Then

                            'Export the document to Excel file format.  The file returned has the
                            'Excel .xls extension.
                            Me._ctlUltraReportPrinter.UltraGridExcelExporter1.Export( _
                                              Me._ctlUltraReportPrinter.UltraGrid1, FilePath)

                            'Open the exported file.
                            Try
                                ' Opens the exported file with its associated application; if that
                                ' fails, the error is ignored because the file has already been
                                ' written.
                                System.Diagnostics.Process.Start(FilePath)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
            End Select
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, True)
        Finally
            '-------------------------------------------------------------------------
            'out'ta here.
            '-------------------------------------------------------------------------
            Try
                ' The dialog is disposed on every path, including when export fails.
                If dlgSave IsNot Nothing Then dlgSave.Dispose()
            Catch Exc As Exception
                mClassUnexpectedExceptionHandler.HandleException(Exc, True)
            End Try
        End Try
    End Sub

    Private Sub btnSiCiCommLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSiCiCommLog.Click
        Try
            ' Opens the legacy comm log beside the executable with its associated application; if
            ' the file is missing, the click does nothing.
            Dim siciCommLogPath As String = Application.StartupPath & "\CommLog2.txt"
            If Not IO.File.Exists(siciCommLogPath) Then Exit Sub

            Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(siciCommLogPath)
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, True)
        Finally
            '-------------------------------------------------------------------------
            'out'ta here.
            '-------------------------------------------------------------------------
        End Try
    End Sub

    Private Sub btnViewAccCommLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnViewAccCommLog.Click
        Try
            ' Same as the legacy log button but for the ACC server's message log; the constructor
            ' disables this button.
            Dim accCommLogPath As String = Application.StartupPath & "\CommServerMessages.log"
            If Not IO.File.Exists(accCommLogPath) Then Exit Sub

            Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(accCommLogPath)
        Catch Exc As Exception
            mClassUnexpectedExceptionHandler.HandleException(Exc, True)
        Finally
            '-------------------------------------------------------------------------
            'out'ta here.
            '-------------------------------------------------------------------------
        End Try
    End Sub

#End Region

End Class
