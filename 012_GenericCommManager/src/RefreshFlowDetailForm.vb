''' <summary>
''' Parameterless Sub signature for a callback that returns nothing.
''' </summary>
Public Delegate Sub RefreshFlowDetailForm()
