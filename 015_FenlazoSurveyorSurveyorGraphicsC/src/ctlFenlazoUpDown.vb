''' <summary>
''' The up-down box of the map forms: a NumericUpDown whose value the forms read and whose
''' ValueChanged they handle.
''' </summary>
Public Class ctlFenlazoUpDown
    Inherits System.Windows.Forms.NumericUpDown
End Class
