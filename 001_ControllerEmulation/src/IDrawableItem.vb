''' <summary>
''' An item with a PointF position and an EmuRectangleGraphic to draw.
''' </summary>
Public Interface IDrawableItem
  Function GetPosition() As System.Drawing.PointF
  Property GraphicObject() As EmuRectangleGraphic
End Interface
