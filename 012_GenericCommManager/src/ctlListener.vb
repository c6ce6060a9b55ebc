' Shows a live, colour-coded log of communication messages in a details-style list view and reacts
' to events from the CommunicationManager assigned through ComMGR. Manager events may arrive on
' worker threads, so each handler passes its work to the UI thread with Invoke or BeginInvoke
' before touching any control. A run follows a fixed order. CommStarting clears the list and sets
' the buttons for an active run. Each PostCommListenerItem adds a row; the first post after a
' start or finish clears the list again and arms Cancel through _blnCmdSet. CommFinished shows the
' elapsed time and turns print and export back on. Print and export both rebuild a flat list of
' print items from the manager's last report, not from the rows on screen, and the control also
' serves as the list view's draw filter to add black borders.
Imports L337Toolkit
Imports ControllerEmulation
Imports System.IO

''' <summary>
''' The class implements IUIElementDrawFilter so UltraListView1 can route the drawing of its item
''' elements through GetPhasesToFilter and DrawElement; the constructor registers Me as the list
''' view's DrawFilter.
''' </summary>
Public Class ctlListener
    Implements Infragistics.Win.IUIElementDrawFilter

    ''' <summary>
    ''' Only the Items property reads this collection, and only ClearAll empties it; the rows on
    ''' screen are built from manager events, not from this collection.
    ''' </summary>
    Dim _items As CommListenerItems
    ''' <summary>
    ''' Nearly every Try block in the control passes its exception here with True. A few inner
    ''' blocks use empty Catch clauses instead, so failures there are silently dropped.
    ''' </summary>
    Dim _ex As New UnexpectedExceptionHandler("ctlListener")

    Public Property Items() As CommListenerItems
        Get
            Return _items
        End Get
        Set(ByVal value As CommListenerItems)
            _items = value
        End Set
    End Property

    ''' <summary>
    ''' Tells the list view which draw phases to send to DrawElement. Whole item elements and their
    ''' constituent parts both ask for BeforeDrawBorders. Any other element gets 0, an empty phase
    ''' set, so DrawElement is never called for it and it draws normally.
    ''' </summary>
    Public Function GetPhasesToFilter(ByRef drawParams As Infragistics.Win.UIElementDrawParams) As Infragistics.Win.DrawPhase Implements Infragistics.Win.IUIElementDrawFilter.GetPhasesToFilter

        ' So check the type.

        Dim ultraElement As Infragistics.Win.UIElement = drawParams.Element

        If TypeOf ultraElement Is Infragistics.Win.UltraWinListView.UltraListViewItemUIElement Then
            Return Infragistics.Win.DrawPhase.BeforeDrawBorders

        ElseIf TypeOf ultraElement Is Infragistics.Win.UltraWinListView.UltraListViewItemConstituentUIElementBase Then
            Return Infragistics.Win.DrawPhase.BeforeDrawBorders
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Called from the Load handler. It sets button captions, tooltips, label texts and the
    ''' progress bar message from localized strings looked up by key, and resets the status and
    ''' elapsed-time labels to their idle texts.
    ''' </summary>
    Private Sub TranslateText()
        Try
            ToolTip1.SetToolTip(btnHide, I18n.GetString("CTLL_HIDECOM_258"))
            btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
            ToolTip1.SetToolTip(btnCancel, I18n.GetString("CTLL_CANCELC_259"))
            btnExit.Text = I18n.GetString("FRMD_EXIT_160")
            ToolTip1.SetToolTip(btnExit, I18n.GetString("CTLL_EXITFOR_263"))
            btnPrint.Text = I18n.GetString("CTLL_PRINT_264")
            ToolTip1.SetToolTip(btnPrint, I18n.GetString("CTLL_PRINTRE_265"))
            btnSiCiCommLog.Text = I18n.GetString("FRMC_SICILOG_2060")
            ToolTip1.SetToolTip(btnSiCiCommLog, I18n.GetString("CTLL_VIEWSIC_2236"))
            btnViewAccCommLog.Text = I18n.GetString("CTLL_ACCLOG_266")
            ToolTip1.SetToolTip(btnViewAccCommLog, I18n.GetString("CTLL_VIEWACC_267"))
            btnExport.Text = I18n.GetString("CTLL_EXPORT_268")
            ToolTip1.SetToolTip(btnExport, I18n.GetString("CTLL_EXPORTR_269"))
            lblCommand.Text = I18n.GetString("CTLL_COMMAND_260")
            CtlProgressBar2.Message = I18n.GetString("CTLL_CANCELL_261")
            UltraListView1.MainColumn.Key = I18n.GetString("CTLL_TIME_262")
            lblStatusValue.Text = I18n.GetString("FRMA_IDLE_286")
            lblElapsedTime.Text = I18n.GetString("FRMD_DATA_2333")
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the grid look to the list. For a constituent part, it draws a black box around each
    ''' child element except the main text area. For a whole item row, it draws only the top and
    ''' bottom edges. It returns True in every case, which tells the list view that this phase was
    ''' handled here, so the control skips its own border drawing for these elements.
    ''' </summary>
    Public Function DrawElement(ByVal drawPhase As Infragistics.Win.DrawPhase, ByRef drawParams As Infragistics.Win.UIElementDrawParams) As Boolean Implements Infragistics.Win.IUIElementDrawFilter.DrawElement

        ' The element's bounds are used only by the whole-row branch below.
        Dim rect As Rectangle = drawParams.Element.Rect

        If TypeOf drawParams.Element Is Infragistics.Win.UltraWinListView.UltraListViewItemConstituentUIElementBase AndAlso drawPhase = Infragistics.Win.DrawPhase.BeforeDrawBorders Then

            ' Only the direct children of the part are visited. A child that is itself the main
            ' text area is skipped, and so is a child whose parent is that text area type.
            For Each elem As Infragistics.Win.UIElement In drawParams.Element.ChildElements
                If Not (TypeOf elem Is Infragistics.Win.UltraWinListView.UltraListViewMainItemTextAreaUIElement) Then
                    If elem.Parent IsNot Nothing AndAlso Not (TypeOf elem.Parent Is Infragistics.Win.UltraWinListView.UltraListViewMainItemTextAreaUIElement) Then
                        Dim rc As Rectangle = elem.Rect
                        drawParams.Graphics.DrawRectangle(Pens.Black, rc)
                    End If
                End If
            Next

        ElseIf TypeOf drawParams.Element Is Infragistics.Win.UltraWinListView.UltraListViewItemUIElement AndAlso _
            drawPhase = Infragistics.Win.DrawPhase.BeforeDrawBorders Then

            ' With a rect at (10,20) of size 100x16, this line runs from (10,20) to (110,20). The
            ' offset point becomes (10,36), so the second line runs from (10,36) to (110,36). The
            ' left and right sides are never drawn, so rows appear separated by horizontal rules
            ' only.
            drawParams.Graphics.DrawLine(Pens.Black, rect.Location, New Point(rect.Right, rect.Top))
            Dim p As Point = rect.Location
            p.Offset(0, rect.Height)
            drawParams.Graphics.DrawLine(Pens.Black, p, New Point(rect.Right, rect.Bottom))
        End If
        Return True

    End Function

    ''' <summary>
    ''' Empties both the Items collection and the visible rows. Items must already be assigned;
    ''' otherwise the call fails into the handler before the list view is cleared.
    ''' </summary>
    Private Sub ClearAll()
        Try
            Items.Clear()
            UltraListView1.Items.Clear()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Enables each log button only when its file exists in the common application data folder.
    ''' DisableButtons turns both buttons off at the start of a run, and DoCommFinished calls this
    ''' afterwards so logs written during the run become reachable.
    ''' </summary>
    Private Sub CheckForLogs()
        Try
            Dim strCommMsgfLog As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommServerMessages.log"
            Dim strCommLog As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommLog2.txt"

            If File.Exists(strCommMsgfLog) Then
                btnViewAccCommLog.Enabled = True
            Else
                btnViewAccCommLog.Enabled = False
            End If

            If File.Exists(strCommLog) Then
                btnSiCiCommLog.Enabled = True
            Else
                btnSiCiCommLog.Enabled = False
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

