Option Strict On
Option Explicit On 

Imports System.Windows.Forms

Partial Class frmConfigureToolbars
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ListViewToolbars As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim lvi As ListViewItem = New ListViewItem("Standard Toolbar")
        Dim lvi1 As ListViewItem = New ListViewItem("Object Creation")
        Dim lvi2 As ListViewItem = New ListViewItem("Graphic Properties")
        Dim lvi3 As ListViewItem = New ListViewItem("Status Bar")
        Dim lvi4 As ListViewItem = New ListViewItem("Links / Layers / Map Objects")

        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConfigureToolbars))
        Me.ListViewToolbars = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'listViewToolbars
        '
        Me.ListViewToolbars.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListViewToolbars.CheckBoxes = True
        Me.ListViewToolbars.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListViewToolbars.GridLines = True
        lvi.StateImageIndex = 0
        lvi.Tag = "Standard"
        lvi1.StateImageIndex = 0
        lvi1.Tag = "Drawing"
        lvi2.StateImageIndex = 0
        lvi2.Tag = "Graphic Properties"
        lvi3.StateImageIndex = 0
        lvi3.Tag = "Status Bar"
        lvi4.StateImageIndex = 0
        lvi4.Tag = "Links / Layers / Map Objects"

        Me.ListViewToolbars.Items.AddRange(New System.Windows.Forms.ListViewItem() {lvi, lvi1, lvi2, lvi3, lvi4})
        Me.ListViewToolbars.Location = New System.Drawing.Point(7, 7)
        Me.ListViewToolbars.Name = "ListViewToolbars"
        Me.ListViewToolbars.Size = New System.Drawing.Size(249, 113)
        Me.ListViewToolbars.TabIndex = 2
        Me.ListViewToolbars.View = System.Windows.Forms.View.List
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Toolbar Name"
        Me.ColumnHeader1.Width = 332
        '
        'frmConfigureToolbars
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(266, 128)
        Me.Controls.Add(Me.ListViewToolbars)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigureToolbars"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "  Configure Toolbars"
        Me.ResumeLayout(False)

    End Sub
End Class
