' Draws the objects of a verification list and their selection highlights. Selection drawing
' scales by the zoom in an outer container, switches to pixel page units in an inner one, and
' wraps each selected object in its own container; the outline pen and grips are divided by the
' zoom. Clone returns a new collection over the same object instances. Drawing all objects defers
' to the base class, which catches per-object errors and restores the caller's transform.
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports System.Drawing.Printing

Public Class VerificationGraphicItemBands
    Inherits BrivanixGraphicObjects

    Private m_clsGrProps As New EmuGraphicStyle

    '   Constructor - To Call Inherited Constructor and Initialize Privates
    '   -------------------------------------------------------------------
    Public Sub New()
    End Sub

#Region "Public Extended Functions"

    Public Overrides Function toString() As String
        Return "Verification List"
    End Function

    ''' <summary>
    ''' Shallow clone: the object instances are shared, the resolutions are copied, and AddRange
    ''' makes the new collection the Parent of every shared object.
    ''' </summary>
    Public Function Clone() As VerificationGraphicItemBands

        Dim tbEmuGraphicObjects() As BrivanixGraphicObject
        ' An empty table gives upper bound -1, so the array and the clone are both empty.
        ReDim tbEmuGraphicObjects(InnerHashtable.Count - 1)

        InnerHashtable.Values.CopyTo(tbEmuGraphicObjects, 0)

        Dim y As New VerificationGraphicItemBands
        y.VerticalResolution = Me.VerticalResolution
        y.HorizontalResolution = Me.HorizontalResolution
        y.AddRange(tbEmuGraphicObjects)

        Clone = y

    End Function

    '   Overridden selection functions
    '   ------------------------------
    Public Overrides Sub DrawSelectedObjects(ByVal g As Graphics, _
                                             ByVal selSet As BrivanixSelection, _
                                             ByVal Scale As Single, _
                                             ByVal gripHeight As Single, _
                                             ByVal selPen As Pen)

        '   Save Paging Values
        '   ------------------
        Dim gc As GraphicsContainer
        Dim gcInside As GraphicsContainer
        Dim gcObject As GraphicsContainer
        Dim GraphicObject As BrivanixGraphicObject

        gc = g.BeginContainer()

        ' Appending applies the zoom after the caller's existing transform, so any translation
        ' already in that transform is zoomed too.
        g.ScaleTransform(Scale, Scale, MatrixOrder.Append)

        '   Begin Graph
        '   -----------
        gcInside = g.BeginContainer()

        ' The page unit is switched only when needed, and the change is undone when the inner
        ' container ends.
        If g.PageUnit <> GraphicsUnit.Pixel Then g.PageUnit = GraphicsUnit.Pixel


        '   Set Selection Pen Scale
        '   -----------------------
        Dim scaledPen As Pen
        ' A clone of the caller's pen is resized, so the caller's pen keeps its own width.
        scaledPen = CType(selPen.Clone, Pen)
        ' Dividing 3 and 5 by Scale gives about a 3-pixel outline and 5-pixel grips after zoom; at
        ' Scale 4 the pen is 0.75 units and the grips 1.25. The passed gripHeight is replaced.
        scaledPen.Width = 3.0F / Scale
        gripHeight = 5.0F / Scale

        If Not selSet Is Nothing Then

            For Each GraphicObject In selSet

                '   Begin Graph
                '   -----------
                gcObject = g.BeginContainer()
                ' Each object's selected look is drawn in a container of its own, so whatever one
                ' object changes is undone before the next.
                GraphicObject.DrawSelected(g)

                If TypeOf GraphicObject Is BrivanixShapeGraphicObject Then
                    g.DrawRectangle(scaledPen, GraphicObject.X, GraphicObject.Y, GraphicObject.Width, GraphicObject.Height)

                    ' For a box at X 0, Y 0, Width 40, Height 20 with grip 1.25, the top grip
                    ' starts at (19.375, 0) and the left grip at (0, 9.375).
                    Dim topGrip As New RectangleF((GraphicObject.X + (GraphicObject.Width / 2)) - (gripHeight / 2), _
                                 GraphicObject.Y, _
                                 gripHeight, _
                                 gripHeight)

                    Dim rightGrip As New RectangleF((GraphicObject.X + GraphicObject.Width), _
                                        (GraphicObject.Y + (GraphicObject.Height / 2)) - (gripHeight / 2), _
                                         gripHeight, _
                                         gripHeight)

                    Dim bottomGrip As New RectangleF((GraphicObject.X + (GraphicObject.Width / 2)) - (gripHeight / 2), _
                                 GraphicObject.Y + GraphicObject.Height, _
                                 gripHeight, _
                                 gripHeight)

                    Dim leftGrip As New RectangleF(GraphicObject.X, _
                                           (GraphicObject.Y + (GraphicObject.Height / 2)) - (gripHeight / 2), _
                                            gripHeight, _
                                            gripHeight)

                    ' The right-top and bottom-left grips are the right and bottom grips shifted
                    ' one grip size inward, which keeps them inside the box; in the example
                    ' right-top starts at (38.75, 9.375).
                    Dim rightTopGrip As New RectangleF(rightGrip.X - rightGrip.Width, _
                                                       rightGrip.Y, _
                                                       gripHeight, _
                                                       gripHeight)

                    Dim bottomLeftGrip As New RectangleF(bottomGrip.X, _
                                                         bottomGrip.Y - bottomGrip.Height, _
                                                         gripHeight, _
                                                         gripHeight)

                    ' These four are the only grips painted.
                    Dim tRect() As RectangleF = {topGrip, rightTopGrip, bottomLeftGrip, leftGrip}

                    For Each r As RectangleF In tRect
                        g.FillRectangle(Brushes.Blue, r)
                    Next
                End If
                '   End Selected Graphic Object Drawing
                '   ------------------------------------
                g.EndContainer(gcObject)
            Next

        End If

        '   End Graph
        '   ---------
        scaledPen.Dispose()
        g.EndContainer(gcInside)



        '   Restore Paging Values
        '   ---------------------
        g.EndContainer(gc)
    End Sub

    ''' <summary>
    ''' Draws only the object's DrawSelected output under the zoom and pixel-unit containers, with
    ''' no outline or grips; the shape branch and the fall-through close the same two containers.
    ''' </summary>
    Public Overrides Sub DrawSelectedObject(ByVal g As Graphics, _
                                            ByVal selectedObject As BrivanixGraphicObject, _
                                            ByVal Scale As Single, _
                                            ByVal gripHeight As Single, _
                                            ByVal selPen As Pen)

        '   Save Paging Values
        '   ------------------
        Dim gc As GraphicsContainer
        Dim gcInside As GraphicsContainer

        gc = g.BeginContainer()

        g.ScaleTransform(Scale, Scale, MatrixOrder.Append)

        gcInside = g.BeginContainer()
        g.PageUnit = GraphicsUnit.Pixel


        If Not selectedObject Is Nothing Then
            selectedObject.DrawSelected(g)

            If TypeOf selectedObject Is BrivanixShapeGraphicObject Then
                '   End Selected Graphic Object Drawing
                '   -----------------------------------
                g.EndContainer(gcInside)

                '   Restore Paging Values
                '   ---------------------
                g.EndContainer(gc)
                Exit Sub
            End If
        End If

        '   End Selected Graphic Object Drawing
        '   -----------------------------------
        g.EndContainer(gcInside)

        '   Restore Paging Values
        '   ---------------------
        g.EndContainer(gc)


    End Sub

    '   Overridden Draw Function
    '   ------------------------
    Public Overrides Sub DrawObjects( _
     ByVal g As Graphics, _
     ByVal xScale As Single, _
     ByVal yScale As Single, _
     ByVal rectClip As RectangleF)

        Try
            ' The base method already isolates errors per object and handles its own; this outer
            ' Try swallows anything that still escapes it.
            MyBase.DrawObjects(g, xScale, yScale, rectClip)
        Catch exa As Exception
        End Try
    End Sub

#End Region

End Class
