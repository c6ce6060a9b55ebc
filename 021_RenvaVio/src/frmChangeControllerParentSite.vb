Imports L337Toolkit
Imports IMSCore

''' <summary>
''' Dialog that moves m_objController to another site of the same kind. Set Controller, then call
''' Populate before showing it.
''' </summary>
Public Class frmChangeControllerParentSite

    'When Set, calling class should refresh the Applications TreeVIew
    Public RefreshTreeView As Boolean

    'Exception Handler
    Private m_objExceptionHandler As New UnexpectedExceptionHandler("frmChangeControllerParentSite")

    'Output
    Private m_objController As CoreFramework.ControllerBase
    Public Property Controller() As CoreFramework.ControllerBase
        Get
            Return m_objController
        End Get
        Set(ByVal Value As CoreFramework.ControllerBase)
            m_objController = Value
        End Set
    End Property

    'Populate Form and Controls
    Public Sub Populate()
        Try

            'Make sure controller is set first
            If m_objController Is Nothing Then Exit Sub

            ' Cleared here, so closing without a successful move tells the caller no refresh is
            ' needed.
            RefreshTreeView = False

            'Populate General controls first
            Dim blnIsACCController As Boolean = False
            ' BControllers are identified by LocalID and all other controllers by
            ' ControllerAddress, which also decides which kind of site is listed.
            If TypeOf m_objController Is CoreFramework.BController Then
                txtAddress.Text = m_objController.LocalID
                txtControllername.Text = m_objController.FullName
            Else
                txtAddress.Text = m_objController.ControllerAddress
                txtControllername.Text = m_objController.FullName
                blnIsACCController = True
            End If

            'Populate Address and site comboboxes
            Dim objNewSiteList As New List(Of CoreFramework.SiteBase)
            ' Only sites of the controller's own kind are listed, and the current site is among
            ' them.
            For Each d_objSite As CoreFramework.SiteBase In m_objController.Site.System.SystemSites
                If blnIsACCController Then
                    If TypeOf d_objSite Is CoreFramework.SiteACC Then
                        objNewSiteList.Add(d_objSite)
                    End If
                Else
                    If TypeOf d_objSite Is CoreFramework.SiteConventional Then
                        objNewSiteList.Add(d_objSite)
                    End If
                End If
            Next
            cboSites.Items.Clear()
            cboSites.ValueMember = "FullName"
            cboSites.DisplayMember = "FullName"
            cboSites.DataSource = objNewSiteList
            ' Preselects the current site by its display text.
            cboSites.Text = m_objController.Site.FullName
        Catch objException As Exception
            Me.m_objExceptionHandler.HandleException(objException, True)
        End Try

    End Sub

    Private Sub Ok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try

            'Determine ParentSite change
            If m_objParentSite IsNot Nothing Then
                ' Runs only when a different, validated site was chosen; otherwise OK just closes.
                ChangeControllerParentSite()
            End If

            'Close Form
            Me.Close()
        Catch objException As Exception
            Me.m_objExceptionHandler.HandleException(objException, True)
        End Try
    End Sub

    'Check that the selected object is in fact a SiteBase
    Private Sub ParentSite_MouseDown(ByVal sender As System.Object, ByVal e As MouseEventArgs) Handles cboSites.MouseDown
        Try
            ' MouseDown fires before the list drops down, so SelectedItem is still the site chosen
            ' before this change and is kept to revert to.
            If cboSites.SelectedItem IsNot Nothing AndAlso TypeOf cboSites.SelectedItem Is CoreFramework.SiteBase Then
                m_objInitialParentSite = CType(cboSites.SelectedItem, CoreFramework.SiteBase)
            End If
        Catch objException As Exception
            Me.m_objExceptionHandler.HandleException(objException, True)
        End Try
    End Sub

    'Validate New Site
    Private Sub ParentSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSites.SelectionChangeCommitted
        Try
            Dim objNewSite As CoreFramework.SiteBase = CType(cboSites.SelectedItem, CoreFramework.SiteBase)
            ' Going back to the controller's current site means no move.
            If objNewSite Is m_objController.Site Then
                m_objParentSite = Nothing
                Exit Sub
            End If
            ' Picking the same site that was selected at MouseDown needs no duplicate check.
            If m_objInitialParentSite Is objNewSite Then Exit Sub

            If TypeOf objNewSite Is CoreFramework.SiteACC Then
                For Each d_objController As CoreFramework.ControllerBase In objNewSite.SiteControllers
                    ' In an ACC site every controller is cast to ACCController, and a clash is a
                    ' matching ControllerAddress.
                    If CType(d_objController, CoreFramework.ACCController).ControllerAddress = m_objController.ControllerAddress Then
                        'Problem! Duplicate!
                        MessageBox.Show(GenericCommManager.I18n.GetString("FRMC_UNABLET_1763"), GenericCommManager.I18n.GetString("FRMC_SITECHA_1764"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ' Puts the selection back, and m_objParentSite keeps its last valid value,
                        ' so OK never moves to the rejected site.
                        cboSites.SelectedIndex = cboSites.Items.IndexOf(m_objInitialParentSite)
                        Exit Sub
                    End If
                Next
            Else
                For Each d_objController As CoreFramework.ControllerBase In objNewSite.SiteControllers
                    ' NullEntry controllers are ignored here, so a placeholder sharing the LocalID
                    ' does not block the move.
                    If CType(d_objController, CoreFramework.BController).LocalID = m_objController.LocalID _
                    AndAlso d_objController.ControllerType <> IMMSEnums.ControllerType_e.NullEntry Then
                        'Problem! Duplicate!
                        MessageBox.Show(GenericCommManager.I18n.GetString("FRMC_UNABLET_1765"), GenericCommManager.I18n.GetString("FRMC_SITECHA_1764"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        cboSites.SelectedIndex = cboSites.Items.IndexOf(m_objInitialParentSite)
                        Exit Sub
                    End If
                Next
            End If
            ' Set only after the duplicate check passes; OK acts on this value alone.
            m_objParentSite = objNewSite
        Catch objException As Exception
            Me.m_objExceptionHandler.HandleException(objException, True)
        End Try
    End Sub

    'Change Controller's ParentSite to the newly selected one
    Private m_objInitialParentSite As CoreFramework.SiteBase
    Private m_objParentSite As CoreFramework.SiteBase
    Private Sub ChangeControllerParentSite()
        Try

            If m_objParentSite Is Nothing Then Exit Sub

            ' Captured before the controller is repointed, because after the Site assignment below
            ' m_objController.Site already returns the new site and the old list could no longer
            ' be reached.
            Dim objOriginalParentSite As CoreFramework.SiteBase = m_objController.Site

            If TypeOf m_objController Is CoreFramework.BController Then
                If m_objController.LocalID = 1 Then
                    'LocalID #1 was used to generate a new controller.
                    'check if dummy controller.. if so, remove
                    If m_objParentSite.SiteControllers.Count > 0 _
                    AndAlso m_objParentSite.SiteControllers(0).ControllerType = IMMSEnums.ControllerType_e.NullEntry Then
                        ' Only the first entry of the new site is checked for a NullEntry
                        ' placeholder, and it is removed before the real controller is added.
                        m_objParentSite.SiteControllers.Remove((m_objParentSite.SiteControllers(0)))
                    End If
                    ' The order is add to the new site, repoint Site, then remove from the old
                    ' site. Each step has its own Try; a failed add is reported and stops the move,
                    ' while a later failure is reported and the remaining steps still run.
                    Try
                        'add controller to the new site
                        m_objParentSite.SiteControllers.Add(m_objController)
                    Catch objException As Exception
                        m_objExceptionHandler.HandleException(objException, True)
                        Exit Sub
                    End Try

                    'change its site pointer to the new site
                    Try
                        m_objController.Site = m_objParentSite
                    Catch objException As Exception
                        m_objExceptionHandler.HandleException(objException, True)
                    End Try

                    'now remove it from the old site
                    Try
                        ' SilentRemove takes the controller out of the old site's list once the
                        ' new site already holds it.
                        objOriginalParentSite.SiteControllers.SilentRemove(m_objController)
                    Catch objException As Exception
                        m_objExceptionHandler.HandleException(objException, True)
                    End Try

                Else

                    Try
                        'add controller to the new site
                        m_objParentSite.SiteControllers.Add(m_objController)
                    Catch objException As Exception
                        m_objExceptionHandler.HandleException(objException, True)
                        Exit Sub
                    End Try

                    'change its site pointer to the new site
                    Try
                        m_objController.Site = m_objParentSite
                    Catch objException As Exception
                        m_objExceptionHandler.HandleException(objException, True)
                    End Try

                    'now remove it from the old site
                    Try
                        objOriginalParentSite.SiteControllers.SilentRemove(m_objController)
                    Catch objException As Exception
                        m_objExceptionHandler.HandleException(objException, True)
                    End Try
                End If

            Else

                Try
                    'add controller to the new site
                    m_objParentSite.SiteControllers.Add(m_objController)
                Catch objException As Exception
                    m_objExceptionHandler.HandleException(objException, True)
                    Exit Sub
                End Try

                'change its site pointer to the new site
                Try
                    m_objController.Site = m_objParentSite
                Catch objException As Exception
                    m_objExceptionHandler.HandleException(objException, True)
                    m_objParentSite.SiteControllers.SilentRemove(m_objController)
                    Exit Sub
                End Try
                'now remove it from the old site
                Try
                    objOriginalParentSite.SiteControllers.SilentRemove(m_objController)
                Catch objException As Exception
                    m_objExceptionHandler.HandleException(objException, True)
                End Try

            End If

            ' A conventional site left with no controllers of its own gets the placeholder a new
            ' conventional site has (SiteControllerBuilder.CreateDefaultController), written at the next save.
            If TypeOf objOriginalParentSite Is CoreFramework.SiteConventional AndAlso objOriginalParentSite.SiteControllers.Count = 0 Then
                Dim objPlaceholder As New CoreFramework.BController(IMMSEnums.ControllerType_e.NullEntry)
                objPlaceholder.CreateEmptySensors()
                objPlaceholder.Site = objOriginalParentSite
                objPlaceholder.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Added
                objPlaceholder.LocalID = 1
                objPlaceholder.ControllerName = GenericCommManager.I18n.GetString("SYST_CONTROL_2213") + " 01"
                objPlaceholder.SeasonAdjust = 100
                objPlaceholder.PowerState = True
                objOriginalParentSite.SiteControllers.Add(objPlaceholder)
            End If

            ' Marked Modified and flagged for refresh even when one of the steps above reported an
            ' exception, since not every inner handler stops this method.
            m_objController.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            Me.RefreshTreeView = True
        Catch objException As Exception
            Me.m_objExceptionHandler.HandleException(objException, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch objException As Exception
            Me.m_objExceptionHandler.HandleException(objException, True)
        End Try
    End Sub
End Class
