' Case-insensitive text comparison (Option Compare Text) applies throughout this control. The
' control keeps the currently selected system device and the last selected site. It also builds a
' list of rows to show on the home screen. For a system, SetColumnToDisplay adds one row per site,
' with the site's full name and a localized type label. Any exception in the setter or the row
' builder goes to one shared handler instead of reaching the caller.
Option Compare Text
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinGrid
Imports IMSCore
Imports IMSCore.IMMSEnums
Imports IMSCore.CoreFramework
Imports GenericCommManager
Public Class ctlHomeScreenGrid

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Shared by the SelectedObject setter and SetColumnToDisplay, and called with True in both
    ''' places.
    ''' </summary>
    Dim _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlHomeScreen")

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region
#Region "Events"

    ' event popup a menu for selected device
    Public Event GeneratePopMenu(ByVal newSelect As IMMSEnums.IMMSCommandType_e _
                                   , ByVal cmd As CoreFramework.CommanderTreenode _
                                   , ByVal pt As Point _
                                   , ByVal mt As IMMSEnums.MenuType_e)

    Public Event DoubleclickDisplay(ByVal type As IMMSEnums.IMMSCommandType_e, ByVal comd As CommanderTreenode)

    Public Event EnterRetrievalMode(ByVal sender As Object)

    Public Event SelectionChanged(ByVal sender As Object, ByVal selObj As GenericCommManager.mdlDeclarations.ISystemDevice)
#End Region

#Region "Variables"

    Private WithEvents _systemObject As IMMSSystem

    Private _siteObject As SiteBase

    Private _commanderObject As CommanderTreenode

    Private _selectedType As IMMSEnums.IMMSCommandType_e


    Private _systemDevice As GenericCommManager.mdlDeclarations.ISystemDevice

    ''' <summary>
    ''' Rows are only ever appended, so calling SetColumnToDisplay twice for the same system lists
    ''' each site twice.
    ''' </summary>
    Private _homeScreenDisplayedItems As New HomeScreenDisplayedItems()


#End Region

#Region "Properties"

    Public Property SelectedObject() As GenericCommManager.mdlDeclarations.ISystemDevice
        Get

            Return _systemDevice

        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.ISystemDevice)

            ' The value is stored before the Try block, so the getter returns the new value even
            ' if a later step throws.
            _systemDevice = value

            Try

                If value IsNot Nothing Then


                    If TypeOf value Is SiteBase Then
                        ' Only a SiteBase updates the site; assigning a system or Nothing leaves
                        ' the previous site in place.
                        _siteObject = value

                    End If
                    If TypeOf value Is IMMSSystem Then
                    ElseIf TypeOf value Is SiteBase Then


                    End If


                End If

            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try

        End Set
    End Property

    Private Sub SetColumnToDisplay(ByVal systemDevice As GenericCommManager.mdlDeclarations.ISystemDevice)

        Try
            If systemDevice IsNot Nothing Then
                If TypeOf systemDevice Is IMMSSystem Then

                    For Each item As SiteBase In DirectCast(systemDevice, IMMSSystem).SystemSites
                        Dim itemToDisplay As New HomeScreenDisplayedItem

                        itemToDisplay.Name = item.FullName
                        ' IIf evaluates both GetString calls and returns Object, hence the CStr. A
                        ' SiteConventional gets the CTLH_TRADITI_1501 text, and any other site
                        ' gets FRMA_ACCSITE_853.
                        itemToDisplay.Type = CStr(IIf(TypeOf item Is SiteConventional, _
                                                 I18n.GetString("CTLH_TRADITI_1501"), _
                                                I18n.GetString("FRMA_ACCSITE_853")))
                        _homeScreenDisplayedItems.Add(itemToDisplay)

                    Next


                ElseIf TypeOf systemDevice Is SiteBase Then

                End If


            End If

        Catch ex As Exception
            ' If one site fails partway through, the loop stops, but rows already added stay in
            ' the list.
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region "Event Handlers"


#End Region
End Class
