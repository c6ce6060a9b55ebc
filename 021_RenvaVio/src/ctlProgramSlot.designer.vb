Partial Class ctlProgramSlot
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CtlETAdjust1 = New RenvaVio.ctlETAdjust
        Me.ctlProgramStartTimes = New RenvaVio.ctlStartTimesList
        Me.CtlProgramScheduleAndStarts1 = New RenvaVio.ctlProgramScheduleAndStarts
        Me.pnlACCItems = New System.Windows.Forms.Panel
        Me.CtlStationDelayInput1 = New RenvaVio.ctlStationDelayInput
        Me.CtlACCStackOverlapMode1 = New RenvaVio.ctlACCStackOverlapMode
        Me.CtlProgramSeasonAdj = New RenvaVio.ctlProgramSeasonAdjust
        Me.pnlACCItems.SuspendLayout()
        Me.SuspendLayout()
        '
        'CtlETAdjust1
        '
        Me.CtlETAdjust1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlETAdjust1.Location = New System.Drawing.Point(0, 197)
        Me.CtlETAdjust1.Name = "CtlETAdjust1"
        Me.CtlETAdjust1.Program = Nothing
        Me.CtlETAdjust1.Size = New System.Drawing.Size(120, 20)
        Me.CtlETAdjust1.TabIndex = 14
        '
        'ctlProgramStartTimes
        '
        Me.ctlProgramStartTimes.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlProgramStartTimes.Location = New System.Drawing.Point(0, 128)
        Me.ctlProgramStartTimes.Name = "ctlProgramStartTimes"
        Me.ctlProgramStartTimes.Program = Nothing
        Me.ctlProgramStartTimes.Size = New System.Drawing.Size(120, 69)
        Me.ctlProgramStartTimes.TabIndex = 9
        '
        'CtlProgramScheduleAndStarts1
        '
        Me.CtlProgramScheduleAndStarts1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlProgramScheduleAndStarts1.Location = New System.Drawing.Point(0, 0)
        Me.CtlProgramScheduleAndStarts1.Name = "CtlProgramScheduleAndStarts1"
        Me.CtlProgramScheduleAndStarts1.Program = Nothing
        Me.CtlProgramScheduleAndStarts1.Size = New System.Drawing.Size(120, 128)
        Me.CtlProgramScheduleAndStarts1.TabIndex = 8
        '
        'pnlACCItems
        '
        Me.pnlACCItems.Controls.Add(Me.CtlStationDelayInput1)
        Me.pnlACCItems.Controls.Add(Me.CtlACCStackOverlapMode1)
        Me.pnlACCItems.Controls.Add(Me.CtlProgramSeasonAdj)
        Me.pnlACCItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlACCItems.Location = New System.Drawing.Point(0, 217)
        Me.pnlACCItems.Name = "pnlACCItems"
        Me.pnlACCItems.Size = New System.Drawing.Size(120, 78)
        Me.pnlACCItems.TabIndex = 15
        '
        'CtlStationDelayInput1
        '
        Me.CtlStationDelayInput1.Controller = Nothing
        Me.CtlStationDelayInput1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlStationDelayInput1.Location = New System.Drawing.Point(0, 58)
        Me.CtlStationDelayInput1.Name = "CtlStationDelayInput1"
        Me.CtlStationDelayInput1.Program = Nothing
        Me.CtlStationDelayInput1.RoundToIncrement = True
        Me.CtlStationDelayInput1.Size = New System.Drawing.Size(120, 22)
        Me.CtlStationDelayInput1.StationDelayType = RenvaVio.ctlStationDelayInput.StationDelayType_e.ProgramLevel
        Me.CtlStationDelayInput1.TabIndex = 18
        Me.CtlStationDelayInput1.Value = System.TimeSpan.Parse("00:00:01")
        '
        'CtlACCStackOverlapMode1
        '
        Me.CtlACCStackOverlapMode1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlACCStackOverlapMode1.Location = New System.Drawing.Point(0, 20)
        Me.CtlACCStackOverlapMode1.MaximumHeight = 0
        Me.CtlACCStackOverlapMode1.Name = "CtlACCStackOverlapMode1"
        Me.CtlACCStackOverlapMode1.Program = Nothing
        Me.CtlACCStackOverlapMode1.Size = New System.Drawing.Size(120, 38)
        Me.CtlACCStackOverlapMode1.TabIndex = 17
        '
        'CtlProgramSeasonAdj
        '
        Me.CtlProgramSeasonAdj.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlProgramSeasonAdj.Location = New System.Drawing.Point(0, 0)
        Me.CtlProgramSeasonAdj.Name = "CtlProgramSeasonAdj"
        Me.CtlProgramSeasonAdj.Program = Nothing
        Me.CtlProgramSeasonAdj.Size = New System.Drawing.Size(120, 20)
        Me.CtlProgramSeasonAdj.TabIndex = 16
        '
        'ctlProgramSlot
        '
        Me.Controls.Add(Me.pnlACCItems)
        Me.Controls.Add(Me.CtlETAdjust1)
        Me.Controls.Add(Me.ctlProgramStartTimes)
        Me.Controls.Add(Me.CtlProgramScheduleAndStarts1)
        Me.Name = "ctlProgramSlot"
        Me.Size = New System.Drawing.Size(120, 297)
        Me.pnlACCItems.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CtlProgramScheduleAndStarts1 As RenvaVio.ctlProgramScheduleAndStarts
    Friend WithEvents ctlProgramStartTimes As RenvaVio.ctlStartTimesList
    Friend WithEvents CtlETAdjust1 As RenvaVio.ctlETAdjust
    Friend WithEvents pnlACCItems As System.Windows.Forms.Panel
    Friend WithEvents CtlStationDelayInput1 As RenvaVio.ctlStationDelayInput
    Friend WithEvents CtlACCStackOverlapMode1 As RenvaVio.ctlACCStackOverlapMode
    Friend WithEvents CtlProgramSeasonAdj As RenvaVio.ctlProgramSeasonAdjust

End Class
