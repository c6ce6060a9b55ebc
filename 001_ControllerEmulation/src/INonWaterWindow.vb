''' <summary>
''' A drawable window with start and end dates and an in-use flag.
''' </summary>
Public Interface INonWaterWindow
  Inherits IDrawableItem

  Property StartTime() As Date
  Property EndTime() As Date
  Property InUse() As Boolean
End Interface
