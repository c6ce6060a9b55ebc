Partial Class ctlBasicToolbar
    Inherits System.Windows.Forms.ToolBar

#Region " Destructors "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Windows Form Designer generated code "

    Friend WithEvents toolTipToolbar As System.Windows.Forms.ToolTip
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.toolTipToolbar = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ctlBasicToolbar
        '
        Me.Name = "ctlBasicToolbar"
        Me.Size = New System.Drawing.Size(936, 45)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
