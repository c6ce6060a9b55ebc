' Lets the user choose which ET settings columns are shown, reading from and writing back to the
' shared string collection in ApplicationFeaturesManager. On load each "name=flag" entry becomes
' an ETColumn in mETColumns, which is bound to grdETColumns so grid edits land in that list. OK
' rewrites the shared collection from the list in the same format. Cancel leaves it untouched, and
' the constructor defaults DialogResult to Cancel.
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports IMMSControlsSupport
Imports L337Toolkit
Imports Infragistics.Win.UltraWinGrid
Imports GenericCommManager

Public Class frmConfigureETSettingsColumns

#Region "variable declarations"

    Private mExceptionHandler As New UnexpectedExceptionHandler("frmConfigureETSettingsColumns")

    ''' <summary>
    ''' Holds one ETColumn per parsed entry; it is both the grid's data source and the list OK
    ''' writes back.
    ''' </summary>
    Private mETColumns As New ETSettingsColumnVisibility

#End Region

#Region "Load events"

    Private Sub frmConfigureETSettingsColumns_Load(ByVal sender As Object, _
                                                   ByVal e As System.EventArgs) _
                                               Handles MyBase.Load

        Try
            Dim vColumnNames As StringCollection
            Dim vName As String
            Dim vTmpString As String

            Dim vStrings() As String
            Dim vColumn As String
            Dim vVisible As String

            Dim vVBoolean As Boolean
            Dim vNewColumn As ETColumn
            Dim vVInteger As Integer

            vColumnNames = mdlApplicationFeatures.ApplicationFeaturesManager.ETSettingsColumnVisibility

            ' Entries that are empty or lack '=' are skipped. For "Notes=0" the column is Notes
            ' and hidden; any other integer, as in "Notes=2", makes it visible, and text after a
            ' second '=' is ignored.
            For Each vName In vColumnNames
                vTmpString = vName
                If Len(vTmpString) > 0 Then
                    If (vTmpString.Contains("=")) Then
                        vStrings = vTmpString.Split("="c)

                        vColumn = vStrings(0)
                        vVisible = vStrings(1)

                        ' A value that is not a whole number makes CInt throw, which jumps to the
                        ' handler and leaves the grid unbound.
                        vVInteger = CInt(vVisible)

                        If (vVInteger = 0) Then
                            vVBoolean = False
                        Else
                            vVBoolean = True
                        End If

                        vNewColumn = New ETColumn
                        vNewColumn.Column = vColumn
                        vNewColumn.Visible = vVBoolean

                        Me.mETColumns.Add(vNewColumn)

                    End If
                End If
            Next

            ' Binding happens only after the whole list is built, so the layout event sees every
            ' row.
            Me.grdETColumns.DataSource = mETColumns

        Catch vEx As Exception
            Me.mExceptionHandler.HandleException(vEx, True)
        End Try

    End Sub

#End Region

#Region "button click event handlers"

    Private Sub btnCancel_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) _
                            Handles btnCancel.Click

        Try

            Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Catch vEx As Exception
            Me.mExceptionHandler.HandleException(vEx, True)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, _
                            ByVal e As System.EventArgs) _
                        Handles btnOK.Click

        Dim vColumn As ETColumn
        Dim vString As String

        Try

            Me.DialogResult = Windows.Forms.DialogResult.OK

            ' Clearing first makes the collection an exact copy of the edited list instead of old
            ' and new entries side by side.
            mdlApplicationFeatures.ApplicationFeaturesManager.ETSettingsColumnVisibility.Clear()

            For Each vColumn In mETColumns
                ' Writes the same name=1/0 form that Load parses, so a saved entry reloads with
                ' the same visibility.
                vString = vColumn.Column & "=" & IIf(vColumn.Visible, "1", "0")

                mdlApplicationFeatures.ApplicationFeaturesManager.ETSettingsColumnVisibility.Add(vString)

            Next
        Catch vEx As Exception
            Me.mExceptionHandler.HandleException(vEx, True)
        End Try
    End Sub

#End Region

#Region "properties"

    ''' <summary>
    ''' Returns the live bound list; assigning a new one replaces the field but does not rebind the
    ''' grid.
    ''' </summary>
    Public Property ETCols() As ETSettingsColumnVisibility
        Get
            Return Me.mETColumns
        End Get
        Set(ByVal Value As ETSettingsColumnVisibility)
            Me.mETColumns = Value
        End Set
    End Property

#End Region

#Region "constructor(s)"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

#End Region

    Private Sub grdETColumns_InitializeLayout(ByVal sender As Object, _
                                              ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) _
                                          Handles grdETColumns.InitializeLayout

        Try

            ' Without a data source only unbound columns are cleared; with one but no columns yet,
            ' the DisplayText lookup is skipped.
            If Me.grdETColumns.DataSource Is Nothing Then
                e.Layout.Bands(0).Columns.ClearUnbound()
            Else
                If Me.grdETColumns.DisplayLayout.Bands(0).Columns.Count = 0 Then
                    Return
                Else
                    ' DisplayText cells cannot be activated for editing, and the header takes a
                    ' localized caption.
                    Me.grdETColumns.DisplayLayout.Bands(0).Columns.Item("DisplayText").CellActivation = Activation.Disabled
                    Me.grdETColumns.DisplayLayout.Bands(0).Columns.Item("DisplayText").Header.Caption = I18n.GetString("FRMC_COLUMNN_1769")
                End If
            End If
        Catch vEx As Exception
            Me.mExceptionHandler.HandleException(vEx, True)
        End Try

    End Sub
End Class
