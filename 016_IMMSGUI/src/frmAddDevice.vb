' Dialog that lets the user choose which kind of item to add under the selected tree node: a site,
' a controller or a station. The constructor stores the node and localizes the fixed captions. The
' Load handler then sets up the radio options for the node's item type, or, for a system node,
' asks a yes/no question and closes at once. Each radio change rewrites and moves the description
' text box. Callers read Cancelled, which stays True unless OK is pressed, and read result for the
' system-node question.
Option Explicit On 

Imports L337Toolkit
Imports System.Windows.Forms
Imports IMSCore
Imports IMSCore.CoreFramework
Imports GenericCommManager

Public Class frmAddDevice

    Dim lAddTyp As IMMSEnums.IMMSAddType = IMMSEnums.IMMSAddType.Add
    Dim lExh As New UnexpectedExceptionHandler("frmAddDevice")
    ''' <summary>
    ''' Tree node the dialog was opened for; the type of its item decides which options appear and
    ''' what the description text says.
    ''' </summary>
    Dim lCmdTN As CommanderTreenode

    ''' <summary>
    ''' Holds the answer to the yes/no question asked for a system node; for other node types it
    ''' keeps its default value.
    ''' </summary>
    Public result As System.Windows.Forms.DialogResult

#Region " Constructors "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Initializes the class
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal addTyp As IMMSEnums.IMMSAddType, ByVal cmdTN As CommanderTreenode)
        MyBase.New()

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' The node is stored before Initialize runs; both the Load handler and the radio
            ' handler read it later.
            lAddTyp = addTyp
            lCmdTN = cmdTN

            'Add any initialization after the InitializeComponent() call
            Initialize()

        Catch ex As Exception
            ' Any failure during construction goes to the shared exception handler instead of
            ' reaching the caller.
            lExh.HandleException(ex, True)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Localizes the captions that do not depend on the node type; the radio captions are set later
    ''' in the Load handler.
    ''' </summary>
    Private Sub Initialize()
        Try
            lblAddDevice.Text = I18n.GetString("FRMA_ADDTO_867")
            btnOK.Text = I18n.GetString("FRMA_OK_150")
            btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
            Label1.Text = I18n.GetString("FRMA_SELECTA_868")
            Text = I18n.GetString("FRMA_ADDDEVI_869")
        Catch ex As Exception
            lExh.HandleException(ex, True)
        End Try

    End Sub

    Private Sub InitializeForm(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Not lCmdTN Is Nothing Then

                ' Only the System, Site and Controller types are handled; for any other type the
                ' radios keep their designer captions.
                Select Case lCmdTN.IMMSItem.IMMSType
                    Case IMMSEnums.IMMSCommandType_e.System
                        ' A system node gets no radio choice: the answer goes into result and the
                        ' form closes during Load.
                        result = MessageBox.Show(I18n.GetString("FRMA_DOYOUWA_870"), I18n.GetString("FRMA_ADDSITE_2237"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        Me.Close()

                    Case IMMSEnums.IMMSCommandType_e.Site
                        radSite.Text = I18n.GetString("CTLL_SITE_271")
                        radController.Text = I18n.GetString("CTLL_CONTROL_272")
                        ' Checking the controller option raises CheckedChanged, so the description
                        ' text is filled in before the form appears.
                        radController.Checked = True
                        ' The station option is hidden under a site, so the station branch of the
                        ' radio handler, which casts to ControllerBase, can only run for a
                        ' controller node.
                        radStation.Visible = False

                    Case IMMSEnums.IMMSCommandType_e.Controller

                        radSite.Text = I18n.GetString("CTLL_SITE_271")
                        radController.Text = I18n.GetString("CTLL_CONTROL_272")
                        radController.Checked = True
                        radStation.Text = I18n.GetString("FRMA_STATION_871")

                End Select

            End If
            ' This fixed size is applied after the type-specific setup, whatever the node type.
            Size = New System.Drawing.Size(420, 222)

        Catch ex As Exception
            lExh.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Defaults to True, so closing the form by any route other than OK reports a cancel.
    ''' </summary>
    Private m_Cancelled As Boolean = True
    Public Property Cancelled() As Boolean
        Get
            Return m_Cancelled
        End Get
        Set(ByVal Value As Boolean)
            m_Cancelled = Value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            m_Cancelled = False
            Me.Close()
        Catch ex As Exception
            lExh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Cancelled = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs for both the radio being unchecked and the one being checked; because it reads
    ''' whichever option is now checked, both calls produce the same text.
    ''' </summary>
    Private Sub radDevice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSite.CheckedChanged, radStation.CheckedChanged, radController.CheckedChanged
        Try
            If radSite.Checked Then
                ' The text box follows the chosen option: a radio with Top 40 puts it at 45.
                txtAddDevice.Top = radSite.Top + 5

                ' The system name is reached through the parent site for a controller and directly
                ' for a site.
                If lCmdTN.IMMSItem.IMMSType = IMMSEnums.IMMSCommandType_e.Controller Then
                    txtAddDevice.Text = String.Format(I18n.GetString("FRMA_ADDTO0_872"), CType(lCmdTN.IMMSItem, ControllerBase).Site.System.SystemName)

                ElseIf lCmdTN.IMMSItem.IMMSType = IMMSEnums.IMMSCommandType_e.Site Then
                    txtAddDevice.Text = String.Format(I18n.GetString("FRMA_ADDTO0_872"), CType(lCmdTN.IMMSItem, SiteBase).System.SystemName)
                End If

            ElseIf radController.Checked Then
                txtAddDevice.Top = radController.Top + 5

                If lCmdTN.IMMSItem.IMMSType = IMMSEnums.IMMSCommandType_e.Controller Then
                    ' Shows the full name of the controller's parent site, or of the site itself.
                    txtAddDevice.Text = String.Format(I18n.GetString("FRMA_ADDTO0_874"), CType(lCmdTN.IMMSItem, ControllerBase).Site.FullName)

                ElseIf lCmdTN.IMMSItem.IMMSType = IMMSEnums.IMMSCommandType_e.Site Then
                    txtAddDevice.Text = String.Format(I18n.GetString("FRMA_ADDTO0_874"), CType(lCmdTN.IMMSItem, SiteBase).FullName)
                End If
            ElseIf radStation.Checked Then
                txtAddDevice.Top = radStation.Top + 5
                ' Fills in two values, the site's full name and then the controller's own full
                ' name.
                txtAddDevice.Text = String.Format(I18n.GetString("FRMA_ADDTO01_876"), _
                                            CType(lCmdTN.IMMSItem, ControllerBase).Site.FullName, _
                                            CType(lCmdTN.IMMSItem, ControllerBase).FullName)

            End If


        Catch ex As Exception
            lExh.HandleException(ex, True)
        End Try
    End Sub

End Class
