Partial Class ctlACCFlowDetailData
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CtlNoData1 As ctlNoData
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CtlNoData1 = New ctlNoData
        Me.SuspendLayout()
        '
        'CtlNoData1
        '
        Me.CtlNoData1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CtlNoData1.Location = New System.Drawing.Point(100, 184)
        Me.CtlNoData1.Name = "CtlNoData1"
        Me.CtlNoData1.Size = New System.Drawing.Size(264, 48)
        Me.CtlNoData1.TabIndex = 0
        Me.CtlNoData1.Visible = False
        '
        'ctlACCFlowDetailData
        '
        Me.Controls.Add(Me.CtlNoData1)
        Me.Name = "ctlACCFlowDetailData"
        Me.Size = New System.Drawing.Size(464, 416)
        Me.ResumeLayout(False)

    End Sub

End Class
