Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations

''' <summary>
''' The seasonal adjust dialog of the controller, site and system commands: the percentage for ACC
''' controllers and for conventional (legacy) controllers, starting at the defaults the caller
''' sets. ShowDialog(action) shows the fields that fit the action's device and, on OK, hands the
''' values on with the action (CmdData) and in SeasonAdjustValues.
''' </summary>
Public Class frmSetSeasonAdjust
    Inherits System.Windows.Forms.Form

    Private ReadOnly udACC As New NumericUpDown() With {.Location = New Point(180, 15), .Minimum = 0, .Maximum = 300}
    Private ReadOnly udLegacy As New NumericUpDown() With {.Location = New Point(180, 45), .Minimum = 0, .Maximum = 300}
    Private ReadOnly lblACC As New Label() With {.Text = "ACC %", .Location = New Point(12, 18), .AutoSize = True}
    Private ReadOnly lblLegacy As New Label() With {.Text = "%", .Location = New Point(12, 48), .AutoSize = True}
    Private ReadOnly btnOK As New Button() With {.Location = New Point(130, 85), .DialogResult = DialogResult.OK}
    Private ReadOnly btnCancel As New Button() With {.Location = New Point(215, 85), .DialogResult = DialogResult.Cancel}

    Public Property DefaultACCSeasonAdjust As Integer = 100
    Public Property DefaultLegacySeasonAdjust As Integer = 100
    Public Property Designation As SeasonAdjustDesignation

    Public Sub New()
        Text = I18n.GetString("FORM_SEASONA_86")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False : MinimizeBox = False
        ClientSize = New Size(305, 120)
        btnOK.Text = I18n.GetString("FRMA_OK_150")
        btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
        Controls.AddRange(New Control() {lblACC, udACC, lblLegacy, udLegacy, btnOK, btnCancel})
        AcceptButton = btnOK : CancelButton = btnCancel
    End Sub

    Public ReadOnly Property SeasonAdjustValues As SeasonAdjustValues
        Get
            Return New SeasonAdjustValues(CInt(udACC.Value), CInt(udLegacy.Value))
        End Get
    End Property

    ''' <summary>Shows the dialog for the action's device; on OK the values go with the action.</summary>
    Public Overloads Function ShowDialog(ByVal action As CommAction) As DialogResult
        Select Case action.DevType
            Case DeviceType_e.ACC, DeviceType_e.SiteACC : Designation = SeasonAdjustDesignation.ACCSeasonAdjust_e
            Case DeviceType_e.System : Designation = SeasonAdjustDesignation.SystemSeasonAdjust_e
            Case Else : Designation = SeasonAdjustDesignation.LegacySeasonAdjust_e
        End Select
        udACC.Value = Math.Max(udACC.Minimum, Math.Min(udACC.Maximum, DefaultACCSeasonAdjust))
        udLegacy.Value = Math.Max(udLegacy.Minimum, Math.Min(udLegacy.Maximum, DefaultLegacySeasonAdjust))
        lblACC.Visible = Designation <> SeasonAdjustDesignation.LegacySeasonAdjust_e : udACC.Visible = Designation <> SeasonAdjustDesignation.LegacySeasonAdjust_e
        lblLegacy.Visible = Designation <> SeasonAdjustDesignation.ACCSeasonAdjust_e : udLegacy.Visible = Designation <> SeasonAdjustDesignation.ACCSeasonAdjust_e
        Dim result As DialogResult = ShowDialog()
        If result = DialogResult.OK Then action.CmdData = SeasonAdjustValues
        Return result
    End Function
End Class
