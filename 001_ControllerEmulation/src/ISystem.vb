''' <summary>
''' The whole irrigation system as the emulator and the verification Gantt see it: it keeps the
''' header row drawn for it and the flow unit the system shows.
''' </summary>
Public Interface ISystem
  Property GraphicObject() As EmuRectangleGraphic
  Property WaterFlowUnit() As FlowUnit_e
End Interface
