' Collects the name and designation for a new map in a dialog and returns them through
' NewMapParams. The constructor sets default captions and a Submap designation and hides the
' designation combo. On Load, the combo is filled from the MapDesignation enum and preselected
' from the system's selected object. Assigning SystemReference also retranslates the captions
' through TranslateMapItem. The typed name is checked in Validating (valid file name, no existing
' .smp file) and stored in Validated. OK marks the parameters Initialized only when a name was
' stored, so callers should set SystemReference before showing the dialog and check Initialized
' afterwards.
Option Compare Text

Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports System.IO
Imports IMSCore.CoreFramework.ControllerSpace
Imports IMSCore.CoreFramework
Imports L337Toolkit
Imports GenericCommManager

Public Class frmNewMap

    Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation

    ''' <summary>
    ''' Sets the button captions from the general I18n resources. Once a system is attached,
    ''' I18nMapObjects overwrites them with map-specific translations.
    ''' </summary>
    Private Sub I18nApplication()
        Try
            Me.btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
            Me.btnOK.Text = I18n.GetString("FRMA_OK_150")
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Shared by every handler in the form, which all route unexpected exceptions here instead of
    ''' letting them escape the UI event.
    ''' </summary>
    Private m_UnexpectedExceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmNewMap")
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            ' Captions are set before the parameters object exists. Every other handler writes
            ' into m_NewMapParams, so it must be created here before any event can fire.
            Me.I18nApplication()
            Me.m_NewMapParams = New NewMapParams
            Me.m_NewMapParams.MapDesignation = MapDesignation.Submap 'By default this is the value just like controller version

            UltraComboEditorMapDesignation.DisplayMember = "DisplayMember"
            UltraComboEditorMapDesignation.ValueMember = "Value"
            UltraComboEditorMapDesignation.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
            ' With the combo hidden, the user cannot commit a selection, so MapDesignation keeps
            ' the Submap default set above unless a caller replaces NewMapParams.
            UltraComboEditorMapDesignation.Visible = False

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            ' Len returns 0 for Nothing as well as for an empty string. If no name was ever
            ' validated, the dialog still returns OK, but Initialized stays False.
            If Len(Me.m_NewMapParams.Name) > 0 Then
                Me.m_NewMapParams.Initialized = True
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private m_SystemReference As IMMSSystem
    Private m_NewMapParams As NewMapParams

    Public Property SystemReference() As IMMSSystem
        Get
            Return Me.m_SystemReference
        End Get
        Set(ByVal value As IMMSSystem)
            ' Setting a non-null system immediately retranslates the captions. Assigning Nothing
            ' leaves the current captions in place.
            Me.m_SystemReference = value
            If value IsNot Nothing Then
                Me.I18nMapObjects()
            End If
        End Set
    End Property
    Public Property NewMapParams() As NewMapParams
        Get
            Return Me.m_NewMapParams
        End Get
        Set(ByVal value As NewMapParams)
            Me.m_NewMapParams = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the designation list and attaches the given system. Only the combo's selected item
    ''' is chosen here; m_NewMapParams.MapDesignation changes only in the SelectionChangeCommitted
    ''' handler.
    ''' </summary>
    Private Sub LoadMapDesignationList(ByVal _mIMMSSystem As IMMSSystem)

        Try
            Me.UltraComboEditorMapDesignation.Items.Clear()
            Dim mapDesignationList As List(Of MapDesignationWrapper) = New List(Of MapDesignationWrapper)
            ' Enum.GetValues returns the members in ascending order of their underlying values,
            ' and one wrapper is added per member. The combo therefore lists every designation
            ' exactly once.
            Dim mapDesignateArray As MapDesignation() = CType(System.Enum.GetValues(GetType(MapDesignation)), MapDesignation())
            For Each mapDesig As MapDesignation In mapDesignateArray
                Dim cmdw As MapDesignationWrapper = New MapDesignationWrapper(mapDesig)
                mapDesignationList.Add(cmdw)
            Next
            Me.UltraComboEditorMapDesignation.DataSource = mapDesignationList

            'Attach the System
            SystemReference = _mIMMSSystem

            'Get the list of Sites
            Dim Sites As New List(Of SiteBase)
            ' The system must already be attached at this point, because SystemSites is read from
            ' it directly. A missing system raises an exception, which the handler below catches.
            For Each S As SiteBase In SystemReference.SystemSites
                Sites.Add(S)
            Next

            'Now I have to find the current selected item

            If Not Me.SystemReference Is Nothing Then
                If Not Me.SystemReference.SelectedObject Is Nothing Then
                    ' The selection follows this mapping: a selected system chooses Global, a
                    ' selected site or controller chooses Submap, and no selection (the Else
                    ' branch) also chooses Global. The loops do not stop early, so the last
                    ' matching item wins.
                    If TypeOf Me.SystemReference.SelectedObject Is IMMSSystem Then
                        For Each vIt As Infragistics.Win.ValueListItem In Me.UltraComboEditorMapDesignation.Items
                            If TypeOf vIt.ListObject Is MapDesignationWrapper Then
                                If CType(vIt.ListObject, MapDesignationWrapper).Value = MapDesignation.Global Then
                                    Me.UltraComboEditorMapDesignation.SelectedItem = vIt
                                End If
                            End If
                        Next
                    ElseIf TypeOf Me.SystemReference.SelectedObject Is SiteBase Then
                        For Each vIt As Infragistics.Win.ValueListItem In Me.UltraComboEditorMapDesignation.Items
                            If TypeOf vIt.ListObject Is MapDesignationWrapper Then
                                If CType(vIt.ListObject, MapDesignationWrapper).Value = MapDesignation.Submap Then
                                    Me.UltraComboEditorMapDesignation.SelectedItem = vIt
                                End If
                            End If
                        Next

                    ElseIf TypeOf Me.SystemReference.SelectedObject Is ControllerBase Then
                        For Each vIt As Infragistics.Win.ValueListItem In Me.UltraComboEditorMapDesignation.Items
                            If TypeOf vIt.ListObject Is MapDesignationWrapper Then
                                If CType(vIt.ListObject, MapDesignationWrapper).Value = MapDesignation.Submap Then
                                    Me.UltraComboEditorMapDesignation.SelectedItem = vIt
                                End If
                            End If
                        Next
                    End If
                Else
                    'Default to the System level
                    For Each vIt As Infragistics.Win.ValueListItem In Me.UltraComboEditorMapDesignation.Items
                        If TypeOf vIt.ListObject Is MapDesignationWrapper Then
                            If CType(vIt.ListObject, MapDesignationWrapper).Value = MapDesignation.Global Then
                                Me.UltraComboEditorMapDesignation.SelectedItem = vIt
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Validated runs only after Validating has not cancelled. Name therefore receives either an
    ''' empty string or text that passed the file-name and duplicate checks.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Try
            Dim mText As String = TextBox1.Text
            Me.m_NewMapParams.Name = mText
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Function IsDuplicateName(ByVal MapName As String) As Boolean
        Try
            ' For a name such as Plan1, the path becomes the common data folder, then \Data\Maps\,
            ' the active database name, and finally \Plan1.smp. If building the path throws, the
            ' function returns its default, False, after the handler runs.
            Dim fullPath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & ApplicationFeaturesManager.ActiveDatabase & "\" & MapName & ".smp"
            IsDuplicateName = File.Exists(fullPath)
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' The checks run in a fixed order: an empty name is accepted, then an invalid file name is
    ''' rejected, then a name whose .smp file already exists is rejected. Setting e.Cancel to True
    ''' keeps focus in the text box, so the user must correct the entry.
    ''' </summary>
    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox1.Validating
        Try
            If Len(TextBox1.Text) = 0 Then
                e.Cancel = False
                Exit Sub
            End If

            'Bug 1693
            If Not IsValidFileNameOrPath(TextBox1.Text) Then
                MessageBox.Show("Invalid file name entered!", "New Map Name", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
                Exit Sub

            End If

            e.Cancel = False
            If IsDuplicateName(TextBox1.Text) Then
                MessageBox.Show("Map name already exists. Please enter a new name.", "New Map Name", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
                Exit Sub
            End If
            e.Cancel = False
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub UltraComboEditorMapDesignation_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraComboEditorMapDesignation.SelectionChangeCommitted
        Try
            Dim item As Object = UltraComboEditorMapDesignation.SelectedItem

            ' Guards against a missing selection or a foreign list object before reading the
            ' wrapper's Value.
            If item IsNot Nothing AndAlso TypeOf item Is Infragistics.Win.ValueListItem Then
                Dim vli As Infragistics.Win.ValueListItem = CType(item, Infragistics.Win.ValueListItem)

                If Not vli.ListObject Is Nothing Then
                    If TypeOf vli.ListObject Is MapDesignationWrapper Then


                        Me.m_NewMapParams.MapDesignation = CType(vli.ListObject, MapDesignationWrapper).Value
                    End If
                End If
            End If

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub UltraComboEditor1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' On a modally shown form, setting DialogResult ends the dialog without an explicit
            ' Close. NewMapParams keeps whatever was validated, but the caller sees Cancel.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)

        End Try
    End Sub

    Private Sub NewMapForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Passing the current SystemReference back in reassigns the same system. This runs the
            ' translation again and then fills and preselects the combo.
            Me.LoadMapDesignationList(Me.SystemReference)

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#Region " Core Translation Dictionary Method and Property "

    ''' <summary>
    ''' Called from the SystemReference setter. Any key the system cannot supply is shown as the key
    ''' itself, through TranslateMapItem.
    ''' </summary>
    Private Sub I18nMapObjects()

        Try

            'Translate all the labels buttons and menu item text
            Me.Text = Me.TranslateMapItem("SMGP_NEWMAP_107")
            Me.btnOK.Text = Me.TranslateMapItem("SMGP_OK_128")
            Me.btnCancel.Text = Me.TranslateMapItem("SMGP_CAN_129")
            Me.lblMapDesignation.Text = Me.TranslateMapItem("MPROP_DESIG_193")
            Me.lblMapName.Text = Me.TranslateMapItem("SMAP_NAME_164")

        Catch ex As Exception
            Me.m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Delegates to the attached system's translation. With no system attached, the key comes back
    ''' unchanged, so SMGP_OK_128 is shown as SMGP_OK_128. Any exception yields an empty caption
    ''' instead.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation.TranslateMapItem
        Try
            If Not Me.SystemReference Is Nothing AndAlso TypeOf (Me.SystemReference) Is IMMSSystem Then
                Return CType(CType(Me.SystemReference, IMMSSystem), IMMSSystem).TranslateMapItem(key)
            Else
                Return key
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

#End Region


End Class
