' Map layers form whose constructor only builds its designer-defined controls.
Option Compare Text

Imports System.Windows.Forms

Public Class frmMapLayers

    Public Sub New()
        InitializeComponent()

    End Sub

End Class
