' Specialises the graphic object collection to draw its objects and their selection highlights,
' with the selection pen and grips sized to stay constant on screen. Selection drawing nests
' GraphicsContainers: an outer one holds the zoom scale, an inner one switches the page unit to
' pixels, and for a selection set each object gets its own container, all closed in reverse order.
' Clone builds a new collection that holds the same object instances. DrawObjects here catches
' errors around the whole loop, rather than per object as the base class does.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class EmuGraphicProgramBands
    Inherits BrivanixGraphicObjects

    Private m_clsGrProps As New EmuGraphicStyle

    '   Constructor - To Call Inherited Constructor and Initialize Privates
    '   -------------------------------------------------------------------
    Public Sub New()
    End Sub

#Region "Public Extended Functions"

    Public Overrides Function toString() As String
        Return "Map Entites/Shapes"
    End Function

    ''' <summary>
    ''' Produces a new collection that shares the same object instances, not copies of them, and
    ''' carries over both resolutions; because AddRange assigns Parent, every shared object ends up
    ''' with the clone as its Parent.
    ''' </summary>
    Public Function Clone() As EmuGraphicProgramBands

        Dim tbEmuGraphicObjects() As BrivanixGraphicObject
        ' With an empty table the upper bound is -1, which gives a zero-length array and an empty
        ' clone.
        ReDim tbEmuGraphicObjects(InnerHashtable.Count - 1)

        InnerHashtable.Values.CopyTo(tbEmuGraphicObjects, 0)

        Dim y As New EmuGraphicProgramBands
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

        ' With Append the scale is applied after the existing world transform, so any translation
        ' the caller already set is scaled as well.
        g.ScaleTransform(Scale, Scale, MatrixOrder.Append)

        '   Begin Graph
        '   -----------
        gcInside = g.BeginContainer()

        ' Pixel page units make the pen and grip sizes below count in device pixels before the
        ' world scale; the change is undone when the inner container ends.
        If g.PageUnit <> GraphicsUnit.Pixel Then g.PageUnit = GraphicsUnit.Pixel


        '   Set Selection Pen Scale
        '   -----------------------
        Dim scaledPen As Pen
        ' The caller's pen is cloned so that its width is left untouched; the clone is disposed at
        ' the end.
        scaledPen = CType(selPen.Clone, Pen)
        ' Dividing by Scale offsets the zoom, so the outline stays about 3 pixels wide and the
        ' grips about 5 pixels square on screen; at Scale 2 the pen is 1.5 units and the grips
        ' 2.5. The gripHeight argument is overwritten here.
        scaledPen.Width = 3.0F / Scale
        gripHeight = 5.0F / Scale

        If Not selSet Is Nothing Then

            ' Each object is drawn inside its own container, so state changes made by its
            ' DrawSelected do not carry over to the next object.
            For Each GraphicObject In selSet

                '   Begin Graph
                '   -----------
                gcObject = g.BeginContainer()
                GraphicObject.DrawSelected(g)

                ' Only shape objects get the outline and grips; other objects show just their own
                ' DrawSelected output.
                If TypeOf GraphicObject Is BrivanixShapeGraphicObject Then
                    g.DrawRectangle(scaledPen, GraphicObject.X, GraphicObject.Y, GraphicObject.Width, GraphicObject.Height)

                    ' Grips are placed from the object's bounds: with X 10, Y 20, Width 100,
                    ' Height 40 and grip 2.5, the top grip is at (58.75, 20), the right grip at
                    ' (110, 38.75), the bottom grip at (58.75, 60) and the left grip at (10,
                    ' 38.75).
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

                    ' The two inner grips step one grip size back inside the box; in the example
                    ' above right-top starts at (107.5, 38.75) and bottom-left at (58.75, 57.5).
                    Dim rightTopGrip As New RectangleF(rightGrip.X - rightGrip.Width, _
                                                       rightGrip.Y, _
                                                       gripHeight, _
                                                       gripHeight)

                    Dim bottomLeftGrip As New RectangleF(bottomGrip.X, _
                                                         bottomGrip.Y - bottomGrip.Height, _
                                                         gripHeight, _
                                                         gripHeight)

                    ' Only these four grips are painted; rightGrip and bottomGrip serve only as
                    ' anchors for the two inner grips.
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
        g.EndContainer(gcInside)



        '   Restore Paging Values
        '   ---------------------
        g.EndContainer(gc)
        scaledPen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one object's selected look inside the same scale and pixel-unit containers as
    ''' DrawSelectedObjects, but with no outline or grips; both exit paths close the inner container
    ''' and then the outer one, and a Nothing object draws nothing.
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

        Dim Obj As BrivanixGraphicObject

        ' As in the base class, the transform is saved and assigned back after the container ends,
        ' so the caller's transform is unchanged on return.
        Dim mtrxSave As Matrix = g.Transform
        Dim gc As GraphicsContainer = g.BeginContainer()

        g.ScaleTransform(xScale, yScale)

        Dim de As DictionaryEntry

        ' A single Try covers the whole loop, so the first object that throws stops the remaining
        ' objects from drawing; the container and transform are still restored because that
        ' cleanup follows the Try.
        Try
            ' Enumerates the dictionary entries, the same storage the base class draws from
            ' through its hashtable values.
            For Each de In Dictionary
                Obj = DirectCast(de.Value, BrivanixGraphicObject)
                Obj.Draw(g, xScale, yScale)
            Next
        Catch exa As Exception
        End Try

        g.EndContainer(gc)
        g.Transform = mtrxSave

    End Sub

#End Region

End Class
