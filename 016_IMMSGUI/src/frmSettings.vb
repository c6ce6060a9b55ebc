Imports GenericCommManager

''' <summary>
''' The program settings dialog the Settings button opens (IMMSTabNavmaster.NavTo): the flow unit
''' of the system and the language of the program. The caller reads UnitChanged, Language and
''' Cancelled after the dialog closes and carries out the changes.
''' </summary>
Public Class frmSettings
    Inherits System.Windows.Forms.Form

    Private ReadOnly cboUnits As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(120, 15), .Width = 160}
    Private ReadOnly cboLanguage As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(120, 50), .Width = 160}
    Private ReadOnly btnOK As New Button() With {.Location = New Point(120, 90), .DialogResult = DialogResult.OK}
    Private ReadOnly btnCancel As New Button() With {.Location = New Point(205, 90), .DialogResult = DialogResult.Cancel}
    Private _cancelled As Boolean = True

    Public Property SystemObject As IMSCore.CoreFramework.IMMSSystem

    Public Sub New()
        Text = I18n.GetString("FORM_SETTINGS_3")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False : MinimizeBox = False
        ClientSize = New Size(300, 130)
        btnOK.Text = I18n.GetString("FRMA_OK_150")
        btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
        Controls.AddRange(New Control() {New Label() With {.Text = I18n.GetString("FRMD_UNITS_334"), .Location = New Point(12, 18), .AutoSize = True}, cboUnits,
                                         New Label() With {.Text = I18n.GetString("FRMS_LANGUAG_1037"), .Location = New Point(12, 53), .AutoSize = True}, cboLanguage, btnOK, btnCancel})
        AcceptButton = btnOK : CancelButton = btnCancel
        AddHandler btnOK.Click, Sub() _cancelled = False
    End Sub

    ''' <summary>Fills the lists with the three flow units and the languages, the current ones selected.</summary>
    Public Sub init()
        cboUnits.Items.Clear()
        For Each u As ControllerEmulation.FlowUnit_e In New ControllerEmulation.FlowUnit_e() {ControllerEmulation.FlowUnit_e.Gallons, ControllerEmulation.FlowUnit_e.Liters, ControllerEmulation.FlowUnit_e.CubicMeters}
            cboUnits.Items.Add(u)
        Next
        cboUnits.SelectedItem = If(SystemObject Is Nothing, ControllerEmulation.FlowUnit_e.Gallons, SystemObject.WaterFlowUnit)
        cboLanguage.Items.Clear()
        For Each l As ITranslation.translationLanguage In [Enum].GetValues(GetType(ITranslation.translationLanguage))
            If l <> ITranslation.translationLanguage.unset Then cboLanguage.Items.Add(l)
        Next
        cboLanguage.SelectedItem = mdlApplicationFeatures.ApplicationFeaturesManager.Language
    End Sub

    ''' <summary>The flow unit chosen (the system's own when the dialog was cancelled).</summary>
    Public ReadOnly Property UnitChanged As ControllerEmulation.FlowUnit_e
        Get
            If _cancelled OrElse cboUnits.SelectedItem Is Nothing Then Return SystemObject.WaterFlowUnit
            Return CType(cboUnits.SelectedItem, ControllerEmulation.FlowUnit_e)
        End Get
    End Property

    ''' <summary>The language chosen (the program's own when the dialog was cancelled).</summary>
    Public ReadOnly Property Language As ITranslation.translationLanguage
        Get
            If _cancelled OrElse cboLanguage.SelectedItem Is Nothing Then Return mdlApplicationFeatures.ApplicationFeaturesManager.Language
            Return CType(cboLanguage.SelectedItem, ITranslation.translationLanguage)
        End Get
    End Property

    Public ReadOnly Property Cancelled As Boolean
        Get
            Return _cancelled
        End Get
    End Property
End Class
