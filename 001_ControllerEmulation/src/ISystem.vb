''' <summary>
''' The whole irrigation system as the emulator and the verification Gantt see it: drawable, with
''' the header row drawn for it, and the flow unit the system shows.
''' </summary>
Public Interface ISystem
  Inherits IDrawableItem

  Property WaterFlowUnit() As FlowUnit_e
End Interface
