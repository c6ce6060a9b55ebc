' Stands in for Infragistics.Documents.Report and Infragistics.Documents.Graphics (Infragistics NetAdvantage, not to
' be had here): the report object model IMMS builds (sections, headers, bands, grids, texts, canvases). Publish hands
' the report's texts, grid rows and canvas images, in reading order, to iTextSharp for PDF; other formats get the
' texts and rows as plain text.
Imports System.IO

Namespace Infragistics.Documents.Graphics
    Public Enum FontStyle
        Regular = 0
        Bold = 1
        Italic = 2
        Underline = 4
    End Enum
    Public Class Color
        Public Sub New(r As Integer, g As Integer, b As Integer)
            Value = System.Drawing.Color.FromArgb(r, g, b)
        End Sub
        Public ReadOnly Property Value As System.Drawing.Color
    End Class
    Public Class Font
        Public Sub New(name As String, size As Single)
            Me.New(name, size, FontStyle.Regular)
        End Sub
        Public Sub New(name As String, size As Single, style As FontStyle)
            Me.Name = name
            Me.Size = size
            Me.Style = style
        End Sub
        Public Property Name As String
        Public Property Size As Single
        Public Property Style As FontStyle
    End Class
    Public Class Pen
        Public Sub New(color As Color, width As Single)
            Me.Color = color
            Me.Width = width
        End Sub
        Public ReadOnly Property Color As Color
        Public ReadOnly Property Width As Single
    End Class
    Public Class Brush
        Public Sub New(color As Color)
            Me.Color = color
        End Sub
        Public ReadOnly Property Color As Color
    End Class
    Public NotInheritable Class Brushes
        Public Shared ReadOnly Property Black As New Brush(New Color(0, 0, 0))
        Public Shared ReadOnly Property WhiteSmoke As New Brush(New Color(245, 245, 245))
    End Class
End Namespace

