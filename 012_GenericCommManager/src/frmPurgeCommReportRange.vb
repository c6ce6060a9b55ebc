' Collects the options for purging comm reports (a date range, whether purged records are saved,
' and a save path) into a PurgeCommReportsOptions object that the caller reads back through
' Options. Before showing the form, the caller may put a DateTime in Tag to pin both pickers to
' that day, and may set SelectedReports to lock the date group and pass the selection into the
' options. Load turns saving on by default and then clears _loading, so the pickers' clamping
' handlers act only after the initial values are in place. OK closes the form only when saving is
' off or Browse has supplied a path. Cancel sets Options to Nothing so the caller can tell the
' form was dismissed.
Imports L337Toolkit

''' <summary>
''' Displays users options to purge records on a specified date range. 
''' </summary>
Public Class frmPurgeCommReportRange


  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Try
      ' Both buttons just close the form, so a Nothing Options is what tells the caller that the
      ' user cancelled.
      _PurgeCommReportsOptions = Nothing
      Me.Close()
    Catch ex As Exception
      _ex.HandleException(ex, True)
    End Try

  End Sub

#Region "Class level variables"

  Private _PurgeCommReportsOptions As New PurgeCommReportsOptions()

    Private ReadOnly _ex As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmPurgeCommReportRange")

  ''' <summary>
  ''' Stays True until Load finishes, so the ValueChanged handlers do not clamp the dates while Load
  ''' assigns them from Tag.
  ''' </summary>
  Private _loading As Boolean = True

    Private _selectedReports As CommTransmissionReportSpanning

#End Region

#Region "Class Level Constructor"

  Public Sub New()
    MyBase.New()
    Me.InitializeComponent()

    Try
      Me.StartPosition = FormStartPosition.CenterScreen
      Me.dtStart.ShowCheckBox = False
      Me.dtEnd.ShowCheckBox = False
      Me.btnOK.Enabled = True
      Me.dtEnd.MaxDate = Now.Date
      Me.dtStart.MaxDate = Now.Date
      ' Setting a picker's Value outside MinDate and MaxDate throws, so a Tag date before this
      ' minimum or after today ends in the exception handler in Load.
      Me.dtStart.MinDate = CDate("1/1/2005").Date
      Me.dtEnd.MinDate = CDate("1/1/2005").Date
    Catch ex As Exception
      _ex.HandleException(ex, True)
    End Try
  End Sub

#End Region

#Region "Class Level Properties & Methods"

  ''' <summary>
  ''' The options that this form initializes and returns. 
  ''' </summary>
  ''' <remarks>
  ''' If user selects cancel, nothing is returned.
  ''' </remarks>
  Public Property Options() As PurgeCommReportsOptions
    Get
      Return _PurgeCommReportsOptions
    End Get
    Set(ByVal value As PurgeCommReportsOptions)
      _PurgeCommReportsOptions = value
    End Set
  End Property

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Try
      Options.SavePurgedRecords = CheckBox1.Checked
      Options.StartDate = dtStart.Value
      Options.EndDate = dtEnd.Value

      ' The path is checked only when saving is requested, and it can only come from Browse, since
      ' OK never reads TextBox1.
      Dim IsOk As Boolean = True 'default
      If CheckBox1.Checked Then
        'Need to make sure something has been choosen for file path.
        If Options.FilePath.Length = 0 Then _
         IsOk = False
        If IsOk Then
          Me.Close()
        Else
          ' The form stays open after this message, so the user can browse for a path and press OK
          ' again.
          Dim result As DialogResult = MessageBox.Show(I18n.GetString("FRMP_FILEPAT_375"), I18n.GetString("FRMP_PURGEDI_376"), MessageBoxButtons.OK)
        End If
      Else
        Me.Close()
      End If 'checked
    Catch ex As Exception
      _ex.HandleException(ex, True)
    End Try

  End Sub

    Public Property SelectedReports() As CommTransmissionReportSpanning
        Get
            Return _selectedReports
        End Get
        Set(ByVal value As CommTransmissionReportSpanning)
            _selectedReports = value
            Try
                ' The setter also copies the selection into the current options object, and any
                ' exception from that copy is ignored.
                If Options IsNot Nothing Then
                    Options.SelectedReports = value
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

  Private Sub frmPurgeCommReportRange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      CheckBox1.Checked = True
      'If they are purging by Session date then it looks for the original date and will set the dates to just that date
      If Not Tag Is Nothing AndAlso TypeOf Tag Is DateTime Then
        dtStart.Value = CDate(Me.Tag).Date
        dtEnd.Value = CDate(Me.Tag).Date
      End If
      ' Re-applies the selection in case Options was replaced through its setter after
      ' SelectedReports was assigned.
      Options.SelectedReports = SelectedReports
            If Not SelectedReports Is Nothing Then
                ' With a selection present, the date group is locked, but the picker values are
                ' still copied into Options on OK.
                grpDates.Enabled = False
            Else
                grpDates.Enabled = True
            End If
    Catch ex As Exception
      _ex.HandleException(ex, True)
    Finally
      _loading = False
    End Try
  End Sub

  Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
    Try
      Using SaveFileDialog As New SaveFileDialog()
        SaveFileDialog.DefaultExt = "rpts"
        SaveFileDialog.InitialDirectory = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports"
        SaveFileDialog.Filter = "Comm Reports (*.rpts)|*.rpts"

        ' Slashes and backslashes in the short date become dashes so the date can be used in a
        ' file name, for example M/d/yyyy becomes M-d-yyyy.
        Dim sDate As String = dtStart.Value.Date.ToShortDateString().Replace("/", "-").Replace("\", "-")
        Dim eDate As String = dtEnd.Value.Date.ToShortDateString().Replace("/", "-").Replace("\", "-")

        ' When reports were selected, the suggested file name carries the "_Selected_" marker.
        If Not (SelectedReports Is Nothing) AndAlso SelectedReports.ReportIDs.Count > 0 Then
            SaveFileDialog.FileName = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports\CommReports_Selected_" & sDate & "_" & eDate
        Else
            SaveFileDialog.FileName = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports\CommReports_" & sDate & "_" & eDate
        End If

        If (SaveFileDialog.ShowDialog() = DialogResult.OK) Then
          If (SaveFileDialog.FileName.Length > 0) Then
            Options.FilePath = SaveFileDialog.FileName()
            TextBox1.Text = Options.FilePath
          End If 'have value
        Else
          'Cancelled save file dialog
          Options.FilePath = ""
          ' Cancelling the dialog clears any earlier path, so OK will refuse to close while saving
          ' is still checked.
          TextBox1.Text = ""
        End If
      End Using 'SaveFile Dialog
    Catch ex As Exception
      _ex.HandleException(ex, True)
    End Try

  End Sub

  Private Sub dtStart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStart.ValueChanged
    Try
      If _loading Then Return

      ' Pulls the start back to the end date; that assignment raises this handler again, and the
      ' second call finds no conflict.
      If dtStart.Value > dtEnd.Value Then
        dtStart.Value = dtEnd.Value
      End If
    Catch ex As Exception
      _ex.HandleException(ex, True)
    End Try
  End Sub

  Private Sub dtEnd_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEnd.ValueChanged
    Try
      If _loading Then Return

      ' Pushes the end up to the start date, the mirror of the start picker's rule, so the start
      ' date is never later than the end date.
      If dtEnd.Value < dtStart.Value Then
        dtEnd.Value = dtStart.Value
      End If
    Catch ex As Exception
      _ex.HandleException(ex, True)
    End Try
  End Sub

  Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
    Try
      If CheckBox1.Checked Then
        ' The save group is enabled only while saving is checked, which matches the path check
        ' that OK performs.
        Me.grpSave.Enabled = True
      Else
        Me.grpSave.Enabled = False
      End If
    Catch ex As Exception
      _ex.HandleException(ex, True)
    End Try
  End Sub

#End Region
End Class
