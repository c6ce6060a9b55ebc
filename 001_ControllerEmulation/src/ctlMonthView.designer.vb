<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlMonthView
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlRow1 As System.Windows.Forms.Panel
    Friend WithEvents pnlRow2 As System.Windows.Forms.Panel
    Friend WithEvents pnlRow3 As System.Windows.Forms.Panel
    Friend WithEvents pnlRow4 As System.Windows.Forms.Panel
    Friend WithEvents pnlRow5 As System.Windows.Forms.Panel
    Friend WithEvents pnlRow6 As System.Windows.Forms.Panel
    Friend WithEvents pnlToday As System.Windows.Forms.Panel
    Friend WithEvents btnPrior As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents day1 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day2 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day3 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day4 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day5 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day6 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day7 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day14 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day13 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day12 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day11 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day10 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day9 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day8 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day21 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day20 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day19 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day18 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day17 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day16 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day15 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day28 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day27 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day26 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day25 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day24 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day23 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day22 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day35 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day34 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day33 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day32 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day31 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day30 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day29 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day42 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day41 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day40 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day39 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day38 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day37 As ControllerEmulation.ctlSingleDay
    Friend WithEvents day36 As ControllerEmulation.ctlSingleDay
    Friend WithEvents lblSelectedDay As System.Windows.Forms.Label
    Friend WithEvents lblYesterday As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ctlMonthView))
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblSelectedDay = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnPrior = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlRow1 = New System.Windows.Forms.Panel
        Me.day7 = New ControllerEmulation.ctlSingleDay
        Me.day6 = New ControllerEmulation.ctlSingleDay
        Me.day5 = New ControllerEmulation.ctlSingleDay
        Me.day4 = New ControllerEmulation.ctlSingleDay
        Me.day3 = New ControllerEmulation.ctlSingleDay
        Me.day2 = New ControllerEmulation.ctlSingleDay
        Me.day1 = New ControllerEmulation.ctlSingleDay
        Me.pnlRow2 = New System.Windows.Forms.Panel
        Me.day14 = New ControllerEmulation.ctlSingleDay
        Me.day13 = New ControllerEmulation.ctlSingleDay
        Me.day12 = New ControllerEmulation.ctlSingleDay
        Me.day11 = New ControllerEmulation.ctlSingleDay
        Me.day10 = New ControllerEmulation.ctlSingleDay
        Me.day9 = New ControllerEmulation.ctlSingleDay
        Me.day8 = New ControllerEmulation.ctlSingleDay
        Me.pnlRow3 = New System.Windows.Forms.Panel
        Me.day21 = New ControllerEmulation.ctlSingleDay
        Me.day20 = New ControllerEmulation.ctlSingleDay
        Me.day19 = New ControllerEmulation.ctlSingleDay
        Me.day18 = New ControllerEmulation.ctlSingleDay
        Me.day17 = New ControllerEmulation.ctlSingleDay
        Me.day16 = New ControllerEmulation.ctlSingleDay
        Me.day15 = New ControllerEmulation.ctlSingleDay
        Me.pnlRow4 = New System.Windows.Forms.Panel
        Me.day28 = New ControllerEmulation.ctlSingleDay
        Me.day27 = New ControllerEmulation.ctlSingleDay
        Me.day26 = New ControllerEmulation.ctlSingleDay
        Me.day25 = New ControllerEmulation.ctlSingleDay
        Me.day24 = New ControllerEmulation.ctlSingleDay
        Me.day23 = New ControllerEmulation.ctlSingleDay
        Me.day22 = New ControllerEmulation.ctlSingleDay
        Me.pnlRow5 = New System.Windows.Forms.Panel
        Me.day35 = New ControllerEmulation.ctlSingleDay
        Me.day34 = New ControllerEmulation.ctlSingleDay
        Me.day33 = New ControllerEmulation.ctlSingleDay
        Me.day32 = New ControllerEmulation.ctlSingleDay
        Me.day31 = New ControllerEmulation.ctlSingleDay
        Me.day30 = New ControllerEmulation.ctlSingleDay
        Me.day29 = New ControllerEmulation.ctlSingleDay
        Me.pnlRow6 = New System.Windows.Forms.Panel
        Me.day42 = New ControllerEmulation.ctlSingleDay
        Me.day41 = New ControllerEmulation.ctlSingleDay
        Me.day40 = New ControllerEmulation.ctlSingleDay
        Me.day39 = New ControllerEmulation.ctlSingleDay
        Me.day38 = New ControllerEmulation.ctlSingleDay
        Me.day37 = New ControllerEmulation.ctlSingleDay
        Me.day36 = New ControllerEmulation.ctlSingleDay
        Me.pnlToday = New System.Windows.Forms.Panel
        Me.lblYesterday = New System.Windows.Forms.LinkLabel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlTop.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlRow1.SuspendLayout()
        Me.pnlRow2.SuspendLayout()
        Me.pnlRow3.SuspendLayout()
        Me.pnlRow4.SuspendLayout()
        Me.pnlRow5.SuspendLayout()
        Me.pnlRow6.SuspendLayout()
        Me.pnlToday.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.LightGray
        Me.pnlTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTop.Controls.Add(Me.lblSelectedDay)
        Me.pnlTop.Controls.Add(Me.btnNext)
        Me.pnlTop.Controls.Add(Me.btnPrior)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(184, 24)
        Me.pnlTop.TabIndex = 0
        '
        'lblSelectedDay
        '
        Me.lblSelectedDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedDay.Location = New System.Drawing.Point(40, 2)
        Me.lblSelectedDay.Name = "lblSelectedDay"
        Me.lblSelectedDay.Size = New System.Drawing.Size(104, 16)
        Me.lblSelectedDay.TabIndex = 2
        Me.lblSelectedDay.Text = "October"
        Me.lblSelectedDay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(151, 3)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(28, 18)
        Me.btnNext.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btnNext, "Next Month")
        '
        'btnPrior
        '
        Me.btnPrior.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrior.Image = CType(resources.GetObject("btnPrior.Image"), System.Drawing.Image)
        Me.btnPrior.Location = New System.Drawing.Point(5, 2)
        Me.btnPrior.Name = "btnPrior"
        Me.btnPrior.Size = New System.Drawing.Size(28, 18)
        Me.btnPrior.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnPrior, "Previous Month")
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(184, 19)
        Me.Panel1.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(156, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(26, 17)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Sat"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(130, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(26, 17)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Fri"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(104, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(26, 17)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Thu"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(78, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(26, 17)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Wed"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(52, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Tue"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(26, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Mon"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Sun"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlRow1
        '
        Me.pnlRow1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRow1.Controls.Add(Me.day7)
        Me.pnlRow1.Controls.Add(Me.day6)
        Me.pnlRow1.Controls.Add(Me.day5)
        Me.pnlRow1.Controls.Add(Me.day4)
        Me.pnlRow1.Controls.Add(Me.day3)
        Me.pnlRow1.Controls.Add(Me.day2)
        Me.pnlRow1.Controls.Add(Me.day1)
        Me.pnlRow1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRow1.Location = New System.Drawing.Point(0, 43)
        Me.pnlRow1.Name = "pnlRow1"
        Me.pnlRow1.Size = New System.Drawing.Size(184, 19)
        Me.pnlRow1.TabIndex = 2
        '
        'day7
        '
        Me.day7.DataObject = Nothing
        Me.day7.Dock = System.Windows.Forms.DockStyle.Left
        Me.day7.HasData = False
        Me.day7.IndexNumber = 6
        Me.day7.Location = New System.Drawing.Point(156, 0)
        Me.day7.Name = "day7"
        Me.day7.Size = New System.Drawing.Size(26, 17)
        Me.day7.TabIndex = 6
        '
        'day6
        '
        Me.day6.DataObject = Nothing
        Me.day6.Dock = System.Windows.Forms.DockStyle.Left
        Me.day6.HasData = False
        Me.day6.IndexNumber = 5
        Me.day6.Location = New System.Drawing.Point(130, 0)
        Me.day6.Name = "day6"
        Me.day6.Size = New System.Drawing.Size(26, 17)
        Me.day6.TabIndex = 5
        '
        'day5
        '
        Me.day5.DataObject = Nothing
        Me.day5.Dock = System.Windows.Forms.DockStyle.Left
        Me.day5.HasData = False
        Me.day5.IndexNumber = 4
        Me.day5.Location = New System.Drawing.Point(104, 0)
        Me.day5.Name = "day5"
        Me.day5.Size = New System.Drawing.Size(26, 17)
        Me.day5.TabIndex = 4
        '
        'day4
        '
        Me.day4.DataObject = Nothing
        Me.day4.Dock = System.Windows.Forms.DockStyle.Left
        Me.day4.HasData = False
        Me.day4.IndexNumber = 3
        Me.day4.Location = New System.Drawing.Point(78, 0)
        Me.day4.Name = "day4"
        Me.day4.Size = New System.Drawing.Size(26, 17)
        Me.day4.TabIndex = 3
        '
        'day3
        '
        Me.day3.DataObject = Nothing
        Me.day3.Dock = System.Windows.Forms.DockStyle.Left
        Me.day3.HasData = False
        Me.day3.IndexNumber = 2
        Me.day3.Location = New System.Drawing.Point(52, 0)
        Me.day3.Name = "day3"
        Me.day3.Size = New System.Drawing.Size(26, 17)
        Me.day3.TabIndex = 2
        '
        'day2
        '
        Me.day2.DataObject = Nothing
        Me.day2.Dock = System.Windows.Forms.DockStyle.Left
        Me.day2.HasData = False
        Me.day2.IndexNumber = 1
        Me.day2.Location = New System.Drawing.Point(26, 0)
        Me.day2.Name = "day2"
        Me.day2.Size = New System.Drawing.Size(26, 17)
        Me.day2.TabIndex = 1
        '
        'day1
        '
        Me.day1.DataObject = Nothing
        Me.day1.Dock = System.Windows.Forms.DockStyle.Left
        Me.day1.HasData = False
        Me.day1.IndexNumber = 0
        Me.day1.Location = New System.Drawing.Point(0, 0)
        Me.day1.Name = "day1"
        Me.day1.Size = New System.Drawing.Size(26, 17)
        Me.day1.TabIndex = 0
        '
        'pnlRow2
        '
        Me.pnlRow2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRow2.Controls.Add(Me.day14)
        Me.pnlRow2.Controls.Add(Me.day13)
        Me.pnlRow2.Controls.Add(Me.day12)
        Me.pnlRow2.Controls.Add(Me.day11)
        Me.pnlRow2.Controls.Add(Me.day10)
        Me.pnlRow2.Controls.Add(Me.day9)
        Me.pnlRow2.Controls.Add(Me.day8)
        Me.pnlRow2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRow2.Location = New System.Drawing.Point(0, 62)
        Me.pnlRow2.Name = "pnlRow2"
        Me.pnlRow2.Size = New System.Drawing.Size(184, 19)
        Me.pnlRow2.TabIndex = 3
        '
        'day14
        '
        Me.day14.DataObject = Nothing
        Me.day14.Dock = System.Windows.Forms.DockStyle.Left
        Me.day14.HasData = False
        Me.day14.IndexNumber = 13
        Me.day14.Location = New System.Drawing.Point(156, 0)
        Me.day14.Name = "day14"
        Me.day14.Size = New System.Drawing.Size(26, 17)
        Me.day14.TabIndex = 13
        '
        'day13
        '
        Me.day13.DataObject = Nothing
        Me.day13.Dock = System.Windows.Forms.DockStyle.Left
        Me.day13.HasData = False
        Me.day13.IndexNumber = 12
        Me.day13.Location = New System.Drawing.Point(130, 0)
        Me.day13.Name = "day13"
        Me.day13.Size = New System.Drawing.Size(26, 17)
        Me.day13.TabIndex = 12
        '
        'day12
        '
        Me.day12.DataObject = Nothing
        Me.day12.Dock = System.Windows.Forms.DockStyle.Left
        Me.day12.HasData = False
        Me.day12.IndexNumber = 11
        Me.day12.Location = New System.Drawing.Point(104, 0)
        Me.day12.Name = "day12"
        Me.day12.Size = New System.Drawing.Size(26, 17)
        Me.day12.TabIndex = 11
        '
        'day11
        '
        Me.day11.DataObject = Nothing
        Me.day11.Dock = System.Windows.Forms.DockStyle.Left
        Me.day11.HasData = False
        Me.day11.IndexNumber = 10
        Me.day11.Location = New System.Drawing.Point(78, 0)
        Me.day11.Name = "day11"
        Me.day11.Size = New System.Drawing.Size(26, 17)
        Me.day11.TabIndex = 10
        '
        'day10
        '
        Me.day10.DataObject = Nothing
        Me.day10.Dock = System.Windows.Forms.DockStyle.Left
        Me.day10.HasData = False
        Me.day10.IndexNumber = 9
        Me.day10.Location = New System.Drawing.Point(52, 0)
        Me.day10.Name = "day10"
        Me.day10.Size = New System.Drawing.Size(26, 17)
        Me.day10.TabIndex = 9
        '
        'day9
        '
        Me.day9.DataObject = Nothing
        Me.day9.Dock = System.Windows.Forms.DockStyle.Left
        Me.day9.HasData = False
        Me.day9.IndexNumber = 8
        Me.day9.Location = New System.Drawing.Point(26, 0)
        Me.day9.Name = "day9"
        Me.day9.Size = New System.Drawing.Size(26, 17)
        Me.day9.TabIndex = 8
        '
        'day8
        '
        Me.day8.DataObject = Nothing
        Me.day8.Dock = System.Windows.Forms.DockStyle.Left
        Me.day8.HasData = False
        Me.day8.IndexNumber = 7
        Me.day8.Location = New System.Drawing.Point(0, 0)
        Me.day8.Name = "day8"
        Me.day8.Size = New System.Drawing.Size(26, 17)
        Me.day8.TabIndex = 7
        '
        'pnlRow3
        '
        Me.pnlRow3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRow3.Controls.Add(Me.day21)
        Me.pnlRow3.Controls.Add(Me.day20)
        Me.pnlRow3.Controls.Add(Me.day19)
        Me.pnlRow3.Controls.Add(Me.day18)
        Me.pnlRow3.Controls.Add(Me.day17)
        Me.pnlRow3.Controls.Add(Me.day16)
        Me.pnlRow3.Controls.Add(Me.day15)
        Me.pnlRow3.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRow3.Location = New System.Drawing.Point(0, 81)
        Me.pnlRow3.Name = "pnlRow3"
        Me.pnlRow3.Size = New System.Drawing.Size(184, 19)
        Me.pnlRow3.TabIndex = 4
        '
        'day21
        '
        Me.day21.DataObject = Nothing
        Me.day21.Dock = System.Windows.Forms.DockStyle.Left
        Me.day21.HasData = False
        Me.day21.IndexNumber = 20
        Me.day21.Location = New System.Drawing.Point(156, 0)
        Me.day21.Name = "day21"
        Me.day21.Size = New System.Drawing.Size(26, 17)
        Me.day21.TabIndex = 13
        '
        'day20
        '
        Me.day20.DataObject = Nothing
        Me.day20.Dock = System.Windows.Forms.DockStyle.Left
        Me.day20.HasData = False
        Me.day20.IndexNumber = 19
        Me.day20.Location = New System.Drawing.Point(130, 0)
        Me.day20.Name = "day20"
        Me.day20.Size = New System.Drawing.Size(26, 17)
        Me.day20.TabIndex = 12
        '
        'day19
        '
        Me.day19.DataObject = Nothing
        Me.day19.Dock = System.Windows.Forms.DockStyle.Left
        Me.day19.HasData = False
        Me.day19.IndexNumber = 18
        Me.day19.Location = New System.Drawing.Point(104, 0)
        Me.day19.Name = "day19"
        Me.day19.Size = New System.Drawing.Size(26, 17)
        Me.day19.TabIndex = 11
        '
        'day18
        '
        Me.day18.DataObject = Nothing
        Me.day18.Dock = System.Windows.Forms.DockStyle.Left
        Me.day18.HasData = False
        Me.day18.IndexNumber = 17
        Me.day18.Location = New System.Drawing.Point(78, 0)
        Me.day18.Name = "day18"
        Me.day18.Size = New System.Drawing.Size(26, 17)
        Me.day18.TabIndex = 10
        '
        'day17
        '
        Me.day17.DataObject = Nothing
        Me.day17.Dock = System.Windows.Forms.DockStyle.Left
        Me.day17.HasData = False
        Me.day17.IndexNumber = 16
        Me.day17.Location = New System.Drawing.Point(52, 0)
        Me.day17.Name = "day17"
        Me.day17.Size = New System.Drawing.Size(26, 17)
        Me.day17.TabIndex = 9
        '
        'day16
        '
        Me.day16.DataObject = Nothing
        Me.day16.Dock = System.Windows.Forms.DockStyle.Left
        Me.day16.HasData = False
        Me.day16.IndexNumber = 15
        Me.day16.Location = New System.Drawing.Point(26, 0)
        Me.day16.Name = "day16"
        Me.day16.Size = New System.Drawing.Size(26, 17)
        Me.day16.TabIndex = 8
        '
        'day15
        '
        Me.day15.DataObject = Nothing
        Me.day15.Dock = System.Windows.Forms.DockStyle.Left
        Me.day15.HasData = False
        Me.day15.IndexNumber = 14
        Me.day15.Location = New System.Drawing.Point(0, 0)
        Me.day15.Name = "day15"
        Me.day15.Size = New System.Drawing.Size(26, 17)
        Me.day15.TabIndex = 7
        '
        'pnlRow4
        '
        Me.pnlRow4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRow4.Controls.Add(Me.day28)
        Me.pnlRow4.Controls.Add(Me.day27)
        Me.pnlRow4.Controls.Add(Me.day26)
        Me.pnlRow4.Controls.Add(Me.day25)
        Me.pnlRow4.Controls.Add(Me.day24)
        Me.pnlRow4.Controls.Add(Me.day23)
        Me.pnlRow4.Controls.Add(Me.day22)
        Me.pnlRow4.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRow4.Location = New System.Drawing.Point(0, 100)
        Me.pnlRow4.Name = "pnlRow4"
        Me.pnlRow4.Size = New System.Drawing.Size(184, 19)
        Me.pnlRow4.TabIndex = 5
        '
        'day28
        '
        Me.day28.DataObject = Nothing
        Me.day28.Dock = System.Windows.Forms.DockStyle.Left
        Me.day28.HasData = False
        Me.day28.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.day28.IndexNumber = 27
        Me.day28.Location = New System.Drawing.Point(156, 0)
        Me.day28.Name = "day28"
        Me.day28.Size = New System.Drawing.Size(26, 17)
        Me.day28.TabIndex = 13
        '
        'day27
        '
        Me.day27.DataObject = Nothing
        Me.day27.Dock = System.Windows.Forms.DockStyle.Left
        Me.day27.HasData = False
        Me.day27.IndexNumber = 26
        Me.day27.Location = New System.Drawing.Point(130, 0)
        Me.day27.Name = "day27"
        Me.day27.Size = New System.Drawing.Size(26, 17)
        Me.day27.TabIndex = 12
        '
        'day26
        '
        Me.day26.DataObject = Nothing
        Me.day26.Dock = System.Windows.Forms.DockStyle.Left
        Me.day26.HasData = False
        Me.day26.IndexNumber = 25
        Me.day26.Location = New System.Drawing.Point(104, 0)
        Me.day26.Name = "day26"
        Me.day26.Size = New System.Drawing.Size(26, 17)
        Me.day26.TabIndex = 11
        '
        'day25
        '
        Me.day25.DataObject = Nothing
        Me.day25.Dock = System.Windows.Forms.DockStyle.Left
        Me.day25.HasData = False
        Me.day25.IndexNumber = 24
        Me.day25.Location = New System.Drawing.Point(78, 0)
        Me.day25.Name = "day25"
        Me.day25.Size = New System.Drawing.Size(26, 17)
        Me.day25.TabIndex = 10
        '
        'day24
        '
        Me.day24.DataObject = Nothing
        Me.day24.Dock = System.Windows.Forms.DockStyle.Left
        Me.day24.HasData = False
        Me.day24.IndexNumber = 23
        Me.day24.Location = New System.Drawing.Point(52, 0)
        Me.day24.Name = "day24"
        Me.day24.Size = New System.Drawing.Size(26, 17)
        Me.day24.TabIndex = 9
        '
        'day23
        '
        Me.day23.DataObject = Nothing
        Me.day23.Dock = System.Windows.Forms.DockStyle.Left
        Me.day23.HasData = False
        Me.day23.IndexNumber = 22
        Me.day23.Location = New System.Drawing.Point(26, 0)
        Me.day23.Name = "day23"
        Me.day23.Size = New System.Drawing.Size(26, 17)
        Me.day23.TabIndex = 8
        '
        'day22
        '
        Me.day22.DataObject = Nothing
        Me.day22.Dock = System.Windows.Forms.DockStyle.Left
        Me.day22.HasData = False
        Me.day22.IndexNumber = 21
        Me.day22.Location = New System.Drawing.Point(0, 0)
        Me.day22.Name = "day22"
        Me.day22.Size = New System.Drawing.Size(26, 17)
        Me.day22.TabIndex = 7
        '
        'pnlRow5
        '
        Me.pnlRow5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRow5.Controls.Add(Me.day35)
        Me.pnlRow5.Controls.Add(Me.day34)
        Me.pnlRow5.Controls.Add(Me.day33)
        Me.pnlRow5.Controls.Add(Me.day32)
        Me.pnlRow5.Controls.Add(Me.day31)
        Me.pnlRow5.Controls.Add(Me.day30)
        Me.pnlRow5.Controls.Add(Me.day29)
        Me.pnlRow5.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRow5.Location = New System.Drawing.Point(0, 119)
        Me.pnlRow5.Name = "pnlRow5"
        Me.pnlRow5.Size = New System.Drawing.Size(184, 19)
        Me.pnlRow5.TabIndex = 6
        '
        'day35
        '
        Me.day35.DataObject = Nothing
        Me.day35.Dock = System.Windows.Forms.DockStyle.Left
        Me.day35.HasData = False
        Me.day35.IndexNumber = 34
        Me.day35.Location = New System.Drawing.Point(156, 0)
        Me.day35.Name = "day35"
        Me.day35.Size = New System.Drawing.Size(26, 17)
        Me.day35.TabIndex = 13
        '
        'day34
        '
        Me.day34.DataObject = Nothing
        Me.day34.Dock = System.Windows.Forms.DockStyle.Left
        Me.day34.HasData = False
        Me.day34.IndexNumber = 33
        Me.day34.Location = New System.Drawing.Point(130, 0)
        Me.day34.Name = "day34"
        Me.day34.Size = New System.Drawing.Size(26, 17)
        Me.day34.TabIndex = 12
        '
        'day33
        '
        Me.day33.DataObject = Nothing
        Me.day33.Dock = System.Windows.Forms.DockStyle.Left
        Me.day33.HasData = False
        Me.day33.IndexNumber = 32
        Me.day33.Location = New System.Drawing.Point(104, 0)
        Me.day33.Name = "day33"
        Me.day33.Size = New System.Drawing.Size(26, 17)
        Me.day33.TabIndex = 11
        '
        'day32
        '
        Me.day32.DataObject = Nothing
        Me.day32.Dock = System.Windows.Forms.DockStyle.Left
        Me.day32.HasData = False
        Me.day32.IndexNumber = 31
        Me.day32.Location = New System.Drawing.Point(78, 0)
        Me.day32.Name = "day32"
        Me.day32.Size = New System.Drawing.Size(26, 17)
        Me.day32.TabIndex = 10
        '
        'day31
        '
        Me.day31.DataObject = Nothing
        Me.day31.Dock = System.Windows.Forms.DockStyle.Left
        Me.day31.HasData = False
        Me.day31.IndexNumber = 30
        Me.day31.Location = New System.Drawing.Point(52, 0)
        Me.day31.Name = "day31"
        Me.day31.Size = New System.Drawing.Size(26, 17)
        Me.day31.TabIndex = 9
        '
        'day30
        '
        Me.day30.DataObject = Nothing
        Me.day30.Dock = System.Windows.Forms.DockStyle.Left
        Me.day30.HasData = False
        Me.day30.IndexNumber = 29
        Me.day30.Location = New System.Drawing.Point(26, 0)
        Me.day30.Name = "day30"
        Me.day30.Size = New System.Drawing.Size(26, 17)
        Me.day30.TabIndex = 8
        '
        'day29
        '
        Me.day29.DataObject = Nothing
        Me.day29.Dock = System.Windows.Forms.DockStyle.Left
        Me.day29.HasData = False
        Me.day29.IndexNumber = 28
        Me.day29.Location = New System.Drawing.Point(0, 0)
        Me.day29.Name = "day29"
        Me.day29.Size = New System.Drawing.Size(26, 17)
        Me.day29.TabIndex = 7
        '
        'pnlRow6
        '
        Me.pnlRow6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRow6.Controls.Add(Me.day42)
        Me.pnlRow6.Controls.Add(Me.day41)
        Me.pnlRow6.Controls.Add(Me.day40)
        Me.pnlRow6.Controls.Add(Me.day39)
        Me.pnlRow6.Controls.Add(Me.day38)
        Me.pnlRow6.Controls.Add(Me.day37)
        Me.pnlRow6.Controls.Add(Me.day36)
        Me.pnlRow6.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRow6.Location = New System.Drawing.Point(0, 138)
        Me.pnlRow6.Name = "pnlRow6"
        Me.pnlRow6.Size = New System.Drawing.Size(184, 19)
        Me.pnlRow6.TabIndex = 7
        '
        'day42
        '
        Me.day42.DataObject = Nothing
        Me.day42.Dock = System.Windows.Forms.DockStyle.Left
        Me.day42.HasData = False
        Me.day42.IndexNumber = 41
        Me.day42.Location = New System.Drawing.Point(156, 0)
        Me.day42.Name = "day42"
        Me.day42.Size = New System.Drawing.Size(26, 17)
        Me.day42.TabIndex = 13
        '
        'day41
        '
        Me.day41.DataObject = Nothing
        Me.day41.Dock = System.Windows.Forms.DockStyle.Left
        Me.day41.HasData = False
        Me.day41.IndexNumber = 40
        Me.day41.Location = New System.Drawing.Point(130, 0)
        Me.day41.Name = "day41"
        Me.day41.Size = New System.Drawing.Size(26, 17)
        Me.day41.TabIndex = 12
        '
        'day40
        '
        Me.day40.DataObject = Nothing
        Me.day40.Dock = System.Windows.Forms.DockStyle.Left
        Me.day40.HasData = False
        Me.day40.IndexNumber = 39
        Me.day40.Location = New System.Drawing.Point(104, 0)
        Me.day40.Name = "day40"
        Me.day40.Size = New System.Drawing.Size(26, 17)
        Me.day40.TabIndex = 11
        '
        'day39
        '
        Me.day39.DataObject = Nothing
        Me.day39.Dock = System.Windows.Forms.DockStyle.Left
        Me.day39.HasData = False
        Me.day39.IndexNumber = 38
        Me.day39.Location = New System.Drawing.Point(78, 0)
        Me.day39.Name = "day39"
        Me.day39.Size = New System.Drawing.Size(26, 17)
        Me.day39.TabIndex = 10
        '
        'day38
        '
        Me.day38.DataObject = Nothing
        Me.day38.Dock = System.Windows.Forms.DockStyle.Left
        Me.day38.HasData = False
        Me.day38.IndexNumber = 37
        Me.day38.Location = New System.Drawing.Point(52, 0)
        Me.day38.Name = "day38"
        Me.day38.Size = New System.Drawing.Size(26, 17)
        Me.day38.TabIndex = 9
        '
        'day37
        '
        Me.day37.DataObject = Nothing
        Me.day37.Dock = System.Windows.Forms.DockStyle.Left
        Me.day37.HasData = False
        Me.day37.IndexNumber = 36
        Me.day37.Location = New System.Drawing.Point(26, 0)
        Me.day37.Name = "day37"
        Me.day37.Size = New System.Drawing.Size(26, 17)
        Me.day37.TabIndex = 8
        '
        'day36
        '
        Me.day36.DataObject = Nothing
        Me.day36.Dock = System.Windows.Forms.DockStyle.Left
        Me.day36.HasData = False
        Me.day36.IndexNumber = 35
        Me.day36.Location = New System.Drawing.Point(0, 0)
        Me.day36.Name = "day36"
        Me.day36.Size = New System.Drawing.Size(26, 17)
        Me.day36.TabIndex = 7
        '
        'pnlToday
        '
        Me.pnlToday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlToday.Controls.Add(Me.lblYesterday)
        Me.pnlToday.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToday.DockPadding.All = 1
        Me.pnlToday.Location = New System.Drawing.Point(0, 157)
        Me.pnlToday.Name = "pnlToday"
        Me.pnlToday.Size = New System.Drawing.Size(184, 23)
        Me.pnlToday.TabIndex = 8
        '
        'lblYesterday
        '
        Me.lblYesterday.BackColor = System.Drawing.Color.LightGray
        Me.lblYesterday.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblYesterday.Location = New System.Drawing.Point(1, 1)
        Me.lblYesterday.Name = "lblYesterday"
        Me.lblYesterday.Size = New System.Drawing.Size(180, 19)
        Me.lblYesterday.TabIndex = 0
        Me.lblYesterday.TabStop = True
        Me.lblYesterday.Text = "Today"
        Me.lblYesterday.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblYesterday, "Goto Today")
        '
        'ctlMonthView
        '
        Me.Controls.Add(Me.pnlToday)
        Me.Controls.Add(Me.pnlRow6)
        Me.Controls.Add(Me.pnlRow5)
        Me.Controls.Add(Me.pnlRow4)
        Me.Controls.Add(Me.pnlRow3)
        Me.Controls.Add(Me.pnlRow2)
        Me.Controls.Add(Me.pnlRow1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "ctlMonthView"
        Me.Size = New System.Drawing.Size(184, 184)
        Me.pnlTop.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlRow1.ResumeLayout(False)
        Me.pnlRow2.ResumeLayout(False)
        Me.pnlRow3.ResumeLayout(False)
        Me.pnlRow4.ResumeLayout(False)
        Me.pnlRow5.ResumeLayout(False)
        Me.pnlRow6.ResumeLayout(False)
        Me.pnlToday.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
