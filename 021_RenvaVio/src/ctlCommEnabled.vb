' Shows whether communication is enabled on a selected controller or site device, using a label,
' an icon and a checkbox, and lets the user change it. Setting SelectedObject stores the device,
' notes whether it is a ControllerBase and redraws through RefreshView. Ticking the box writes
' CommEnabled = True at once, while clearing it first asks for confirmation. The mbSelectedIsSet
' flag is raised around each RefreshView call, because RefreshView sets the checkbox, and the
' CheckedChanged that follows must not be taken as a user edit.
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework

Public Class ctlCommEnabled

#Region "Alarm Devices Definitions"

#Region "Events used to treat controls, like those of a validation group "

    'create an instance of the UnexpectedExceptionHandler class
    'Make sure to send it the exact name of the form
    'Sub Substitute the blank space with the actual class name
    'call it
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlCommEnabled")

#End Region

#Region "SelectedObject-This property sets or returns the current object selected"

    ''' <summary>
    ''' Assigning a device only redraws the control; nothing is written to the device until the
    ''' checkbox handler runs.
    ''' </summary>
    Public Property SelectedObject() As ISystemDevice
        Get
            Return mSystemDevice
        End Get
        Set(ByVal Value As ISystemDevice)
            mSystemDevice = Value
            Try
                ' When Value is Nothing, mbIsController keeps its earlier value, but the checkbox
                ' handler reads it only when a device is set.
                If Not IsNothing(Value) Then
                    If TypeOf (Value) Is ControllerBase Then
                        mbIsController = True
                    Else
                        mbIsController = False
                    End If
                End If
                mbSelectedIsSet = True
                RefreshView()
                mbSelectedIsSet = False
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End Set
    End Property

#End Region

