Imports System.ComponentModel
Imports L337Toolkit

Public Class ctlPropertyPane

    'Actual array of Strings containing data we display in property labels
    Private m_data() As String

    Private ii_exception_handler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("BrickStylePropPane")

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'To determine size of a string when it is drawn in GRAPHICS space
    'We need it to confirm justification of labels i.e. can they fit in
    'Needs to accept a CONTROL to be able to create GRAPHICS from and a STRING to measure
    'Returns a SIZEF
    Private Function MeasureString(ByVal ctltarget As System.Windows.Forms.Control, _
        ByVal stMeasure As String) As SizeF
        Try
            'MEASURE THE SIZE OF A STRING
            Dim grfx As Graphics = ctltarget.CreateGraphics
            Dim szF As SizeF = grfx.MeasureString(stMeasure, ctltarget.Font)
            grfx.Dispose()
            ' Narrow results get a fixed width but keep the measured height.
            If szF.Width < 10 Then
                Return New SizeF(20, szF.Height)
            Else
                Return szF
            End If
        Catch exc As Exception
            ' Any failure while measuring returns a fixed 20 by 16 size, so callers never get an
            ' exception.
            Return New SizeF(20, 16)
        End Try
    End Function

    'Property defines what data we need to display on screen
    Public Property Messages() As String()
        Get
            Return m_data
        End Get
        Set(ByVal Value As String())
            Try
                ' This keeps the caller's array itself, so later changes to its elements show
                ' through the getter but not on the labels.
                m_data = Value
                'First set the text in the Property Label
                Dim msg As String
                Dim idx As Integer
                ' A null array leaves all labels as they were. With fewer than nine entries, the
                ' remaining labels keep their earlier text. Entries past the ninth are ignored.
                If Not Value Is Nothing Then
                    If Value.GetUpperBound(0) >= 0 Then 'At least one entry in array
                        For Each msg In Value
                            Select Case idx
                                Case 0
                                    Prop1.Text = msg
                                Case 1
                                    Prop2.Text = msg
                                Case 2
                                    Prop3.Text = msg
                                    Prop3.Text = msg
                                Case 3
                                    Prop4.Text = msg
                                Case 4
                                    Prop5.Text = msg
                                Case 5
                                    Prop6.Text = msg
                                Case 6
                                    Prop7.Text = msg
                                Case 7
                                    Prop8.Text = msg
                                Case 8
                                    Prop9.Text = msg
                            End Select
                            idx += 1
                        Next
                    End If
                End If
            Catch exc As Exception
                ii_exception_handler.HandleException(exc, True)
            End Try
        End Set
    End Property

    'Property defines custom widths we wish to impose on the property labels
    '[Optional]
    Public Sub SetPropertyLabelWidths(ByVal arWidths() As Integer)
        Try
            For idx As Integer = 0 To arWidths.GetUpperBound(0)
                Select Case idx
                    Case 0
                        ' Widths below 50 are raised to 50 inside the caller's own array. Entries
                        ' past the ninth are ignored, and a null array ends up in the exception
                        ' handler.
                        If arWidths(idx) < 50 Then arWidths(idx) = 50
                        Prop1.Width = arWidths(0)
                    Case 1
                        If arWidths(idx) < 50 Then arWidths(idx) = 50
                        Prop2.Width = arWidths(idx)
                    Case 2
                        If arWidths(idx) < 50 Then arWidths(idx) = 50
                        Prop3.Width = arWidths(idx)
                    Case 3
                        If arWidths(idx) < 50 Then arWidths(idx) = 50
                        Prop4.Width = arWidths(idx)
                    Case 4
                        If arWidths(idx) < 50 Then arWidths(idx) = 50
                        Prop5.Width = arWidths(idx)
                    Case 5
                        If arWidths(idx) < 50 Then arWidths(idx) = 50
                        Prop6.Width = arWidths(idx)
                    Case 6
                        If arWidths(idx) < 50 Then arWidths(idx) = 50
                        Prop7.Width = arWidths(idx)
                    Case 7
                        If arWidths(idx) < 50 Then arWidths(idx) = 50
                        Prop8.Width = arWidths(idx)
                    Case 8
                        If arWidths(idx) < 50 Then arWidths(idx) = 50
                        Prop9.Width = arWidths(idx)
                End Select
            Next
        Catch exc As Exception
            ii_exception_handler.HandleException(exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each resize resets the first two columns of every row to fixed fractions, replacing widths
    ''' set by SetPropertyLabelWidths or by dragging the splitters. At a width of 448, Prop1 becomes
    ''' 202 and Prop2 134. The third label in each row is docked to fill, so its width comes from
    ''' docking.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        Try
            Dim wd As Integer = Me.Width
            Prop1.Width = CType(wd * 0.45, Integer)
            Prop2.Width = CType(wd * 0.3, Integer)
            Prop3.Width = wd
            Prop4.Width = CType(wd * 0.25, Integer)
            Prop5.Width = CType(wd * 0.45, Integer)
            Prop6.Width = wd
            Prop7.Width = CType(wd * 0.4, Integer)
            Prop8.Width = CType(wd * 0.3, Integer)
            Prop9.Width = wd
        Catch exc As Exception
            ii_exception_handler.HandleException(exc, True)
        End Try
    End Sub
End Class