Namespace Infragistics.Documents.Report
    Public Enum Alignment
        Left = 0
        Center = 1
        Right = 2
        Top = 3
        Middle = 4
        Bottom = 5
    End Enum
    Public Enum FileFormat
        PDF = 0
        XPS = 1
        Text = 2
    End Enum
    Public Enum PageOrientation
        Portrait = 0
        Landscape = 1
    End Enum

    Public Class Borders
        Public Sub New(pen As Infragistics.Documents.Graphics.Pen)
            Me.Pen = pen
        End Sub
        Public ReadOnly Property Pen As Infragistics.Documents.Graphics.Pen
    End Class
    Public Class Background
        Public Sub New(brush As Infragistics.Documents.Graphics.Brush)
            Me.Brush = brush
        End Sub
        Public Sub New(color As Infragistics.Documents.Graphics.Color)
            Me.Brush = New Infragistics.Documents.Graphics.Brush(color)
        End Sub
        Public ReadOnly Property Brush As Infragistics.Documents.Graphics.Brush
    End Class
    Public Class Paddings
        Public Sub New()
        End Sub
        Public Sub New(horizontal As Single, vertical As Single)
            Left = horizontal : Right = horizontal : Top = vertical : Bottom = vertical
        End Sub
        Public Property Left As Single
        Public Property Right As Single
        Public Property Top As Single
        Public Property Bottom As Single
        Public WriteOnly Property All As Single
            Set(value As Single)
                Left = value : Right = value : Top = value : Bottom = value
            End Set
        End Property
    End Class
    Public Class ContentAlignment
        Public Sub New(horizontal As Alignment, vertical As Alignment)
            Me.Horizontal = horizontal
            Me.Vertical = vertical
        End Sub
        Public Sub New()
        End Sub
        Public Property Horizontal As Alignment
        Public Property Vertical As Alignment
    End Class
    Public Class TextAlignment
        Inherits ContentAlignment
        Public Sub New(horizontal As Alignment, vertical As Alignment)
            MyBase.New(horizontal, vertical)
        End Sub
    End Class
    Public MustInherit Class Width
    End Class
    Public Class FixedWidth
        Inherits Width
        Public Sub New(value As Single)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Single
    End Class
    Public MustInherit Class Height
    End Class
    Public Class FixedHeight
        Inherits Height
        Public Sub New(value As Single)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Single
    End Class
    Public Class RelativeHeight
        Inherits Height
        Public Sub New(value As Single)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Single
    End Class
    Public Class PageSize
        Public Sub New(width As Single, height As Single)
            Me.Width = width
            Me.Height = height
        End Sub
        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single
    End Class

    ''' <summary>What the report holds, in reading order: text lines, grid rows and drawn images.</summary>
    Friend Class Block
        Public Text As String
        Public Cells As List(Of String)
        Public Image As System.Drawing.Bitmap
        Public Bold As Boolean
    End Class

    ''' <summary>The report: its sections, printing preferences and Publish.</summary>
    Public Class Report
        Friend ReadOnly Sections As New List(Of Section.SectionImpl)
        Public ReadOnly Property Preferences As New Preferences.ReportPreferences
        Public Function AddSection() As Section.ISection
            Dim s As New Section.SectionImpl(Me)
            Sections.Add(s)
            Return s
        End Function
        Friend Function Blocks() As List(Of Block)
            Dim l As New List(Of Block)
            For Each s As Section.SectionImpl In Sections
                s.Collect(l)
            Next
            Return l
        End Function
        ''' <summary>Writes the report to the file.</summary>
        Public Sub Publish(fileName As String, format As FileFormat)
            ' Only texts, grid cell texts, bold and canvas images reach the file in this stub.
            ' Fonts, sizes, colours, paddings, alignments, widths, heights, borders and
            ' backgrounds are dropped, and the PDF page is Letter, turned only by the report's
            ' paper orientation, whatever PaperSize or a section's PageSize says. The real report
            ' lays all of these out.
            ReportWriter.Write(Blocks(), fileName, format, Preferences.Printing.PaperOrientation = Preferences.Printing.PaperOrientation.Landscape)
        End Sub
        Public Sub Publish(stream As Stream, format As FileFormat)
            Dim tmp As String = Path.GetTempFileName()
            Publish(tmp, format)
            Dim data As Byte() = File.ReadAllBytes(tmp)
            stream.Write(data, 0, data.Length)
            File.Delete(tmp)
        End Sub
    End Class

    ''' <summary>Writes the blocks of a report: as a PDF document, else one line per text and tab-separated cells per grid row.</summary>
    Friend Module ReportWriter
        Public Sub Write(blocks As List(Of Block), fileName As String, format As FileFormat, landscape As Boolean)
            ' Any format other than PDF, XPS included, is written here as plain text lines, unlike
            ' the real Publish, which writes an XPS document for XPS.
            If format = FileFormat.PDF Then
                WritePdf(blocks, fileName, landscape)
                Return
            End If
            Dim lines As New List(Of String)
            For Each b As Block In blocks
                If b.Cells IsNot Nothing Then
                    lines.Add(String.Join(vbTab, b.Cells))
                ElseIf b.Text IsNot Nothing Then
                    lines.Add(b.Text)
                End If
            Next
            File.WriteAllLines(fileName, lines)
        End Sub

        Private Sub WritePdf(blocks As List(Of Block), fileName As String, landscape As Boolean)
            Dim size As iTextSharp.text.Rectangle = If(landscape, iTextSharp.text.PageSize.Letter.Rotate(), iTextSharp.text.PageSize.Letter)
            Dim doc As New iTextSharp.text.Document(size, 25, 25, 25, 25)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                iTextSharp.text.pdf.PdfWriter.GetInstance(doc, fs)
                doc.Open()
                Dim normal As iTextSharp.text.Font = iTextSharp.text.FontFactory.GetFont(iTextSharp.text.FontFactory.HELVETICA, 10)
                Dim bold As iTextSharp.text.Font = iTextSharp.text.FontFactory.GetFont(iTextSharp.text.FontFactory.HELVETICA_BOLD, 10)
                Dim table As iTextSharp.text.pdf.PdfPTable = Nothing
                For Each b As Block In blocks
                    If b.Cells IsNot Nothing AndAlso b.Cells.Count > 0 Then
                        ' Consecutive rows of as many cells make one table.
                        If table Is Nothing OrElse table.NumberOfColumns <> b.Cells.Count Then
                            If table IsNot Nothing Then doc.Add(table)
                            table = New iTextSharp.text.pdf.PdfPTable(b.Cells.Count) With {.WidthPercentage = 100}
                        End If
                        For Each c As String In b.Cells
                            table.AddCell(New iTextSharp.text.Phrase(c, If(b.Bold, bold, normal)))
                        Next
                        Continue For
                    End If
                    If table IsNot Nothing Then doc.Add(table) : table = Nothing
                    If b.Image IsNot Nothing Then
                        Using ms As New MemoryStream()
                            b.Image.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                            Dim img As iTextSharp.text.Image = iTextSharp.text.Image.GetInstance(ms.ToArray())
                            img.ScaleToFit(size.Width - 50, size.Height - 50)
                            doc.Add(img)
                        End Using
                    ElseIf b.Text IsNot Nothing Then
                        doc.Add(New iTextSharp.text.Paragraph(If(b.Text = "", " ", b.Text), If(b.Bold, bold, normal)))
                    End If
                Next
                If table IsNot Nothing Then doc.Add(table)
                doc.Close()
            End Using
        End Sub
    End Module

    Public Interface ICanvas
        Function CreateGraphics() As System.Drawing.Graphics
    End Interface
    Friend Class CanvasImpl
        Implements ICanvas
        Friend Bitmap As System.Drawing.Bitmap
        Friend ReadOnly Width As Integer
        Friend ReadOnly Height As Integer
        Public Sub New(width As Integer, height As Integer)
            Me.Width = width
            Me.Height = height
        End Sub
        Public Function CreateGraphics() As System.Drawing.Graphics Implements ICanvas.CreateGraphics
            Bitmap = New System.Drawing.Bitmap(Width, Height)
            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Bitmap)
            g.Clear(System.Drawing.Color.White)
            Return g
        End Function
    End Class