#Region "forms"

    ''' <summary>
    ''' Builds the list layout. Three sub-item columns are created with the keys Message, Site and
    ''' Controller. PopulateListener, GetDataSource, DoCommFinished and the Resize handler all look
    ''' these columns up by key, many of them inside empty Catch blocks, so renaming a key makes
    ''' those cells or widths silently stop updating.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try

            ' Kept hidden; export uses it only for CanShowPreview and its Excel exporter.
            _ctlUltraReportPrinter = New ctlUltraReportPrinter
            _ctlUltraReportPrinter.Visible = False

            ' The log buttons and Cancel stay disabled until CheckForLogs or the start of a run
            ' changes them.
            btnSiCiCommLog.Enabled = False

            btnViewAccCommLog.Enabled = False

            Me.btnCancel.Enabled = False
            UltraListView1.SubItemColumns.Clear()
            Dim i As Integer
            Dim subColumn As Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn

            ' Because the columns are created in index order, they appear as Message, Site and
            ' Controller after the Time main column.
            For i = 0 To 2

                subColumn = New Infragistics.Win.UltraWinListView.UltraListViewSubItemColumn()
                Select Case i
                    Case 0
                        subColumn.Text = I18n.GetString("CTLL_MESSAGE_270")
                        subColumn.Key = "Message"
                        subColumn.Width = 320
                        subColumn.AllowMoving = Infragistics.Win.DefaultableBoolean.False
                        subColumn.AllowSizing = Infragistics.Win.DefaultableBoolean.True
                        subColumn.AllowSorting = Infragistics.Win.DefaultableBoolean.False
                    Case 1
                        subColumn.Text = I18n.GetString("CTLL_SITE_271")
                        subColumn.Key = "Site"
                        subColumn.Width = 150
                        subColumn.AllowMoving = Infragistics.Win.DefaultableBoolean.False
                        subColumn.AllowSizing = Infragistics.Win.DefaultableBoolean.True
                        subColumn.AllowSorting = Infragistics.Win.DefaultableBoolean.False
                    Case 2
                        subColumn.Text = I18n.GetString("CTLL_CONTROL_272")
                        subColumn.Key = "Controller"
                        subColumn.Width = 150
                        subColumn.AllowMoving = Infragistics.Win.DefaultableBoolean.False
                        subColumn.AllowSizing = Infragistics.Win.DefaultableBoolean.True
                        subColumn.AllowSorting = Infragistics.Win.DefaultableBoolean.False

                End Select
                UltraListView1.SubItemColumns.Add(subColumn)
            Next

            UltraListView1.MainColumn.Text = I18n.GetString("CTLL_TIME_262")
            UltraListView1.MainColumn.Key = "Time"
            ' The Time column has a fixed width of 100, which is set further below, and cannot be
            ' resized by the user.
            UltraListView1.MainColumn.AllowSizing = Infragistics.Win.DefaultableBoolean.False


            UltraListView1.DrawFilter = Me

            ' Clears the image list and adds one image under its key; AddUltraLVI later picks row
            ' images by index.
            ImageList1.Images.Clear()
            ImageList1.Images.Add("commfailure", My.Resources.Resources.commfailure)

            UltraListView1.MainColumn.Width = 100

            UltraListView1.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Details
            UltraListView1.ViewSettingsDetails.ColumnHeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
            UltraListView1.ViewSettingsDetails.FullRowSelect = True

            ' The group caption and elapsed-time value stay blank until DoCommStarting fills them
            ' in.
            grpBoxStats.Text = ""
            lblElapsedTimeValue.Text = ""
            lblStatusValue.Text = I18n.GetString("FRMA_IDLE_286")
            lblElapsedTime.TextAlign = ContentAlignment.MiddleLeft
            lblElapsedTimeValue.TextAlign = ContentAlignment.MiddleLeft


            ' A fixed-pitch font gives every space the same width, so the leading spaces
            ' PopulateListener adds for indentation line up on every row.
            Dim fontFamily As New FontFamily("Courier New")
            Dim metric As New Font(fontFamily, 11, FontStyle.Regular, GraphicsUnit.Pixel)
            UltraListView1.Font = metric


        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Its signature matches PopulateListener, so both AddCommMSGToList overloads can hand a row to
    ''' the UI thread with a single Invoke.
    ''' </summary>
    Private Delegate Sub AddLVI(ByVal indentVal As Integer, ByVal timeVal As DateTime, ByVal strMSG As String, ByVal msgType As CommMSGType_e, ByVal osite As Object, ByVal octlr As Object, ByVal blnBold As Boolean)

    ''' <summary>
    ''' Copies the fields out of the item on the calling thread and stamps the row with the current
    ''' time (Now), not with the item's own Time. The indentation comes from indentVal, not from the
    ''' item's Indent. Printed reports, by contrast, use cli.Time and cli.Indent, so screen and
    ''' print can differ slightly.
    ''' </summary>
    Private Sub AddCommMSGToList(ByVal indentVal As Integer, ByVal cli As CommListenerItem)
        Try
            Dim currentTime As Date = Now

            Dim item As CommListenerItem = cli

            ' A Nothing item is ignored without adding a row.
            If item Is Nothing Then Return

            Dim strMSG As String = item.Message
            Dim msgType As CommMSGType_e = item.CommMSGType

            Dim oSite As Object = item.SiteRef
            Dim oCtlr As Object = item.ControllerRef

            ' Invoke blocks the caller until the UI thread has added the row, so rows posted from
            ' one worker thread appear in the order they were posted.
            If Me.InvokeRequired Then

                Me.Invoke(New AddLVI(AddressOf PopulateListener), indentVal, currentTime, strMSG, msgType, oSite, oCtlr, item.BoldOverride)
            Else
                PopulateListener(indentVal, currentTime, strMSG, msgType, oSite, oCtlr, item.BoldOverride)
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same marshalling as the item overload. By default there is no site, no controller
    ''' and no bold.
    ''' </summary>
    Private Sub AddCommMSGToList(ByVal indentVal As Integer, ByVal strVal As String, ByVal msgType As CommMSGType_e, Optional ByVal oSite As Object = Nothing, Optional ByVal oCtlr As Object = Nothing, Optional ByVal blnBold As Boolean = False)
        Try
            Dim currentTime As Date = Now
            If Me.InvokeRequired Then

                Me.Invoke(New AddLVI(AddressOf PopulateListener), indentVal, currentTime, strVal, msgType, oSite, oCtlr, blnBold)
            Else
                PopulateListener(indentVal, currentTime, strVal, msgType, oSite, oCtlr, blnBold)
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the active-command panel and the utilities panel.
    ''' </summary>
    Public Sub HideToolbars()
        Try
            pnlActiveCommand.Hide()
            pnlUtilities.Hide()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a row whose main value is the given text, which is a time string or blank. It picks
    ''' the image by message type, appends the row and scrolls to it, then returns the row so
    ''' PopulateListener can style it and fill its sub-items. It must run on the UI thread.
    ''' </summary>
    Private Function AddUltraLVI(ByVal strMSG As String, ByVal msgType As CommMSGType_e) As Infragistics.Win.UltraWinListView.UltraListViewItem
        Try
            Dim newItem As New Infragistics.Win.UltraWinListView.UltraListViewItem()
            If strMSG.Length = 0 Then strMSG = ""
            newItem.Value = strMSG

            newItem.Appearance.ImageVAlign = Infragistics.Win.VAlign.Middle

            ' Failure rows get image index 0; every other type gets index 1.
            If msgType = CommMSGType_e.Failure Then
                newItem.Appearance.Image = 0
            Else
                newItem.Appearance.Image = 1
            End If

            UltraListView1.Items.Add(newItem)
            ' Scrolling to each new row keeps the latest message visible while a run is in
            ' progress.
            newItem.BringIntoView()

            AddUltraLVI = newItem
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Builds one or two rows for a message on the UI thread. It strips line breaks from the text
    ''' and chooses colours, bold and spacer rows by type. It then prefixes the indentation and
    ''' writes the Message, Site and Controller sub-items by key.
    ''' </summary>
    Private Sub PopulateListener(ByVal IndentVal As Integer, ByVal timeVal As DateTime, ByVal strMSG As String, ByVal msgType As CommMSGType_e, ByVal oSiteObj As Object, ByVal octlr As Object, ByVal blnBoldOverride As Boolean)
        Dim ctlr As String
        Dim i As Int16
        Dim strInd As String

        Try
            ' A Nothing message becomes empty, so the Replace calls and Len checks below do not
            ' need a null test.
            If strMSG Is Nothing Then strMSG = ""

            ' CR-LF pairs are removed first, then any lone CR, so "A" CR LF "B" becomes "AB" and
            ' each message stays on one row. A lone LF is left in the text.
            strMSG = Replace(strMSG, vbCrLf, "")
            strMSG = Replace(strMSG, Chr(13), "")

            ' For a cancellation row, the localized cancelled text replaces whatever message was
            ' passed in.
            If msgType = CommMSGType_e.ComCancelled Then
                strMSG = I18n.GetString("CTLL_COMCANC_273")
            End If

            Dim newItem As Infragistics.Win.UltraWinListView.UltraListViewItem
            ' Each type adds a row showing the long time string. Types that open or close a block
            ' add a blank spacer row before the timed row. Failure is red, Warning is blue italic,
            ' Success is green, FinishedOkay is dark slate blue and FinishedFailure is dark red.
            ' Initial, finished, controller, hub, cancelled and disabled rows are always bold; the
            ' others are bold only when blnBoldOverride is set.
            Select Case msgType

                Case CommMSGType_e.SendingMSG

                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.ForeColor = Color.Black
                    If blnBoldOverride = True Then
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If


                Case CommMSGType_e.SendingMSGInitial

                    ' The first call adds the blank spacer row and its reference is then
                    ' overwritten, so the message and styling go to the second, timed row.
                    newItem = AddUltraLVI("", msgType)
                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    newItem.Appearance.ForeColor = Color.Black

                Case CommMSGType_e.Failure

                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.ForeColor = Color.Red
                    If blnBoldOverride = True Then
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If


                Case CommMSGType_e.Warning

                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.ForeColor = Color.Blue
                    If blnBoldOverride = True Then
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If
                    newItem.Appearance.FontData.Italic = Infragistics.Win.DefaultableBoolean.True

                Case CommMSGType_e.Success


                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)
                    newItem.Appearance.ForeColor = Color.Green
                    If blnBoldOverride = True Then
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If


                Case CommMSGType_e.FinishedOkay

                    newItem = AddUltraLVI("", msgType)
                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    newItem.Appearance.ForeColor = Color.DarkSlateBlue

                Case CommMSGType_e.FinishedFailure

                    newItem = AddUltraLVI("", msgType)
                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    newItem.Appearance.ForeColor = Color.DarkRed


                ' A line feed adds only a blank row with no time; any message text passed with it
                ' still goes into that row's Message cell below.
                Case CommMSGType_e.LineFeed

                    newItem = AddUltraLVI("", msgType)


                Case CommMSGType_e.SendingControllerMSG

                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    newItem.Appearance.ForeColor = Color.Black

                Case CommMSGType_e.SendingHubMSG

                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    newItem.Appearance.ForeColor = Color.Black

                Case CommMSGType_e.ComCancelled

                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True

                    newItem.Appearance.ForeColor = Color.Red

                Case CommMSGType_e.Connected

                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)
                    newItem.Appearance.ForeColor = Color.Black
                    If blnBoldOverride = True Then
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If

                Case CommMSGType_e.ComDisabled

                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True

                    newItem.Appearance.ForeColor = Color.Red

                Case Else

                    newItem = AddUltraLVI(timeVal.ToLongTimeString, msgType)

                    newItem.Appearance.ForeColor = Color.Black
                    If blnBoldOverride = True Then
                        newItem.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If
            End Select
            ' Adds IndentVal spaces in front of the message. i starts at 0, so an IndentVal of 3
            ' turns "Polling" into "   Polling". Zero or negative values add nothing.
            If IndentVal > 0 Then
                Do While i <> IndentVal
                    strInd = " " & strInd
                    i += 1S
                Loop

                strMSG = strInd + strMSG
            End If

            ' An empty message writes a blank cell only when the row has sub-items. Each lookup by
            ' key sits in its own empty Try, so a missing column leaves that cell unset without
            ' stopping the rest of the row.
            If Len(strMSG) = 0 Then
                If newItem.SubItems.Count > 0 Then
                    Try
                        newItem.SubItems.Item("Message").Value = ""
                    Catch ex As Exception

                    End Try
                End If
            Else
                Try
                    newItem.SubItems.Item("Message").Value = strMSG
                Catch ex As Exception

                End Try
            End If
            ' The site cell shows the site object's ToString, or a blank when no site is given.
            Dim strSiteN As String
            If oSiteObj IsNot Nothing Then
                strSiteN = oSiteObj.ToString
            Else
                strSiteN = ""
            End If
            ' A string is used as it is. An ISystemDevice gives its fullname through a late-bound
            ' call, since octlr is typed Object, and anything else uses ToString. If any of these
            ' throws, ctlr stays Nothing, and the branch below writes a blank Controller cell.
            If octlr IsNot Nothing Then
                Try
                    If TypeOf (octlr) Is String Then
                        ctlr = octlr
                    ElseIf TypeOf octlr Is ISystemDevice Then
                        ctlr = octlr.fullname
                    Else
                        ctlr = octlr.ToString
                    End If
                Catch ex As Exception
                End Try
            Else
                ctlr = ""
            End If

            ' Whichever branch runs, the Site cell ends up holding either the site text or a
            ' blank.
            If Not strSiteN Is Nothing Then
                If Len(strSiteN) > 0 Then
                    Try
                        newItem.SubItems.Item("Site").Value = strSiteN
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        newItem.SubItems.Item("Site").Value = ""
                    Catch ex As Exception
                    End Try
                End If
            Else
                Try
                    newItem.SubItems.Item("Site").Value = ""
                Catch ex As Exception
                End Try
            End If


            ' The Controller cell follows the same rule: the controller text when there is some,
            ' otherwise a blank.
            If Not ctlr Is Nothing Then
                If Len(ctlr) > 0 Then
                    Try
                        newItem.SubItems.Item("Controller").Value = ctlr

                    Catch ex As Exception
                    End Try
                Else
                    Try
                        newItem.SubItems.Item("Controller").Value = ""
                    Catch ex As Exception
                    End Try
                End If
            Else
                Try
                    newItem.SubItems.Item("Controller").Value = ""
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try

            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try
        End Try


    End Sub

