' Shows per-device communication results in a four-column list view (name, time, device, report),
' each row with a failure or success icon, and records whether any reported status was a failure
' or cancellation. The constructor builds the columns after designer setup. Callers then add rows
' one at a time through AddToCommReportListView, or in bulk through WriteAllToListView, which
' forwards each item to it. The CommError and RunFailed properties expose the recorded outcome.
Imports ControllerEmulation
Imports L337Toolkit
Public Class frmCommResults

	Private _commError As Boolean
	Private _runFailed As Boolean
	Private _ex As New UnexpectedExceptionHandler("frmCommResults")

	Private _WinType As mdlDeclarations.EnumWindowType

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Column widths are computed from the list view's width, so this must run after
		' InitializeComponent has sized the control.
		InitializeCommReportBox()
		'Add any initialization after the InitializeComponent() call
	End Sub

	Public Property CommError() As Boolean
		Get
			Return _commError
		End Get
		Set(ByVal Value As Boolean)
			_commError = Value
		End Set
	End Property

	Private Sub InitializeCommReportBox()

		Me.Text = I18n.GetString("FRMC_COMMUNI_311")
		Dim col As System.Windows.Forms.ColumnHeader
		With lvwInformation
			.Columns.Clear()
			.Items.Clear()
			col = New System.Windows.Forms.ColumnHeader
			col.Text = I18n.GetString("FRMC_NAME_294")
			col.TextAlign = HorizontalAlignment.Left
			' Widths are 30/20/20/30 percent of the list's width at construction; a 500-pixel list
			' gives 150, 100, 100 and 150 pixels.
			col.Width = CInt(lvwInformation.Width * 0.3)
			lvwInformation.Columns.Add(col)

			col = New System.Windows.Forms.ColumnHeader
			col.Text = I18n.GetString("CTLL_TIME_262")
			col.TextAlign = HorizontalAlignment.Left
			col.Width = CInt(lvwInformation.Width * 0.2)
			lvwInformation.Columns.Add(col)

			col = New System.Windows.Forms.ColumnHeader
			col.Text = I18n.GetString("FRMC_DEVICE_312")
			col.TextAlign = HorizontalAlignment.Center
			col.Width = CInt(lvwInformation.Width * 0.2)
			lvwInformation.Columns.Add(col)

			col = New System.Windows.Forms.ColumnHeader
			col.Text = I18n.GetString("FRMC_REPORT_313")
			col.TextAlign = HorizontalAlignment.Left
			col.Width = CInt(lvwInformation.Width * 0.3)
			lvwInformation.Columns.Add(col)
		End With


		_WinType = mdlDeclarations.EnumWindowType.eComm

		lvwInformation.SmallImageList = ImageList1
		lblDescription.Text = I18n.GetString("FRMC_STATUSO_314")

	End Sub

	Public Property RunFailed() As Boolean
		Get
			Return _runFailed
		End Get
		Set(ByVal Value As Boolean)
			_runFailed = Value
		End Set
	End Property

	Public Sub AddToCommReportListView(ByVal sDevice As String, _
				ByVal sDeviceType As String, _
				ByVal sMessage As String, _
				ByVal sStatus As String, _
				ByVal rsltType As mdlDeclarations.CommResultType_e)

		Dim it As ListViewItem
		Try

			it = New ListViewItem(sDevice)
			With it
				' Subitems must follow the column order: add time, then device type, then message.
				.SubItems.Add(FormatDateTime(Now(), DateFormat.GeneralDate))
				.SubItems.Add(sDeviceType)
				.SubItems.Add(sMessage)
			End With
			If Not (it Is Nothing) Then
				' The icon depends on rsltType: index 0 for Failure or Cancelled, 1 otherwise, so
				' ImageList1 must keep that image order.
				If rsltType = mdlDeclarations.CommResultType_e.Failure Or _
				   rsltType = mdlDeclarations.CommResultType_e.Cancelled Then
					it.ImageIndex = 0
				Else
					it.ImageIndex = 1
				End If
				lvwInformation.Items.Add(it)
			End If

			' The flags depend on the status string, not on rsltType. Nothing in this form sets
			' them back to False, so one failed row marks the whole run.
			If (sStatus = mdlDeclarations.COMM_FAILURE) Or (sStatus = mdlDeclarations.COMM_CANCELLED) Then
				_commError = True
				RunFailed = True
			End If
		Catch ex As Exception
			_ex.HandleException(ex, True)
		End Try
	End Sub

    Public Sub WriteAllToListView(ByVal iColl As System.Collections.ICollection, _
                              Optional ByVal blnClearItems As Boolean = True)
        Try
            Dim i As Object

            ' Clearing removes the rows but leaves CommError and RunFailed as they are.
            If blnClearItems Then lvwInformation.Items.Clear()

            For Each i In iColl
                ' Entries of any other type are skipped without notice.
                If TypeOf i Is mdlDeclarations.CommReportItem Then
                    With CType(i, mdlDeclarations.CommReportItem)
                        Me.AddToCommReportListView(.DeviceName, .DeviceType, .Message, .Status, .ResultType)
                    End With
                End If
            Next
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Me.Close()
	End Sub
End Class