End Namespace

Namespace Infragistics.Documents.Report.Preferences
    Public Class ReportPreferences
        Public ReadOnly Property Printing As New Printing.PrintingPreferences
    End Class
End Namespace

Namespace Infragistics.Documents.Report.Preferences.Printing
    Public Enum PaperSize
        Letter = 0
        Legal = 1
        A4 = 2
    End Enum
    Public Enum PaperOrientation
        Portrait = 0
        Landscape = 1
    End Enum
    Public Class PrintingPreferences
        Public Property PaperSize As PaperSize
        Public Property PaperOrientation As PaperOrientation
        Public Property FitToMargins As Boolean
    End Class
End Namespace

Namespace Infragistics.Documents.Report.Text
    Public Class Style
        Public Sub New()
        End Sub
        Public Sub New(font As Infragistics.Documents.Graphics.Font, brush As Infragistics.Documents.Graphics.Brush)
            Me.Font = font
            Me.Brush = brush
        End Sub
        Public Property Font As Infragistics.Documents.Graphics.Font
        Public Property Brush As Infragistics.Documents.Graphics.Brush
    End Class

    Public Interface IText
        Sub AddContent(text As String)
        Sub AddRichContent(text As String)
        Sub AddLineBreak()
        Property Alignment As TextAlignment
        Property Height As Height
        Property Width As Width
        ReadOnly Property Paddings As Paddings
        Property Style As Style
        Property Background As Background
    End Interface
    Friend Class TextImpl
        Implements IText
        Friend ReadOnly Lines As New List(Of String) From {""}
        Public Sub AddContent(text As String) Implements IText.AddContent
            Lines(Lines.Count - 1) &= text
        End Sub
        Public Sub AddRichContent(text As String) Implements IText.AddRichContent
            ' Rich content carries markup tags; the plain text is what is kept.
            AddContent(System.Text.RegularExpressions.Regex.Replace(If(text, ""), "\[[^\]]*\]", ""))
        End Sub
        Public Sub AddLineBreak() Implements IText.AddLineBreak
            Lines.Add("")
        End Sub
        Public Property Alignment As TextAlignment Implements IText.Alignment
        Public Property Height As Height Implements IText.Height
        Public Property Width As Width Implements IText.Width
        Public ReadOnly Property Paddings As New Paddings Implements IText.Paddings
        Public Property Background As Background Implements IText.Background
        Public Property Style As New Style(New Infragistics.Documents.Graphics.Font("Arial", 10), Infragistics.Documents.Graphics.Brushes.Black) Implements IText.Style
        Friend ReadOnly Property Value As String
            Get
                Return String.Join(Environment.NewLine, Lines)
            End Get
        End Property
        Friend Sub Collect(l As List(Of Block))
            For Each s As String In Lines
                l.Add(New Block With {.Text = s, .Bold = Style?.Font IsNot Nothing AndAlso (Style.Font.Style And Infragistics.Documents.Graphics.FontStyle.Bold) <> 0})
            Next
        End Sub
    End Class
End Namespace

