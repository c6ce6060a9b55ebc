''' <summary>
''' Previews and prints a grid report in landscape, and passes Excel export column events on to the
''' caller. Call one of the two CanShowPreview overloads first. Each attaches a grid to
''' UltraGridPrintDocument1 and that document to the preview dialog, and returns False when no
''' printer is installed. The list overload binds data to GridPointer, and binding raises
''' InitializeLayout. That handler uses the stored column mappings to hide, order, caption, format
''' and size the columns. The grid overload sets _byPassInit so the layout handler leaves the
''' supplied grid untouched. BeginPrint applies the date stamp and the margins at print time.
''' </summary>
Public Class ctlUltraReportPrinter
    ''' <summary>
    ''' Kept separately so the width can be read back even when GridPointer is Nothing.
    ''' </summary>
    Private _reportWidth As Integer
    ''' <summary>
    ''' Set only by the list overload of CanShowPreview. When it is Nothing, the layout handler does
    ''' no formatting.
    ''' </summary>
    Private _colMappings As ControllerEmulation.ColInfoCollection

    ''' <summary>
    ''' Its ToString text is compared with one type name in the layout handler to pick numeric
    ''' formatting.
    ''' </summary>
    Private _datasrc As System.Collections.IList


    ''' <summary>
    ''' Order is Left, Right, Top, Bottom, applied in BeginPrint. Each defaults to 20, which is 0.2
    ''' inch in PrintDocument hundredths.
    ''' </summary>
    Private _margins(3) As Integer
    Private _ex As New L337Toolkit.UnexpectedExceptionHandler("ctlUltraReportPrinter")
    ''' <summary>
    ''' Event which allows the client calling this control to format
    ''' excel columns during an export.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event FormatColumns(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ExcelExport.InitializeColumnEventArgs)
#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' True while previewing a caller's grid, so InitializeLayout skips the mapping-based layout
    ''' for it.
    ''' </summary>
    Private _byPassInit As Boolean = False
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _margins(0) = 20
        _margins(1) = 20
        _margins(2) = 20
        _margins(3) = 20
        ' Set the report grid pointer
        Try
            ' GridPointer is WithEvents, so assigning it hooks the InitializeLayout handler to
            ' this control's own grid. Any failure is ignored.
            Me.GridPointer = Me.UltraGrid1
        Catch ex As Exception

        End Try

    End Sub

#Region "Delegates and Handlers"

    ''' <summary>
    ''' Reassigning this through SetGridReference moves the InitializeLayout handler to the new
    ''' grid.
    ''' </summary>
    Public WithEvents GridPointer As Infragistics.Win.UltraWinGrid.UltraGrid

#End Region

#End Region

    Public Property ReportWidth() As Integer
        Get
            Return Me._reportWidth
        End Get
        Set(ByVal value As Integer)
            Me._reportWidth = value
            ' Guards against a failed or cleared grid reference; the width is still stored.
            If Not GridPointer Is Nothing Then
                GridPointer.Width = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Previews an existing grid without reformatting it. If ogrid is Nothing or an outer exception
    ''' occurs, the function ends without a Return and yields False.
    ''' </summary>
    Public Function CanShowPreview(ByRef ogrid As Infragistics.Win.UltraWinGrid.UltraGrid) As Boolean
        Try
            _byPassInit = True
            If Not ogrid Is Nothing Then
                Me.UltraGridPrintDocument1.Grid = ogrid
                ' With no installed printer, page settings cannot be resolved, so preview is
                ' refused.
                If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
                    Return False
                Else
                    Try
                        Me.UltraGridPrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = True
                        Me.UltraPrintPreviewDialog1.Document = Me.UltraGridPrintDocument1
                    Catch ex As Exception
                        Return False
                    End Try
                    Return True
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The mappings and source are stored before binding, because DataBind raises InitializeLayout
    ''' and that handler reads both fields.
    ''' </summary>
    Public Function CanShowPreview(ByVal dataSrc As System.Collections.IList, _
                                ByVal colMappings As ControllerEmulation.ColInfoCollection) As Boolean
        Try
            _byPassInit = False
            _colMappings = colMappings
            _datasrc = dataSrc
            If Not dataSrc Is Nothing Then
                If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
                    Return False
                Else
                    Try
                        Me.UltraGridPrintDocument1.Grid = Me.GridPointer
                        Me.GridPointer.DataSource = dataSrc
                        ' Binding triggers the layout handler, which applies _colMappings to the
                        ' fresh columns.
                        Me.GridPointer.DataBind()
                        Me.UltraGridPrintDocument1.PrinterSettings.DefaultPageSettings.Landscape = True
                        Me.UltraPrintPreviewDialog1.Document = Me.UltraGridPrintDocument1
                    Catch ex As Exception
                        Me._ex.HandleException(ex, True)
                        Return False
                    End Try
                    Return True
                End If
            Else
                ' A Nothing source gives False before any printer check.
                Return False
            End If
        Catch ex As Exception
            Me._ex.HandleException(ex, True)
            Return False

        End Try
    End Function

    Public Sub SetGridReference(ByRef oGrid As Infragistics.Win.UltraWinGrid.UltraGrid)
        Try
            Me.GridPointer = oGrid
        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on layout initialization of whichever grid GridPointer holds. It exits early when
    ''' mappings or data are missing or when bypassing.
    ''' </summary>
    Private Shadows Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles GridPointer.InitializeLayout
        Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid
        Try
            If _colMappings Is Nothing Then
                Exit Sub
            End If

            If _datasrc Is Nothing Then
                Exit Sub
            End If

            If _byPassInit Then
                Exit Sub
            End If
            grid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
            If grid Is Nothing Then
                Exit Sub
            End If
            ' For this one source type, every column except Site and Controller gets the N0
            ' format. For example, 1234.5 shows as "1,235" in an en-US culture.
            If _datasrc.ToString = "RenvaVio.ACCFlowSummaryItems" Then
                Dim i2 As Infragistics.Win.UltraWinGrid.UltraGridColumn
                Dim colEnum As Infragistics.Win.UltraWinGrid.ColumnEnumerator = e.Layout.Bands(0).Columns.GetEnumerator
                While colEnum.MoveNext()
                    i2 = colEnum.Current
                    If i2.ToString <> "Site" And i2.ToString <> "Controller" Then
                        i2.Format = "N0"
                    End If
                End While
            End If

            ' Set all columns not in the associated _colMapping to Hidden
            For i As Integer = 0 To grid.DisplayLayout.Bands(0).Columns.Count - 1
                ' Hiding everything first means only columns found in the mappings end up visible.
                grid.DisplayLayout.Bands(0).Columns(i).Hidden = True
            Next
            For Each de As DictionaryEntry In Me._colMappings
                Dim colinfo As ControllerEmulation.ColInfoForPrinting = CType(de.Value, ControllerEmulation.ColInfoForPrinting)
            Next

            ' Format All Columns Based on the controlsettings passed in
            For Each de As DictionaryEntry In Me._colMappings
                Dim colinfo As ControllerEmulation.ColInfoForPrinting = CType(de.Value, ControllerEmulation.ColInfoForPrinting)



                ' assign the column info if the column is tied to a column header cell in the grid.
                '  If columns should be hidden, then that will have been done in the layout initialization.
                If grid.DisplayLayout.Bands(0).Columns.Exists(colinfo.ColumnKey) Then
                    ' Mapping keys that are absent from the bound data are skipped, because of the
                    ' Exists check.
                    grid.DisplayLayout.Bands(0).Columns(colinfo.ColumnKey).Header.VisiblePosition = colinfo.VisiblePosition
                    grid.DisplayLayout.Bands(0).Columns(colinfo.ColumnKey).Header.Caption = colinfo.Caption
                    grid.DisplayLayout.Bands(0).Columns(colinfo.ColumnKey).Hidden = False
                    ' Len returns 0 for both Nothing and an empty string, so the column's default
                    ' format is kept in either case.
                    If Len(colinfo.DateTimeFormat) > 0 Then
                        grid.DisplayLayout.Bands(0).Columns(colinfo.ColumnKey).Format = colinfo.DateTimeFormat
                    End If
                    grid.DisplayLayout.Bands(0).Columns(colinfo.ColumnKey).Width = colinfo.ColumnWidth



                End If


            Next
            ' ExtendLastColumn stretches the final column to fill the grid width. None leaves the
            ' mapped widths as set above.
            If Me._colMappings.AutoFitColumns Then
                grid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
            Else
                grid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.None
            End If


        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The getter returns the stored array itself, so changing its elements changes the margins
    ''' used at the next print. An array with fewer than four elements makes BeginPrint throw, and
    ''' the exception handler catches it.
    ''' </summary>
    Public Property Margins() As Integer()
        Get
            Return Me._margins
        End Get
        Set(ByVal Value As Integer())
            Me._margins = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs on each print start, so the timestamp reflects the moment of printing rather than when
    ''' the preview was prepared.
    ''' </summary>
    Private Sub UltraGridPrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles UltraGridPrintDocument1.BeginPrint

        Try
            ' Stamp the date and time into the header and footer
            Me.UltraGridPrintDocument1.Header.TextLeft = System.DateTime.Now.ToShortDateString & " " & System.DateTime.Now.ToShortTimeString


            ' The footer carries the same date and time text as the header.
            Me.UltraGridPrintDocument1.Footer.TextLeft = System.DateTime.Now.ToShortDateString & " " & System.DateTime.Now.ToShortTimeString


            ' Page orientation is expected to be landscape
            Me.UltraGridPrintDocument1.DefaultPageSettings.Landscape = True
            ' Applied here rather than in the constructor, so margins set through the Margins
            ' property after construction still take effect.
            Me.UltraGridPrintDocument1.DefaultPageSettings.Margins.Left = Me._margins(0)
            Me.UltraGridPrintDocument1.DefaultPageSettings.Margins.Right = Me._margins(1)
            Me.UltraGridPrintDocument1.DefaultPageSettings.Margins.Top = Me._margins(2)
            Me.UltraGridPrintDocument1.DefaultPageSettings.Margins.Bottom = Me._margins(3)


        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Hands each exported column to FormatColumns subscribers. With no subscribers, export runs
    ''' with default formatting.
    ''' </summary>
    Private Sub UltraGridExcelExporter1_InitializeColumn(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ExcelExport.InitializeColumnEventArgs) Handles UltraGridExcelExporter1.InitializeColumn
        Try
            RaiseEvent FormatColumns(sender, e)
        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        End Try
    End Sub
End Class
