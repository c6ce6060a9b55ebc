Option Compare Text
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlToolbarHelper
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlToolbarHelper))
        Me.ImgListMain = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'ImgListMain
        '
        Me.ImgListMain.ImageStream = CType(resources.GetObject("ImgListMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListMain.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListMain.Images.SetKeyName(0, "tbarMain_Home.png")
        Me.ImgListMain.Images.SetKeyName(1, "tbarMain_Back.png")
        Me.ImgListMain.Images.SetKeyName(2, "tbarMain_Print.png")
        Me.ImgListMain.Images.SetKeyName(3, "tbarMain_SyncAll.png")
        Me.ImgListMain.Images.SetKeyName(4, "tbarMain_Save.png")
        Me.ImgListMain.Images.SetKeyName(5, "tbarMain_Program.png")
        Me.ImgListMain.Images.SetKeyName(6, "tbarMain_Overview.png")
        Me.ImgListMain.Images.SetKeyName(7, "tbarMain_Analysis.png")
        Me.ImgListMain.Images.SetKeyName(8, "tbarMain_Login.png")
        Me.ImgListMain.Images.SetKeyName(9, "tbarMain_Settings.png")
        Me.ImgListMain.Images.SetKeyName(10, "tbarMain_Help.png")
        Me.ImgListMain.Images.SetKeyName(11, "tbarMain_Add.png")
        Me.ImgListMain.Images.SetKeyName(12, "tbarMain_Delete.png")
        Me.ImgListMain.Images.SetKeyName(13, "tbarMain_Verify.png")
        Me.ImgListMain.Images.SetKeyName(14, "tbarMain_Export.png")
        Me.ImgListMain.Images.SetKeyName(15, "tbarMain_Report.png")
        Me.ImgListMain.Images.SetKeyName(16, "tbarMain_Month.png")
        Me.ImgListMain.Images.SetKeyName(17, "Rain.ico")
        Me.ImgListMain.Images.SetKeyName(18, "Alarm.ico")
        Me.ImgListMain.Images.SetKeyName(19, "notep_32.ico")
        Me.ImgListMain.Images.SetKeyName(20, "NoWaterNew.ico")
        '
        'ctlToolbarHelper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "ctlToolbarHelper"
        Me.Size = New System.Drawing.Size(557, 44)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImgListMain As System.Windows.Forms.ImageList

End Class
