''' <summary>
''' A site as the emulator and the verification Gantt see it: drawable, with the header row drawn
''' for it.
''' </summary>
Public Interface ISiteObject
  Inherits IDrawableItem
End Interface