#Region "Handle Events of the Checkbox"

    ''' <summary>
    ''' Writes the checkbox state to the selected device's CommEnabled, asking first before a
    ''' disable, and then redraws from the stored value so the box, label and icon agree with the
    ''' device.
    ''' </summary>
    Private Sub chkCommEnabled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCommEnabled.CheckedChanged
        Try
            ' Set while SelectedObject or this handler is redrawing, so a box change made by
            ' RefreshView is ignored here.
            If mbSelectedIsSet = True Then Exit Sub
            If Not IsNothing(SelectedObject) Then
                If Not chkCommEnabled.Checked Then
                    Dim result As DialogResult
                    ' Only the word in the prompt depends on mbIsController: any device that is
                    ' not a ControllerBase is called a site, including one that is neither type
                    ' and so gets no write below.
                    Dim sObjectType As String = IIf(mbIsController = True, I18n.GetString("CTLL_CONTROL_272"), I18n.GetString("CTLL_SITE_271"))
                    result = MessageBox.Show(String.Format(I18n.GetString("CTLC_AREYOUS_1277"), sObjectType), I18n.GetString("CTLC_DISABLE_1278"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    ' The box is unchecked on this path, so a Yes answer reaches the branch that
                    ' writes CommEnabled = False.
                    If result = DialogResult.Yes Then
                        If chkCommEnabled.Checked = True Then
                            If TypeOf SelectedObject Is ControllerBase Then
                                CType(SelectedObject, ControllerBase).CommEnabled = True
                            ElseIf TypeOf SelectedObject Is SiteBase Then
                                CType(SelectedObject, SiteBase).CommEnabled = True
                            End If
                        Else
                            If TypeOf SelectedObject Is ControllerBase Then
                                CType(SelectedObject, ControllerBase).CommEnabled = False
                            ElseIf TypeOf SelectedObject Is SiteBase Then
                                CType(SelectedObject, SiteBase).CommEnabled = False
                            End If
                        End If
                    Else
                        ' Re-checking the box with the guard off raises CheckedChanged again at
                        ' once; that nested call takes the checked branch, writes CommEnabled =
                        ' True and redraws, and the lines below then repeat the write.
                        chkCommEnabled.Checked = True
                        If TypeOf SelectedObject Is ControllerBase Then
                            CType(SelectedObject, ControllerBase).CommEnabled = True
                        ElseIf TypeOf SelectedObject Is SiteBase Then
                            CType(SelectedObject, SiteBase).CommEnabled = True
                        End If
                    End If

                Else
                    ' Enabling needs no confirmation.
                    If TypeOf SelectedObject Is ControllerBase Then
                        CType(SelectedObject, ControllerBase).CommEnabled = True
                    ElseIf TypeOf SelectedObject Is SiteBase Then
                        CType(SelectedObject, SiteBase).CommEnabled = True
                    End If

                End If
                ' RefreshView sets the box from the device's stored value. The guard is on while
                ' it does, so a change to the box here does not raise a prompt or a write.
                mbSelectedIsSet = True
                RefreshView()
                mbSelectedIsSet = False


            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#End Region

#Region "Private Dev system-Local variable storage"
    ''' <summary>
    ''' The device being shown; Nothing means no selection.
    ''' </summary>
    Private mSystemDevice As ISystemDevice
    ''' <summary>
    ''' True when the last non-Nothing device was a ControllerBase; used only to word the disable
    ''' prompt.
    ''' </summary>
    Private mbIsController As Boolean
    ''' <summary>
    ''' Guard read by the checkbox handler to tell a redraw from a user click.
    ''' </summary>
    Private mbSelectedIsSet As Boolean
#End Region

#Region "Private Refresh- Updates the display according to the device's current value"
    ''' <summary>
    ''' Three looks: enabled (Honeydew, icon 0, checked), disabled (RosyBrown, icon 1, unchecked)
    ''' and none (Gray, icon 2, blank text, unchecked). Setting the checkbox here raises
    ''' CheckedChanged, so callers raise mbSelectedIsSet first.
    ''' </summary>
    Private Sub RefreshView()
        Try
            If Not IsNothing(SelectedObject) Then
                If TypeOf SelectedObject Is ControllerBase Then
                    If CType(SelectedObject, ControllerBase).CommEnabled Then
                        lblCommEnablement.BackColor = Color.Honeydew
                        lblCommIcon.ImageIndex = 0
                        lblCommEnablement.Text = I18n.GetString("CTLC_COMMENA_1279")
                        chkCommEnabled.Checked = True
                    Else
                        lblCommEnablement.BackColor = Color.RosyBrown
                        lblCommIcon.ImageIndex = 1
                        lblCommEnablement.Text = I18n.GetString("CTLC_COMMDIS_1280")
                        chkCommEnabled.Checked = False
                    End If
                ElseIf TypeOf SelectedObject Is SiteBase Then
                    If CType(SelectedObject, SiteBase).CommEnabled Then
                        lblCommEnablement.BackColor = Color.Honeydew
                        lblCommIcon.ImageIndex = 0
                        lblCommEnablement.Text = I18n.GetString("CTLC_COMMENA_1279")
                        chkCommEnabled.Checked = True
                    Else
                        lblCommEnablement.BackColor = Color.RosyBrown
                        lblCommIcon.ImageIndex = 1
                        lblCommEnablement.Text = I18n.GetString("CTLC_COMMDIS_1280")
                        chkCommEnabled.Checked = False
                    End If
                Else
                    ' A device that is neither a ControllerBase nor a SiteBase has no CommEnabled
                    ' to show and is drawn as having none.
                    lblCommEnablement.BackColor = Color.Gray
                    lblCommIcon.ImageIndex = 2
                    lblCommEnablement.Text = ""
                    chkCommEnabled.Checked = False
                End If
            Else
                lblCommEnablement.BackColor = Color.Gray
                lblCommIcon.ImageIndex = 2
                lblCommEnablement.Text = ""
                chkCommEnabled.Checked = False
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Inits the grouped components and extender objects for the items inside the panel"
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Init()

    End Sub
    ''' <summary>
    ''' Gives the label the enabled text before any device is selected; the first RefreshView
    ''' replaces it.
    ''' </summary>
    Private Sub Init()
        Try
            lblCommEnablement.Text = I18n.GetString("CTLC_COMMENA_1279")
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region


End Class