Namespace Infragistics.Documents.Report.Grid
    Public Class GridPattern
        Public Property Background As Background
        Public Property Borders As Borders
        Public Property Paddings As Paddings
    End Class
    Public Class GridCellPattern
        Public Property Alignment As ContentAlignment
        Public Property Borders As Borders
        Public Property Paddings As Paddings
        Public Property Background As Background
        Public Sub Apply(cell As IGridCell)
            ' In this stub a cell pattern is only recorded on the cell and never reaches the
            ' output, whereas the real pattern gives the cell its alignment, borders, paddings and
            ' background.
            Dim c As GridCellImpl = TryCast(cell, GridCellImpl)
            If c IsNot Nothing Then c.Pattern = Me
        End Sub
    End Class

    Public Interface IGridCell
        Function AddText() As Text.IText
        Property ColSpan As Integer
        Property Width As Width
    End Interface
    Public Interface IGridRow
        Function AddCell() As IGridCell
        Property Height As Height
    End Interface
    Public Interface IGridHeader
        Inherits IGridRow
        Property Repeat As Boolean
    End Interface
    Public Interface IGridColumn
        Property Width As Width
    End Interface
    Public Interface IGrid
        Function AddColumn() As IGridColumn
        Function AddRow() As IGridRow
        Sub ApplyPattern(pattern As GridPattern)
        ReadOnly Property Header As IGridHeader
        Property Width As Width
    End Interface

    Friend Class GridCellImpl
        Implements IGridCell
        Friend Pattern As GridCellPattern
        Friend ReadOnly Texts As New List(Of Text.TextImpl)
        Public Function AddText() As Text.IText Implements IGridCell.AddText
            Dim t As New Text.TextImpl()
            Texts.Add(t)
            Return t
        End Function
        ''' <summary>
        ''' ColSpan is kept but never used in this stub. A spanning cell is one more cell in its
        ''' row, so a PDF table starts anew whenever the cell count changes, unlike the real grid,
        ''' which spans the cell over columns.
        ''' </summary>
        Public Property ColSpan As Integer = 1 Implements IGridCell.ColSpan
        Public Property Width As Width Implements IGridCell.Width
        Friend ReadOnly Property Value As String
            Get
                Return String.Join(" ", Texts.Select(Function(t) t.Value.Replace(Environment.NewLine, " ")))
            End Get
        End Property
    End Class
    Friend Class GridRowImpl
        Implements IGridHeader
        Friend ReadOnly Cells As New List(Of GridCellImpl)
        Public Function AddCell() As IGridCell Implements IGridRow.AddCell
            Dim c As New GridCellImpl()
            Cells.Add(c)
            Return c
        End Function
        Public Property Height As Height Implements IGridRow.Height
        Public Property Repeat As Boolean Implements IGridHeader.Repeat
    End Class
    Friend Class GridColumnImpl
        Implements IGridColumn
        Public Property Width As Width Implements IGridColumn.Width
    End Class
    Friend Class GridImpl
        Implements IGrid
        Private ReadOnly _header As New GridRowImpl
        Friend ReadOnly Rows As New List(Of GridRowImpl)
        Friend ReadOnly Columns As New List(Of GridColumnImpl)
        Friend Pattern As GridPattern
        Public Function AddColumn() As IGridColumn Implements IGrid.AddColumn
            Dim c As New GridColumnImpl()
            Columns.Add(c)
            Return c
        End Function
        Public Function AddRow() As IGridRow Implements IGrid.AddRow
            Dim r As New GridRowImpl()
            Rows.Add(r)
            Return r
        End Function
        Public Sub ApplyPattern(pattern As GridPattern) Implements IGrid.ApplyPattern
            Me.Pattern = pattern
        End Sub
        Public ReadOnly Property Header As IGridHeader Implements IGrid.Header
            Get
                Return _header
            End Get
        End Property
        Public Property Width As Width Implements IGrid.Width
        Friend Sub Collect(l As List(Of Block))
            ' The header row is written once, first and bold, and Repeat is ignored, unlike the
            ' real grid, which repeats a header marked Repeat on each page.
            For Each r As GridRowImpl In New GridRowImpl() {_header}.Concat(Rows)
                If r.Cells.Count = 0 Then Continue For
                l.Add(New Block With {.Cells = r.Cells.Select(Function(c) c.Value).ToList(), .Bold = r Is _header})
            Next
        End Sub
    End Class
End Namespace

Namespace Infragistics.Documents.Report.Band
    Public Interface IBand
        Function AddGrid() As Grid.IGrid
        Function AddText() As Text.IText
        Sub AddGap()
    End Interface
    Friend Class BandImpl
        Implements IBand
        Friend ReadOnly Items As New List(Of Object)
        Public Function AddGrid() As Grid.IGrid Implements IBand.AddGrid
            Dim g As New Grid.GridImpl()
            Items.Add(g)
            Return g
        End Function
        Public Function AddText() As Text.IText Implements IBand.AddText
            Dim t As New Text.TextImpl()
            Items.Add(t)
            Return t
        End Function
        Public Sub AddGap() Implements IBand.AddGap
            Items.Add("")
        End Sub
        Friend Sub Collect(l As List(Of Block))
            For Each o As Object In Items
                If TypeOf o Is Grid.GridImpl Then DirectCast(o, Grid.GridImpl).Collect(l)
                If TypeOf o Is Text.TextImpl Then DirectCast(o, Text.TextImpl).Collect(l)
                If TypeOf o Is String Then l.Add(New Block With {.Text = ""})
            Next
        End Sub
    End Class
End Namespace

Namespace Infragistics.Documents.Report.Section
    Public Interface ISectionHeader
        Function AddText(x As Single, y As Single) As Text.IText
        Property Height As Single
        Property Repeat As Boolean
    End Interface
    Public Class PageAlignment
        Public Property Horizontal As Alignment
        Public Property Vertical As Alignment
    End Class
    Public Interface ISection
        Function AddHeader() As ISectionHeader
        Function AddBand() As Band.IBand
        Function AddCanvas() As ICanvas
        ReadOnly Property PagePaddings As Paddings
        Property PageOrientation As PageOrientation
        ReadOnly Property PageAlignment As PageAlignment
        Property PageSize As PageSize
    End Interface

    Friend Class SectionHeaderImpl
        Implements ISectionHeader
        Friend ReadOnly Texts As New List(Of Text.TextImpl)
        ''' <summary>
        ''' The x and y positions are ignored in this stub. Header texts are written as ordinary
        ''' lines in the order added, not placed at that point of the page.
        ''' </summary>
        Public Function AddText(x As Single, y As Single) As Text.IText Implements ISectionHeader.AddText
            Dim t As New Text.TextImpl()
            Texts.Add(t)
            Return t
        End Function
        Public Property Height As Single Implements ISectionHeader.Height
        Public Property Repeat As Boolean Implements ISectionHeader.Repeat
    End Class

    Friend Class SectionImpl
        Implements ISection
        Private ReadOnly _report As Report
        Private ReadOnly _items As New List(Of Object)
        Friend Sub New(report As Report)
            _report = report
        End Sub
        Public Function AddHeader() As ISectionHeader Implements ISection.AddHeader
            Dim h As New SectionHeaderImpl()
            ' Each header is put ahead of everything already in the section, so headers come out
            ' first and the latest added leads. Repeat is ignored here, unlike the real section
            ' header, which repeats on each page when set.
            _items.Insert(0, h)
            Return h
        End Function
        Public Function AddBand() As Band.IBand Implements ISection.AddBand
            Dim b As New Band.BandImpl()
            _items.Add(b)
            Return b
        End Function
        Public Function AddCanvas() As ICanvas Implements ISection.AddCanvas
            Dim c As New CanvasImpl(CInt(PageSize.Width), CInt(PageSize.Height / 2))
            _items.Add(c)
            Return c
        End Function
        Public ReadOnly Property PagePaddings As New Paddings Implements ISection.PagePaddings
        Public Property PageOrientation As PageOrientation Implements ISection.PageOrientation
        Public ReadOnly Property PageAlignment As New PageAlignment Implements ISection.PageAlignment
        Private _size As PageSize
        ''' <summary>Letter size in points, turned for landscape.</summary>
        Public Property PageSize As PageSize Implements ISection.PageSize
            Get
                If _size IsNot Nothing Then Return _size
                Dim landscape As Boolean = _report.Preferences.Printing.PaperOrientation = Preferences.Printing.PaperOrientation.Landscape AndAlso PageOrientation <> PageOrientation.Portrait
                Return If(landscape, New PageSize(792, 612), New PageSize(612, 792))
            End Get
            Set(value As PageSize)
                _size = value
            End Set
        End Property
        Friend Sub Collect(l As List(Of Block))
            For Each o As Object In _items
                If TypeOf o Is SectionHeaderImpl Then
                    For Each t As Text.TextImpl In DirectCast(o, SectionHeaderImpl).Texts
                        t.Collect(l)
                    Next
                ElseIf TypeOf o Is Band.BandImpl Then
                    DirectCast(o, Band.BandImpl).Collect(l)
                ElseIf TypeOf o Is CanvasImpl AndAlso DirectCast(o, CanvasImpl).Bitmap IsNot Nothing Then
                    l.Add(New Block With {.Image = DirectCast(o, CanvasImpl).Bitmap})
                End If
            Next
        End Sub
    End Class
End Namespace
