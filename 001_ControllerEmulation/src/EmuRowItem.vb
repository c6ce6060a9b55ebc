' A row item is a rectangle graphic with its own highlight and Draw. Draw mirrors the base fill
' and outline steps but has no band-style case and closes its gradient brushes without Finally
' blocks. In place of an image, it writes the referenced object's ToString as a large centred
' label when that object is a site object, system or controller. The container restores the
' caller's transform afterwards.
Imports System.Drawing.Drawing2D
Imports L337Toolkit

Public Class EmuRowItem
    Inherits EmuRectangleGraphic

    Public Sub New(ByVal pos As PointF, ByVal props As EmuGraphicStyle, ByVal sz As SizeF)
        ' Uses the style-taking base constructor, so position, style, size and Rectangle are all
        ' set there.
        MyBase.New(pos, props, sz)
    End Sub

    ''' <summary>
    ''' DrawSelected here has no exception handling of its own, so this Try is what keeps a failure
    ''' from reaching the caller.
    ''' </summary>
    Public Overrides Sub DrawHightlighted(ByVal g As System.Drawing.Graphics)
        Try
            DrawSelected(g)
        Catch ex As Exception

        End Try

    End Sub

    Public Overrides Sub DrawSelected(ByVal g As System.Drawing.Graphics)
        ' A 45 of 255 alpha yellow tints the row. A solid slate-gray outline 2.5 times the line
        ' width is then drawn, so a line width of 2 gives 5; the rotation is not applied.
        Using selBrush As New SolidBrush(Color.FromArgb(45, Color.Yellow))
            g.FillRectangle(selBrush, Me.Rectangle)
        End Using

        Dim pen As New Pen(Color.LightSlateGray, Me.GraphicProperties.LineWidth * 2.5)
        pen.DashStyle = DashStyle.Solid
        g.DrawRectangle(pen, Me.X, Me.Y, Me.Width, Me.Height)
        pen.Dispose()

    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal xScale As Single, ByVal yScale As Single)
        Try
            Dim contA As GraphicsContainer = g.BeginContainer()
            Dim Matrix As Drawing2D.Matrix = g.Transform
            If Me.Rotation <> 0 Then
                Matrix.RotateAt(Me.Rotation, New PointF(X, Y), MatrixOrder.Prepend)
                g.Transform = Matrix
            End If
            Matrix.Dispose()
            Dim pathRect As RectangleF = New RectangleF(X, Y, Width, Height)
            Dim fillBrush As New HatchBrush(HatchStyle.LightUpwardDiagonal, _
            Color.LightCoral, Color.IndianRed)
            Try
                If Me.GraphicProperties.Fill Then
                    ' With no band-style case, every style that is not EmuGraphicStyle2 fills only
                    ' through the ObjectRef rule below, and then only when ObjectRef is set.
                    If TypeOf GraphicProperties Is EmuGraphicStyle2 Then
                        Dim egs2 As EmuGraphicStyle2 = CType(GraphicProperties, EmuGraphicStyle2)
                        Select Case egs2.FillType
                            Case eGraphicStyleFillType.eFillTypeLinearGradient
                                Dim lgb As New Drawing.Drawing2D.LinearGradientBrush(pathRect, _
                                egs2.ColorBlendColors(0), egs2.ColorBlendColors(1), _
                                Drawing.Drawing2D.LinearGradientMode.Horizontal)
                                ' The first two ColorBlendColors give the end colours, so the
                                ' style must hold at least two.
                                lgb.Blend = egs2.Blend

                                g.FillRectangle(lgb, pathRect)
                                lgb.Dispose()

                            Case eGraphicStyleFillType.eFillTypePathGradient
                                Dim pth As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Alternate)
                                pth.AddRectangle(pathRect)
                                Dim pgb As New Drawing2D.PathGradientBrush(pth)
                                egs2.LinkPathGradientBrush(pgb)
                                g.FillRectangle(pgb, pathRect)
                                pgb.Dispose()
                                pth.Dispose()
                            Case eGraphicStyleFillType.eFillTypeSolid
                                Using solidBrush As New SolidBrush(Me.GraphicProperties.FillColor)
                                    g.FillRectangle(solidBrush, pathRect)
                                End Using
                            ' Texture and unknown fill types leave the row unfilled.
                            Case eGraphicStyleFillType.eFillTypeTexture
                            Case Else
                        End Select
                    Else
                        If Me.ObjectRef IsNot Nothing Then
                            If TypeOf Me.ObjectRef Is IACCProgram Then
                                g.FillRectangle(fillBrush, pathRect)
                            Else
                                Using refBrush As New SolidBrush(Me.GraphicProperties.FillColor)
                                    g.FillRectangle(refBrush, pathRect)
                                End Using
                            End If
                        End If
                    End If
                End If
                Dim pen As New Pen(Me.GraphicProperties.LineColor, Me.GraphicProperties.LineWidth)
                Try
                    pen.DashStyle = Me.GraphicProperties.DashStyle
                    pen.DashOffset = Me.GraphicProperties.DashOffset
                    g.DrawRectangle(pen, Me.Rectangle.X, Me.Rectangle.Y, Me.Rectangle.Width, Me.Rectangle.Height)
                    If Me.ObjectRef IsNot Nothing Then
                        ' Or evaluates all three type tests; the label is whatever ToString of the
                        ' referenced object returns.
                        If TypeOf Me.ObjectRef Is ISiteObject _
                        Or TypeOf Me.ObjectRef Is ISystem Or TypeOf Me.ObjectRef Is IController Then
                            Dim cont As GraphicsContainer = g.BeginContainer()
                            Dim strWaterClass As String = Me.ObjectRef.ToString
                            Dim FNFam As New FontFamily("Courier New")
                            ' The font size is twice the row height, rounded by CInt. A height of
                            ' 6.3 gives 12.6, so the label is 13-point bold Courier New, taller
                            ' than the row itself.
                            Dim FNF As Font = New Font(FNFam, CInt(Me.Height * 2), FontStyle.Bold)
                            Dim sz As SizeF = g.MeasureString("No Water", FNF)
                            Dim dx As Single = sz.Width / 2
                            Dim centralFormat As New StringFormat
                            centralFormat.Alignment = StringAlignment.Center
                            Dim strBounds As RectangleF = Me.Rectangle
                            Dim textBrush As New SolidBrush(Color.Black)
                            ' The label is anchored at the middle of the top edge with centre
                            ' alignment, so a row at (0,0) with width 100 centres its text on x
                            ' 50.
                            g.DrawString(strWaterClass, FNF, textBrush, _
                            New PointF(Me.Rectangle.Location.X + Me.Rectangle.Width / 2, Me.Rectangle.Location.Y), _
                            centralFormat)
                            textBrush.Dispose()
                            FNF.Dispose()
                            FNFam.Dispose()
                            g.EndContainer(cont)
                        End If
                    End If
                Finally
                    If pen IsNot Nothing Then pen.Dispose()
                End Try
            Finally
                If fillBrush IsNot Nothing Then fillBrush.Dispose()
                ' Ending the outer container restores the caller's transform after the hatch brush
                ' is released.
                g.EndContainer(contA)
            End Try
        Catch ex As Exception
            ' Failures go to the shared handler under the EmuGraphics tag.
            Dim exprocessor As New UnexpectedExceptionHandler("EmuGraphics")
            exprocessor.HandleException(ex, True)
        End Try
    End Sub
End Class
