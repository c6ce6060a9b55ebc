''' <summary>
''' A site as the emulator and the verification Gantt see it: it keeps the header row drawn for it.
''' </summary>
Public Interface ISiteObject
  Property GraphicObject() As EmuRectangleGraphic
End Interface
