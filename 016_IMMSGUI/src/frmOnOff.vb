' Shows a modal dialog that asks whether a device should be turned on or off and packages the
' choice as an OnOffCommandData. The caller sets SystemObject and CommandObject before showing the
' form, because the Load handler reads them to decide whether the ACC panel is enabled and
' visible. After ShowDialog returns OK, the caller reads the result from OnOffData.
Imports L337Toolkit
Imports System.ComponentModel
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework

Partial Public Class frmOnOff
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' On is preselected, so pressing OK without changing anything produces the On command.
        optOn.Checked = True
    End Sub

#Region " Attributes "
    Private m_OnOffData As OnOffCommandData
    Private m_SystemObject As IMSCore.CoreFramework.IMMSSystem
    Private m_CommandObject As ISystemDevice
    Private objExpHandler As New UnexpectedExceptionHandler("frmOnOff")
#End Region

#Region " Properties "

    Public Property OnOffData() As GenericCommManager.mdlDeclarations.OnOffCommandData
        Get
            Return Me.m_OnOffData
        End Get
        Set(ByVal Value As GenericCommManager.mdlDeclarations.OnOffCommandData)
            m_OnOffData = Value
        End Set
    End Property

    Public Property SystemObject() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return m_SystemObject
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.IMMSSystem)
            m_SystemObject = Value
        End Set
    End Property

    Public Property CommandObject() As GenericCommManager.mdlDeclarations.ISystemDevice
        Get
            Return m_CommandObject
        End Get
        Set(ByVal Value As GenericCommManager.mdlDeclarations.ISystemDevice)
            m_CommandObject = Value
        End Set
    End Property

#End Region

#Region " Events "

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            ' On builds the data with False and a day count of 0. Off builds it with True and the
            ' udACCOffDays value, for example (True, 3).
            If Me.optOn.Checked = True Then
                Me.OnOffData = New OnOffCommandData(False, 0)
            Else
                ' NumericUpDown.Value is a Decimal, and Convert.ToInt32 rounds halves to even, so
                ' 2.5 becomes 2.
                Me.OnOffData = New OnOffCommandData(True, Convert.ToInt32(Me.udACCOffDays.Value))
            End If
            ' This runs only if no exception occurred, while Finally always closes the form, so a
            ' failure never reports OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            objExpHandler.HandleException(ex, True)
        Finally
            Me.Close()
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#Region " Methods "

    Private Sub frmOnOff_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '  Set the form parameters 

            If Not SystemObject Is Nothing Then
                If SystemObject.GetTotalControllerCount(IMSCore.IMMSEnums.ControllerType_e.ACC_Controller) > 0 Then
                    pnlACC.Enabled = True
                Else
                    pnlACC.Enabled = False
                End If
            End If

            ' Only the first matching type branch applies. A type not listed leaves the panel's
            ' designer visibility unchanged.
            If TypeOf Me.CommandObject Is SiteACC Then
                Me.pnlACC.Visible = True
            ElseIf TypeOf Me.CommandObject Is SiteConventional Then
                ' With the ACC panel hidden, the radio buttons move to fixed pixel positions.
                Me.pnlACC.Visible = False
                Me.optOn.Left = 95
                Me.optOn.Top = 30
                Me.optOff.Left = 95
                Me.optOff.Top = 50
            ElseIf TypeOf Me.CommandObject Is ACCController Then
                Me.pnlACC.Visible = True
            ElseIf TypeOf Me.CommandObject Is BController Then
                Me.pnlACC.Visible = False
                Me.optOn.Left = 95
                Me.optOn.Top = 30
                Me.optOff.Left = 95
                Me.optOff.Top = 50
            ElseIf TypeOf Me.CommandObject Is IMMSSystem Then
                Me.pnlACC.Visible = True
            End If
        Catch ex As Exception
            objExpHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

End Class