#End Region


#Region "subs"
    ''' <summary>
    ''' Raised when the hide button is clicked; the host decides how to hide or remove the control.
    ''' </summary>
    Public Event HideControl(ByVal sender As Object)

    Private Sub btnHide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHide.Click
        Try
            RaiseEvent HideControl(Me)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub DisableButtonsDelegate()
    ''' <summary>
    ''' BeginInvoke does not wait, so a worker thread calling this continues at once. On the UI
    ''' thread, as when DoCommStarting calls it, the method sets the cancel caption and turns off
    ''' print, export and both log buttons for the rest of the run.
    ''' </summary>
    Private Sub DisableButtons()
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New DisableButtonsDelegate(AddressOf DisableButtons))
            Else
                SetTextVal(I18n.GetString("FRMA_CANCEL_149"), Me.btnCancel)

                Me.btnPrint.Enabled = False
                Me.btnExport.Enabled = False
                btnViewAccCommLog.Enabled = False
                btnSiCiCommLog.Enabled = False

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Private Delegate Sub EnableButtonsDelegate()

    ''' <summary>
    ''' Shows Exit and hides Cancel when the host form is frmThinCommWindow; any other host gets the
    ''' reverse. It then turns print and export back on. When the control has no host form, the
    ''' button visibility is left unchanged.
    ''' </summary>
    Private Sub EnableButtons()
        Try

            If Me.InvokeRequired Then
                Me.BeginInvoke(New EnableButtonsDelegate(AddressOf EnableButtons))
            Else

                Dim f As Form = Me.FindForm()
                If Not f Is Nothing Then
                    If TypeOf f Is frmThinCommWindow Then
                        btnExit.Visible = True
                        btnCancel.Visible = False
                    Else
                        btnExit.Visible = False
                        btnCancel.Visible = True

                    End If
                End If

                Me.btnPrint.Enabled = True
                Me.btnExport.Enabled = True

            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the last LED state recorded here; the cancel handler resets it to Idle. The LED
    ''' control itself is driven by SetLEDStatus.
    ''' </summary>
    Private _ledStatus As LEDCommStatus_e = LEDCommStatus_e.Idle
    Private WithEvents _ctlUltraReportPrinter As ctlUltraReportPrinter

    ''' <summary>
    ''' Because the field is declared WithEvents, assigning a new manager through ComMGR detaches
    ''' the Handles clauses below from the old manager and attaches them to the new one.
    ''' </summary>
    Private WithEvents _commMGR As CommunicationManager

    Private Sub _commMGR_CommCancelled(ByVal sender As Object) Handles _commMGR.CommCancelled
        Try
            _ledStatus = LEDCommStatus_e.Idle
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub SetText(ByVal txt As String, ByVal obj As Control)
    ''' <summary>
    ''' Sets a control's text on the thread that owns it. When called from another thread, it queues
    ''' itself through BeginInvoke and returns without waiting.
    ''' </summary>
    Private Sub SetTextVal(ByVal strVal As String, ByVal obj As Control)
        Try
            If obj.InvokeRequired Then
                Me.BeginInvoke(New SetText(AddressOf SetTextVal), strVal, obj)
            Else
                obj.Text = strVal
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub ResetProgsAndLEDDelegate()

    ''' <summary>
    ''' Returns the run indicators to their resting state: both progress bars go to 0, the LED goes
    ''' to Idle and the cancel panel is hidden. When called from a worker thread, it queues itself
    ''' and does not wait.
    ''' </summary>
    Private Sub ResetForComFinished()
        Try
            If Me.InvokeRequired Then

                Me.BeginInvoke(New ResetProgsAndLEDDelegate(AddressOf Me.ResetForComFinished))

            Else
                ctlProgressBar1.Percentage = 0
                CtlProgressBar2.Percentage = 0
                CtlCommLEDs1.LEDStatus = GenericCommManager.LEDCommStatus_e.Idle

                pnlCancel.Visible = False

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub DoCommFinishedDelegate()

    ''' <summary>
    ''' Runs once per run when the manager reports it has finished. It uses synchronous Invoke, so
    ''' the manager's thread waits until the screen has been updated. It shows the elapsed time,
    ''' adds the cancellation rows when the run was cancelled, and sets the buttons for the idle
    ''' state. It then re-checks the log files and repaints.
    ''' </summary>
    Private Sub DoCommFinished()
        Try


            If Me.InvokeRequired Then
                Me.Invoke(New DoCommFinishedDelegate(AddressOf DoCommFinished))
            Else

                Try
                    Dim ts As TimeSpan

                    ts = (_commMGR.CommEndedTime - _commMGR.CommStartedTime)


                    Dim strPattern As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.LongTimePattern

                    lblStatusValue.Text = I18n.GetString("FRMA_IDLE_286")

                    lblElapsedTime.Text = I18n.GetString("FRMD_DATA_2333")

                    ' For a start of 10:00:05 and an end of 11:02:09, this shows "1:02:04". Hours
                    ' are not padded and are the TimeSpan's hour part from 0 to 23, so whole days
                    ' are not shown.
                    lblElapsedTimeValue.Text = ts.Hours & ":" & Format(ts.Minutes, "00") & ":" & Format(ts.Seconds, "00")

                Catch ex As Exception
                    _ex.HandleException(ex, True)
                End Try

                ' When the run was cancelled, a LineFeed item and a ComCancelled item are added
                ' both to the report, so print and export include them, and to the list. Because
                ' this already runs on the UI thread, AddCommMSGToList adds them directly.
                If ComMGR.ComCancelled Then

                    Dim Item As CommListenerItem = New CommListenerItem

                    Item.CommMSGType = CommMSGType_e.LineFeed
                    ComMGR.LastCommReport.ListenerItems.Add(Item)

                    AddCommMSGToList(0, Item)

                    Item = New CommListenerItem

                    Item.CommMSGType = CommMSGType_e.ComCancelled
                    ' Don't need a dynamic insertion of Time because when the item is
                    ' added, Now is accurate.

                    Item.Message = I18n.GetString("CTLL_COMCANC_273")
                    ComMGR.LastCommReport.ListenerItems.Add(Item)
                    AddCommMSGToList(0, Item)
                End If

                ' During an auto-sync command, Cancel stays visible but disabled and Exit is
                ' hidden.
                If ComMGR.ActiveCommand.IsAutoSync Then
                    btnExit.Visible = False
                    btnCancel.Visible = True
                    btnCancel.Enabled = False
                Else

                    Dim f As Form = Me.FindForm()
                    If Not f Is Nothing Then
                        If TypeOf f Is frmThinCommWindow Then
                            btnExit.Visible = True
                            btnCancel.Visible = False
                        Else
                            btnExit.Visible = False
                            btnCancel.Visible = True
                        End If
                    End If

                    btnCancel.Visible = False

                End If

                btnPrint.Enabled = True
                btnExport.Enabled = True

                ' This runs on the UI thread here, so the reset happens inline rather than being
                ' queued.
                ResetForComFinished()

                Try
                    SetLEDStatus(LEDCommStatus_e.Idle)
                Catch ex As Exception
                    _ex.HandleException(ex, True)
                End Try

                ' When the horizontal scroll bar look has an appearance, the Controller column is
                ' narrowed by 5 pixels.
                If Me.UltraListView1.ScrollBarLook.HasAppearanceHorizontal Then
                    With UltraListView1.SubItemColumns("Controller")
                        .Width -= 5
                    End With
                End If

                btnCancel.Focus()
                ' Re-enables whichever log buttons now have a file on disk.
                CheckForLogs()

                Me.Refresh()
                ' Pumps pending window messages so the repaint completes before the Invoke returns
                ' to the manager's thread.
                System.Windows.Forms.Application.DoEvents()

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            ' Reset the boolean that handled the 1st click of the cancel button after Com End. This is a work around.
            _blnCmdSet = False
        End Try

    End Sub

    ''' <summary>
    ''' The handler only hands off to DoCommFinished, which marshals to the UI thread itself.
    ''' </summary>
    Private Sub _commMGR_CommFinished(ByVal sender As Object) Handles _commMGR.CommFinished
        Try
            DoCommFinished()

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub ToggleCancelButtonEnablementDelegate(ByVal blnVal As Boolean)
    ''' <summary>
    ''' Enables or disables Cancel from any thread; calls from other threads are queued without
    ''' waiting.
    ''' </summary>
    Private Sub ToggleCancelButtonEnablement(ByVal blnVal As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New ToggleCancelButtonEnablementDelegate(AddressOf ToggleCancelButtonEnablement), blnVal)
            Else
                btnCancel.Enabled = blnVal
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub RefreshForm()
    ''' <summary>
    ''' Repaints the control from any thread; calls from other threads are queued without waiting.
    ''' </summary>
    Private Sub RefreshFormSub()
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New RefreshForm(AddressOf RefreshFormSub))
            Else
                Me.Refresh()
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub ClearListViewItemsDelegate()
    ''' <summary>
    ''' Empties the visible rows but not the report's items. It also sets _key back to 1 and shows
    ''' the active command's GUI name when a manager and an active command are present. It uses
    ''' synchronous Invoke, so a worker thread's later rows land after the clear.
    ''' </summary>
    Private Sub ClearListenerItems()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ClearListViewItemsDelegate(AddressOf ClearListenerItems))
            Else

                _key = 1
                UltraListView1.Items.Clear()
                If Me._commMGR IsNot Nothing Then
                    If Me._commMGR.ActiveCommand IsNot Nothing Then
                        Me.lblActiveCommandValue.Text = Me._commMGR.ActiveCommand.GetNameForGUI()
                    End If
                End If
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub DoCommStartingDelegate()
    ''' <summary>
    ''' Set to False at the start and at the end of a run, and set to True by HandleCancelButton.
    ''' While it is False, each posted item first clears the list and arms Cancel, so the first item
    ''' of a run always starts on an empty list.
    ''' </summary>
    Private _blnCmdSet As Boolean


    ''' <summary>
    ''' Prepares the control for a new run. It resets the cancel flags and sets the status to
    ''' communicating. The elapsed-time label becomes a start-time label showing the manager's start
    ''' time in the long time pattern. It then clears the rows, disables the report buttons and
    ''' gives Cancel the focus.
    ''' </summary>
    Private Sub DoCommStarting()
        Try

            If Me.InvokeRequired Then
                Me.Invoke(New DoCommStartingDelegate(AddressOf DoCommStarting))
            Else

                ' _comCancelled is Shared, so resetting it here affects every instance of the
                ' control.
                _comCancelled = False

                _blnCmdSet = False
                ' Ensure initialization between com attempts.

                Dim dtFormat As System.Globalization.DateTimeFormatInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo()

                lblStatusValue.Text = I18n.GetString("FRMC_COMMUNI_315")

                lblElapsedTime.Text = I18n.GetString("FORM_STARTTI_62")

                ' Without a manager, or without a format, the start-time value stays blank.
                If _commMGR IsNot Nothing Then

                    If dtFormat IsNot Nothing Then
                        lblElapsedTimeValue.Text = _commMGR.CommStartedTime.ToString(dtFormat.LongTimePattern)
                    Else

                        lblElapsedTimeValue.Text = ""
                    End If
                Else
                    lblElapsedTimeValue.Text = ""
                End If

                ClearListenerItems()

                ' This runs on the UI thread here, so DisableButtons takes effect immediately.
                ' Cancel is enabled only afterwards, because DisableButtons only changes its
                ' caption.
                DisableButtons()

                btnCancel.Enabled = True
                btnCancel.Visible = True
                btnExit.Visible = False
                btnCancel.Focus()
                btnCancel.Select()
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

    Private Sub _commMGR_CommStarting(ByVal sender As Object) Handles _commMGR.CommStarting
        Try
            DoCommStarting()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub LEDCallBack(ByVal led As LEDCommStatus_e)

    ''' <summary>
    ''' Sets the LED control's status on the UI thread. It uses synchronous Invoke with the status
    ''' boxed in an object array, so the calling thread waits until the LED has changed.
    ''' </summary>
    Private Sub SetLEDStatus(ByVal led As LEDCommStatus_e)
        Try
            If Me.InvokeRequired Then

                Dim d As New LEDCallBack(AddressOf SetLEDStatus)
                Me.Invoke(d, New Object() {led})

            Else


                CtlCommLEDs1.LEDStatus = led
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Private Delegate Sub ConfigureListenerDelegate(ByVal csa As CommServerActivityType_e)
    ''' <summary>
    ''' Shows the first progress bar for legacy communication and hides it for ACC communication.
    ''' Any other activity type leaves the bar as it is. When called from a worker thread, it queues
    ''' the change and does not wait.
    ''' </summary>
    Private Sub ConfigureListener(ByVal csa As CommServerActivityType_e)
        Try


            If Me.InvokeRequired Then
                Me.BeginInvoke(New ConfigureListenerDelegate(AddressOf ConfigureListener), csa)
            Else


                Select Case csa
                    Case CommServerActivityType_e.ACCCommunication

                        ctlProgressBar1.Visible = False

                    Case CommServerActivityType_e.LegacyCommunication

                        ctlProgressBar1.Visible = True


                End Select

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _commMGR_ConfigureCommListener(ByVal sender As Object, ByVal csa As CommServerActivityType_e) Handles _commMGR.ConfigureCommListener
        Try
            ConfigureListener(csa)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _commMGR_LEDStatusCh(ByVal sender As Object, ByVal ledStatus As LEDCommStatus_e) Handles _commMGR.LEDStatusCh
        Try
            SetLEDStatus(ledStatus)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Re-checks that the file exists, since it may have been removed after CheckForLogs enabled
    ''' the button, and then opens it with Process.Start.
    ''' </summary>
    Private Sub btnViewAccCommLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewAccCommLog.Click
        Try
            Dim strFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommServerMessages.log"

            If Not File.Exists(strFile) Then Exit Sub


            Dim logViewerProcess As System.Diagnostics.Process = _
            System.Diagnostics.Process.Start(strFile)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Behaves like the other log button but opens the other log file in the same folder.
    ''' </summary>
    Private Sub btnSiCiCommLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSiCiCommLog.Click
        Try
            Dim strFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommLog2.txt"

            If Not File.Exists(strFile) Then Exit Sub


            Dim logViewerProcess As System.Diagnostics.Process = _
            System.Diagnostics.Process.Start(strFile)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Setting Nothing only detaches the events. When a manager is already communicating at the
    ''' moment it is assigned, its CommStarting has already passed, so Cancel is enabled here
    ''' instead.
    ''' </summary>
    Public Property ComMGR() As CommunicationManager
        Get
            Return _commMGR
        End Get
        Set(ByVal value As CommunicationManager)
            _commMGR = value
            If value Is Nothing Then
                Exit Property
            End If
            ' The manager posts its items from its worker threads: the handle is made here, on the
            ' UI thread, so that InvokeRequired hands them over also while the list is not shown.
            If Not IsHandleCreated Then CreateHandle()
            If _commMGR.IsCommunicating Then
                btnCancel.Enabled() = True

            End If
        End Set
    End Property


    Private _enabledForEvents As Boolean = True

    Public Property EnabledForEvents() As Boolean
        Get
            Return _enabledForEvents
        End Get
        Set(ByVal value As Boolean)
            _enabledForEvents = value
        End Set
    End Property

    ''' <summary>
    ''' Reads straight through ComMGR, so a manager must already be assigned before this property is
    ''' used.
    ''' </summary>
    Public ReadOnly Property LastCommTransmissionReport() As CommTransmissionReport
        Get
            Return ComMGR.LastCommReport
        End Get
    End Property

    ''' <summary>
    ''' Builds what print and export consume. It sets _colMappings to four columns at positions 1 to
    ''' 4, each using the matching column's current on-screen width. It returns one print item per
    ''' report listener item, followed by a failures section when the report has failures. If
    ''' anything throws, the handler runs and the function returns Nothing.
    ''' </summary>
    Public Function GetDataSource() As IList

        Try

            _colMappings = New ColInfoCollection
            Dim invariantCultureInfo As New System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

            Dim _dtIFormat As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
            Dim dtWarning As String

            ' Loop values 0 to 3 map in order to Time, Message, Site and Controller.
            For b As Byte = 0 To CByte(3)
                Dim colInfo As New ColInfoForPrinting

                Select Case b
                    Case 0
                        colInfo.ColumnKey = "DisplayedTime"
                        colInfo.Caption = I18n.GetString("CTLL_TIME_262")
                        colInfo.ColumnWidth = UltraListView1.MainColumn.Width
                        colInfo.DateTimeFormat = _dtIFormat
                    Case 1
                        colInfo.ColumnKey = "Message"
                        colInfo.Caption = I18n.GetString("CTLL_MESSAGE_270")
                        colInfo.ColumnWidth = UltraListView1.SubItemColumns.Item("Message").Width
                    Case 2
                        colInfo.ColumnKey = "SiteName"
                        colInfo.Caption = I18n.GetString("CTLL_SITE_271")
                        colInfo.ColumnWidth = UltraListView1.SubItemColumns.Item("Site").Width
                    Case 3
                        colInfo.ColumnKey = "ControllerName"
                        colInfo.Caption = I18n.GetString("CTLL_CONTROL_272")
                        colInfo.ColumnWidth = UltraListView1.SubItemColumns.Item("Controller").Width
                End Select


                ' VisiblePosition is b + 1, so Time is printed first at 1 and Controller last at
                ' 4.
                colInfo.VisiblePosition = b + 1
                _colMappings.Add(colInfo)

            Next
            Dim listenerPrintItems As New CommListenerPrintItems


            Dim cli As CommListenerItem
            For Each cli In LastCommTransmissionReport.ListenerItems

                Dim lpi As New CommListenerPrintItem

                lpi.DisplayedTime = cli.Time.ToLongTimeString()
                ' The message is padded on the left with one space per unit of Indent: "Polling"
                ' with Indent 2 becomes "  Polling".
                lpi.Message = cli.Message.PadLeft(cli.Message.Length + cli.Indent, " "c)
                lpi.SiteName = cli.SiteName
                lpi.ControllerName = cli.ControllerName
                ' The msg type column had been removed so there is no need to add this to the print item.
                dtWarning = cli.Time.ToShortDateString()
                listenerPrintItems.Add(lpi)


            Next

            ' Add failures.
            If LastCommTransmissionReport.CommFailures.Count > 0 Then


                Dim lpi As New CommListenerPrintItem

                lpi.DisplayedTime = ""
                lpi.Message = I18n.GetString("CTLL_COMMFAI_274")
                lpi.SiteName = ""
                lpi.ControllerName = ""
                listenerPrintItems.Add(lpi)
                lpi = New CommListenerPrintItem
                lpi.DisplayedTime = ""
                lpi.Message = ""
                lpi.SiteName = ""
                lpi.ControllerName = ""
                listenerPrintItems.Add(lpi)


                Dim cfi As CommFailureItem

                For Each cfi In LastCommTransmissionReport.CommFailures


                    Dim lpi2 As New CommListenerPrintItem

                    lpi2.DisplayedTime = cfi.Time.ToLongTimeString
                    lpi2.Message = String.Format(I18n.GetString("CTLL_COMMAND_276"), cfi.Command)
                    lpi2.SiteName = cfi.SiteName
                    lpi2.ControllerName = cfi.ControllerName
                    listenerPrintItems.Add(lpi2)


                Next

            End If
            Return listenerPrintItems

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' GetDataSource must run first because it rebuilds both the rows and _colMappings, and the
    ''' manager's PrintReport receives the two together.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            _datasrc = GetDataSource()

            _commMGR.PrintReport(Me, _datasrc, _colMappings)

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The last data source and column mappings built by GetDataSource are kept here and shared by
    ''' print and export.
    ''' </summary>
    Private _datasrc As IList
    Private _colMappings As ControllerEmulation.ColInfoCollection


    Private Delegate Sub HandleCancelButtonDelegate()

    ''' <summary>
    ''' Enables Cancel when the manager is still communicating, gives it the focus and sets
    ''' _blnCmdSet, so later posted items in the same run stop clearing the list. Any exception here
    ''' is dropped without reaching the handler.
    ''' </summary>
    Private Sub HandleCancelButton()
        Try

            If Me.InvokeRequired Then

                Me.Invoke(New HandleCancelButtonDelegate(AddressOf HandleCancelButton))

            Else

                If ComMGR.IsCommunicating Then
                    btnCancel.Enabled = True

                End If
                btnCancel.Focus()
                btnCancel.Select()

                _blnCmdSet = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' On the first item after a start or finish, it clears the list and arms Cancel. After that it
    ''' adds each item with no indentation. Once ComCancelled is set, every item except a
    ''' ComCancelled item is dropped, so nothing new appears after the user cancels.
    ''' </summary>
    Private Sub _commMGR_PostCommListenerItem(ByVal sender As Object, ByVal cli As mdlDeclarations.CommListenerItem, ByVal csa As CommServerActivityType_e) Handles _commMGR.PostCommListenerItem
        Try

            If Not _blnCmdSet Then
                ClearListenerItems()
                HandleCancelButton()
            End If

            If Not ComMGR.ComCancelled Then
                AddCommMSGToList(0, cli)
            Else
                If cli.CommMSGType = CommMSGType_e.ComCancelled Then

                    AddCommMSGToList(0, cli)
                End If
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub CloseFormDelegate()
    ''' <summary>
    ''' BeginInvoke queues frm.Close, so the form closes after the current click handler has
    ''' returned rather than inside it.
    ''' </summary>
    Private Sub CloseForm(ByVal frm As Form)
        Try


            Me.BeginInvoke(New CloseFormDelegate(AddressOf frm.Close))

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The cancel flag is set before CancelCommunication, so items posted while the manager is
    ''' stopping are already filtered out by PostCommListenerItem. In the thin window, Exit then
    ''' replaces Cancel.
    ''' </summary>
    Private Sub DoCancel()
        Try
            ComMGR.ComCancelled = True
            ComMGR.CancelCommunication()

            Dim frm As Form = Me.FindForm()
            If Not frm Is Nothing Then
                If TypeOf frm Is frmThinCommWindow Then
                    btnCancel.Visible = False
                    btnExit.Visible = True
                End If
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            DoCancel()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Proposes an .xls file named after the report date in the Reports folder. On OK or Yes it
    ''' rebuilds the data source and exports through the hidden report printer's grid, but only when
    ''' CanShowPreview accepts the data and mappings. It then tries to open the file, ignoring any
    ''' failure. Cancel and the other dialog results do nothing, and the dialog is disposed in every
    ''' case.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim dia As SaveFileDialog = New SaveFileDialog
        Try



            Dim strFolder As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports"

            Dim dtme As DateTime = ComMGR.LastCommReport.ReportDate

            Dim strDateVal As String = ApplicationFeaturesManager.GetDateAs_yyyMMdd(dtme)

            ' The name starts with a backslash so that joining it to the folder below gives
            ' folder\CommReport_ followed by the date string.
            Dim strFName As String = "\CommReport_" & strDateVal

            dia.DefaultExt = "xls"


            dia.InitialDirectory = strFolder
            dia.Filter = "Excel files (*.xls)|*.xls"
            strFolder = strFolder & strFName
            dia.FileName = strFolder
            Dim diaRes As DialogResult = dia.ShowDialog(Me)
            Select Case diaRes
                Case DialogResult.OK, DialogResult.Yes

                    If dia.FileName.Length > 0 Then
                        strFolder = dia.FileName

                        ' convert list view data into a contextual data source

                        _datasrc = GetDataSource()

                        If Not _datasrc Is Nothing Then
                            If Not _colMappings Is Nothing Then
                                If _ctlUltraReportPrinter.CanShowPreview(_datasrc, _colMappings) Then
                                    _ctlUltraReportPrinter.UltraGridExcelExporter1.Export(_ctlUltraReportPrinter.GridPointer, strFolder)
                                    ' kind of a hack - we're executing this when an excel file is available to read when we're done exporting
                                    ' lets see if we can find a default app for this file type and execute it
                                    Try
                                        System.Diagnostics.Process.Start(strFolder)
                                    Catch ex As Exception
                                        ' skip it for now...
                                    End Try
                                End If
                            End If
                        End If

                    End If

                Case DialogResult.Cancel, DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore

            End Select
        Catch ex As Exception
            _ex.HandleException(ex, True)

        Finally
            Try
                If dia IsNot Nothing Then
                    dia.Dispose()
                End If

            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Reads the leading number of the message with Val and uses it as a percentage. For example,
    ''' "45.5%" gives 45.5 and sets the bar to 0.455. Values above 100 are capped at 100, text with
    ''' no leading number gives 0, and any failure is dropped.
    ''' </summary>
    Private Sub _commMGR_PostDetailedProgressInfo(ByVal sender As Object, ByVal strMSG As String) Handles _commMGR.PostDetailedProgressInfo
        Try
            Try

                Dim dblVal As Double = Val(strMSG)
                If dblVal > 100 Then dblVal = 100

                Me.ctlProgressBar1.Percentage = (dblVal / 100)

            Catch ex As Exception

            End Try
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub DoCancelButtonCheckDelegate()
    ''' <summary>
    ''' Enables Cancel when the manager is communicating and the button is still disabled; calls
    ''' from other threads are queued without waiting.
    ''' </summary>
    Private Sub DoCancelButtonCheck()
        Try


            If Me.InvokeRequired Then
                Me.BeginInvoke(New DoCancelButtonCheckDelegate(AddressOf DoCancelButtonCheck))
            Else

                If _commMGR.IsCommunicating AndAlso Not btnCancel.Enabled Then

                    btnCancel.Enabled = True

                End If

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private _key As Long
    ''' <summary>
    ''' Shared, so all instances of the control see the same value.
    ''' </summary>
    Private Shared _comCancelled As Boolean


    ''' <summary>
    ''' While a run is active, Escape asks for a Yes/No confirmation. Yes cancels the run and
    ''' returns True, which consumes the key. No, or any other key, or no active run passes the key
    ''' on to the base class.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If _commMGR IsNot Nothing AndAlso _commMGR.IsCommunicating AndAlso keyData = System.Windows.Forms.Keys.Escape Then
                Dim ret As DialogResult = MessageBox.Show(I18n.GetString("CTLL_DOYOUWA_277"), I18n.GetString("CTLL_CANCELC_259"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If ret = Windows.Forms.DialogResult.Yes Then
                    DoCancel()
                    Return True
                End If

            End If

            Return MyBase.ProcessCmdKey(msg, keyData)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Starts True and is set to False once Load has finished, whether or not the text translation
    ''' succeeded.
    ''' </summary>
    Private _exitchkModemPersist As Boolean = True

    Private Sub ctlListener_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            TranslateText()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            _exitchkModemPersist = False

        End Try
    End Sub

    ''' <summary>
    ''' Makes the Controller column fill the width left over. For a list 900 pixels wide with Time
    ''' at 100, Message at 320 and Site at 150, the Controller column gets 900 − 570 − 5 = 325.
    ''' Before the columns exist, or if a key is missing, nothing changes.
    ''' </summary>
    Private Sub ctlListener_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If UltraListView1.SubItemColumns.Count > 0 Then
                Try
                    Dim cont As Single = UltraListView1.MainColumn.Width + UltraListView1.SubItemColumns("Message").Width + UltraListView1.SubItemColumns("Site").Width
                    UltraListView1.SubItemColumns("Controller").Width = (Me.UltraListView1.Width - cont - 5)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Closes the host form only when it is frmThinCommWindow. The close is queued through
    ''' CloseForm; under any other host the button does nothing.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            Dim frm As Form = Me.FindForm()
            If Not frm Is Nothing Then
                If TypeOf frm Is frmThinCommWindow Then
                    CloseForm(frm)
                End If
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
End Class
