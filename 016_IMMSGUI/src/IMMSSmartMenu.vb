Imports DraraRen
Imports IMSCore.CoreFramework
Imports IMSCore
Imports IMSCore.IMMSEnums
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager
Imports L337Toolkit

''' <summary>
''' Builds and shows a WinForms context menu of commands for the node selected in a commander tree,
''' and raises PublishMenuCommand when the user picks a command. Setting CommanderNode clears the
''' old menu and rebuilds it from the node's item type: system, site or controller. Callers can also
''' call GenerateMenuItems directly for the alarm or report menus. Each builder asks ComDisabled
''' whether the device's communication settings are usable and, if not, adds an explanatory text
''' item instead of the device commands. Clicks go through CommandMenuClickHandler, which blocks
''' write-type commands for read-only users before publishing.
''' </summary>
Public Class IMMSSmartMenu

#Region "Members/Properties"

    ''' <summary>
    ''' The one menu that every rebuild clears and refills, and that DisplayMenu shows.
    ''' </summary>
    Private _smartMenu As ContextMenu
    ''' <summary>
    ''' Font used both to measure and to draw owner-drawn items, so their sizes match the text that
    ''' is painted.
    ''' </summary>
    Private _smartMenuFont As Font
    ''' <summary>
    ''' Node the menu is built for. Every builder reads its IMMSItem, so builders must not run while
    ''' this is Nothing.
    ''' </summary>
    Private _catenode As CommanderTreenode
    ''' <summary>
    ''' One handler instance, tagged with this class's name, receives every exception caught in this
    ''' class except those inside ComDisabled and the brush cleanup in DrawItemHandler.
    ''' </summary>
    Private ReadOnlyHandler As New UnexpectedExceptionHandler("IMMSSmartMenu")

    ''' <summary>
    ''' Only stored and returned in the code shown here.
    ''' </summary>
    Private mvarLoginManager As LoginMGR
    ''' <summary>
    ''' When True, the builders leave out the add-site, add and delete entries. It is read only
    ''' while a menu is being built.
    ''' </summary>
    Private _homeMode As Boolean

    ''' <summary>
    ''' Used for some menu commands
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum ComDisabledEnum_e

        ''' <summary>
        ''' ComOK is the only result that lets the builders add device commands. Every other value
        ''' selects a text-only notice item.
        ''' </summary>
        ComOK
        ''' <summary>
        ''' Returned only for an ACCController whose ControllerAddress lies outside 1 to 999.
        ''' </summary>
        InvalidAddress
        InvalidPhoneNumber
        InvalidObject
        ComPortNotSet
        IPAddressNotSet
        IPPortNotSet

    End Enum

#Region "Properties"

    ''' <summary>
    ''' No code in this class reads this value.
    ''' </summary>
    Public Property LoginManager() As LoginMGR
        Get
            Return mvarLoginManager
        End Get
        Set(ByVal Value As LoginMGR)
            mvarLoginManager = Value
        End Set
    End Property


    ''' <summary>
    ''' Changing this does not alter a menu that is already built. It takes effect at the next
    ''' GenerateMenuItems call.
    ''' </summary>
    Public Property HomeMode() As Boolean
        Get
            Return _homeMode
        End Get

        Set(value As Boolean)
            _homeMode = value
        End Set
    End Property


    ''' <summary>
    ''' Assigning a node always rebuilds the menu as an IMMSItem menu. An alarm or report menu must
    ''' therefore be requested after the node is set, or it is replaced.
    ''' </summary>
    Public Property CommanderNode() As CommanderTreenode
        Get
            Return _catenode
        End Get

        Set(ByVal Value As CommanderTreenode)
            If _catenode IsNot Nothing Then _catenode = Nothing
            _catenode = Value
            ' Setting the node to Nothing still runs the rebuild, which empties the menu and then
            ' exits at the null check.
            GenerateMenuItems(MenuType_e.IMMSItem)
        End Set
    End Property

#End Region

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The menu stays empty until a CommanderNode is assigned or GenerateMenuItems is called.
    ''' </summary>
    Public Sub New(ByVal ft As Font)
        _smartMenu = New ContextMenu()
        _smartMenuFont = ft
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Carries the IMMSCommand attached to the clicked item. Subscribers perform the action, since
    ''' this class only builds and forwards commands.
    ''' </summary>
    Public Event PublishMenuCommand(ByVal cmd As IMMSCommand)


#Region "Support functions next release?"

    ''' <summary>
    ''' Friend access lets other code in the assembly replace the menu instance that
    ''' GenerateMenuItems fills and DisplayMenu shows.
    ''' </summary>
    Friend Property Menu() As ContextMenu
        Get
            Return _smartMenu
        End Get
        Set(ByVal Value As ContextMenu)
            If _smartMenu IsNot Nothing Then _smartMenu = Nothing
            _smartMenu = Value
        End Set
    End Property


    ''' <summary>
    ''' Genrates the menu command items based upon the current manage mode.
    ''' </summary>
    ''' <param name="mt"></param>
    ''' <remarks>Command source (caller)</remarks>
    Public Sub GenerateMenuItems(ByVal mt As MenuType_e, Optional ByVal sourceObj As Object = Nothing)
        ' Clears the current menu, then fills it with the item list for the requested menu type.
        ' sourceObj is used only by the alarm menu.
        Try
            'clear the old menu
            Dim oldItems(Menu.MenuItems.Count - 1) As MenuItem
            ' The items are copied into an array before Clear, so they can still be disposed after
            ' the collection lets go of them. With no items the array has length zero and the loop
            ' does nothing.
            Menu.MenuItems.CopyTo(oldItems, 0)
            Menu.MenuItems.Clear()
            ' Bitmaps come from the builders, which convert each embedded icon separately, so each
            ' item's bitmap is released here on the next rebuild.
            For Each oldItem As MenuItem In oldItems
                If TypeOf oldItem Is ExtendedMenuItem AndAlso DirectCast(oldItem, ExtendedMenuItem).Bitmap IsNot Nothing Then
                    DirectCast(oldItem, ExtendedMenuItem).Bitmap.Dispose()
                End If
                oldItem.Dispose()
            Next
            ' This check comes after the clear, so a Nothing node leaves an empty menu rather than
            ' stale commands.
            If CommanderNode Is Nothing Then
                Exit Sub
            End If

            ' Case names come from MenuType_e. Any other value leaves the menu empty.
            Select Case mt   ' The MenuType.

                Case MenuType_e.SiteOrControllerAlarm

                    For Each _item As ExtendedMenuItem In GetAlarmMenuItems(sourceObj)
                        Menu.MenuItems.Add(_item)
                    Next

                Case MenuType_e.IMMSItem


                    ' An IMMSType other than System, Site or Controller adds nothing, giving an
                    ' empty menu.
                    Select Case _catenode.IMMSItem.IMMSType

                        Case IMMSCommandType_e.System

                            For Each _item As ExtendedMenuItem In GetSystemMenuItems()
                                Menu.MenuItems.Add(_item)
                            Next

                        Case IMMSCommandType_e.Site

                            For Each _item As ExtendedMenuItem In GetSiteMenuItems()
                                Menu.MenuItems.Add(_item)
                            Next

                        Case IMMSCommandType_e.Controller

                            For Each _item As ExtendedMenuItem In GetControllerMenuItems()
                                Menu.MenuItems.Add(_item)
                            Next

                    End Select

                Case MenuType_e.RequestReport

                    For Each _item As ExtendedMenuItem In GetReportMenuItems()
                        Menu.MenuItems.Add(_item)
                    Next

            End Select

        Catch ex As Exception
            ' An exception partway through leaves the items added so far in the menu.
            ReadOnlyHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Sizes owner-drawn items only, which are those that got an icon. The extra width leaves room
    ''' for the icon column that DrawItemHandler paints before the text.
    ''' </summary>
    Private Sub MeasureItemHandler(sender As Object, e As MeasureItemEventArgs)
        Try
            If TypeOf sender Is MenuItem Then
                Dim mi As MenuItem = DirectCast(sender, MenuItem)
                Dim s As SizeF = e.Graphics.MeasureString(mi.Text, _smartMenuFont)
                ' For example, text measured at 60 by 14 gives an item 90 wide and 18 high: 4
                ' extra pixels of height and 30 of width.
                e.ItemHeight = CInt(s.Height + 4)
                e.ItemWidth = CInt(s.Width + 30)
            End If
        Catch ex As Exception
            ReadOnlyHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "Menu Command Item List"

    ''' <summary>
    ''' list of menu Command Items for a command menu
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetSystemMenuItems() As ICollection

        ' Builds the menu for a System node: overview and alarms, add-site when not in home mode,
        ' then either the system-wide device commands or a notice, and always Configuration last.
        Dim result As ICollection
        Dim s As New ArrayList
        Dim tmpCmd As IMMSCommand
        Dim i As ExtendedMenuItem

        Try

            tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.Overview, I18n.GetString("GUIS_OVERVIE_1990"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.Alarms, I18n.GetString("TOOL_ALARMS_1125"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            i = New ExtendedMenuItem("-")
            s.Add(i)

            ' Home mode hides add-site together with its trailing separator, so no empty group
            ' appears.
            If Not HomeMode Then
                tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.AddSite, I18n.GetString("FRMA_ADDSITE_860"))
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

                i = New ExtendedMenuItem("-")
                s.Add(i)
            End If

            ' ComDisabled returns ComOK for any IMMSSystem, so for such items the notice branch is
            ' taken only when the check throws.
            If ComDisabled(CommanderNode.IMMSItem) = ComDisabledEnum_e.ComOK Then

                tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.SystemSetDateTime, I18n.GetString("GUIS_SETSYST_2101"))
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

                tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.SystemSeasonAdjust, I18n.GetString("GUIS_SETSYST_2102"))
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

                tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.RainOff, I18n.GetString("GUIS_SETSYST_2103"))
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

                i = New ExtendedMenuItem("-")
                s.Add(i)

                tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.SystemOnOff, I18n.GetString("GUIS_SETSYST_2104"))
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

                tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.SystemStopStations, I18n.GetString("GUIS_STOPSTA_2105"))
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

                tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.SystemSynchronize, I18n.GetString("FRMA_SYNCHRO_285"))
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)

                ' The icon is looked up each time the menu is built, so each owner-drawn item gets
                ' its own bitmap, which GenerateMenuItems disposes later.
                Dim bit As Object = GetEmbeddedImageResource("Sync", ImageResType_e.Icon)
                If bit IsNot Nothing Then


                    AddHandler i.DrawItem, AddressOf DrawItemHandler
                    AddHandler i.MeasureItem, AddressOf MeasureItemHandler


                    ' DrawItemHandler draws a Bitmap, so an Icon result is converted first. The
                    ' CType below throws for any other image type, and the outer Catch handles it.
                    If TypeOf bit Is Icon Then
                        bit = DirectCast(bit, Icon).ToBitmap()
                    End If
                    i.Bitmap = CType(bit, Bitmap)

                    ' Owner drawing is switched on only when an image exists. Otherwise the item
                    ' keeps default system drawing, and its attached handlers never fire.
                    i.OwnerDraw = True
                Else
                    i.OwnerDraw = False
                End If
                s.Add(i)

            Else

                ' Built with text only and no click handler, so selecting it does nothing.
                i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1103"))
                s.Add(i)

            End If

            i = New ExtendedMenuItem("-")
            s.Add(i)

            tmpCmd = New IMMSCommand(IMMSCommandType_e.System, IMMSMenuCommand_e.Configuration, I18n.GetString("GUIS_CONFIGU_2047"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            ' The list is returned as an array. GenerateMenuItems adds the items to the menu in
            ' this order.
            result = s.ToArray()

        Catch ex As Exception
            ReadOnlyHandler.HandleException(ex, True)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Paints an owner-drawn item: a background that depends on selection, a 16 by 16 icon at the
    ''' left, then the text shifted right to clear the icon.
    ''' </summary>
    Private Sub DrawItemHandler(ByVal Sender As Object, ByVal e As DrawItemEventArgs)

        Dim brushText As Brush = Nothing
        Dim backgroundBrush As SolidBrush = Nothing
        Dim foreBrush As SolidBrush = Nothing

        Try
            Dim g As Graphics = e.Graphics
            Dim mi As ExtendedMenuItem = DirectCast(Sender, ExtendedMenuItem)
            ' A separate copy of the item bounds, used for the background fill and the icon
            ' position.
            Dim rc As New Rectangle(e.Bounds.Location.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)

            If foreBrush Is Nothing Then
                foreBrush = New SolidBrush(e.ForeColor)
            ElseIf Not foreBrush.Color.Equals(e.ForeColor) Then
                foreBrush.Dispose()
                foreBrush = New SolidBrush(e.ForeColor)
            End If

            ' The selected item gets a LightSteelBlue fill with the system highlight text colour.
            ' Unselected items get the control colour with the item's own fore colour.
            If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                brushText = SystemBrushes.HighlightText
                backgroundBrush = New SolidBrush(Color.LightSteelBlue)
            Else
                backgroundBrush = New SolidBrush(SystemColors.Control)
                brushText = foreBrush
            End If
            ' The standard background is drawn first and then fully covered by the custom fill
            ' over the same bounds.
            e.DrawBackground()
            e.Graphics.FillRectangle(backgroundBrush, rc)
            If (TypeOf Sender Is ExtendedMenuItem) AndAlso Not DirectCast(Sender, ExtendedMenuItem).Bitmap Is Nothing Then
                ' The icon sits 5 pixels in from the left edge and 1 pixel above the top of the
                ' bounds, scaled to 16 by 16 whatever its original size.
                g.DrawImage(DirectCast(Sender, ExtendedMenuItem).Bitmap, rc.X + 5, rc.Y - 1, 16, 16)
            End If

            ' The 28-pixel offset places the text after the 5-pixel margin and the 16-pixel icon.
            e.Graphics.DrawString(mi.Text, _smartMenuFont, brushText, e.Bounds.X + 28, e.Bounds.Y + 2)

        Catch ex As Exception
            ReadOnlyHandler.HandleException(ex, True)
        Finally
            ' Cleanup runs even if painting throws. Errors during cleanup are ignored, and the
            ' shared system HighlightText brush is never disposed.
            Try
                If backgroundBrush IsNot Nothing Then backgroundBrush.Dispose()
                If foreBrush IsNot Nothing Then foreBrush.Dispose()
                If brushText IsNot Nothing AndAlso brushText IsNot SystemBrushes.HighlightText Then brushText.Dispose()
            Catch ex As Exception
            End Try
        End Try

    End Sub


    ''' <summary>
    ''' list of menu Command Items for a Site
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetSiteMenuItems() As ICollection

        ' Builds the menu for a Site node. The device command set depends on whether the site is a
        ' SiteACC or a SiteConventional, and each has its own notices for failed communication
        ' checks. Other site types get only the overview, alarms, admin and Configuration entries.
        Dim result As ICollection
        Dim s As New ArrayList
        Dim tmpCmd As IMMSCommand
        Dim i, _submenuAddController As ExtendedMenuItem

        Dim _comEnable As ComDisabledEnum_e

        Try
            tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.Overview, I18n.GetString("GUIS_OVERVIE_1990"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.Alarms, I18n.GetString("TOOL_ALARMS_1125"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            i = New ExtendedMenuItem("-")
            s.Add(i)

            If Not HomeMode Then
                ' Add and delete entries need both non-home mode and the Developer user type.
                If (ApplicationFeaturesManager.UserType = EnumUserType.Developer) Then
                    ' This header has no command or click handler. Its two children publish
                    ' AddSite and AddController.
                    _submenuAddController = New ExtendedMenuItem(I18n.GetString("TEST_ADD_229"))


                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.AddSite, I18n.GetString("FRMA_ADDSITE_860"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    _submenuAddController.MenuItems.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.AddController, I18n.GetString("FRMA_ADDCONT_861"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    _submenuAddController.MenuItems.Add(i)

                    s.Add(_submenuAddController)


                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.DeleteSite, I18n.GetString("GUIS_DELETES_2106"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)


                    i = New ExtendedMenuItem("-")
                    s.Add(i)
                End If
            End If

            ' A SiteACC site tests its own communication settings through the SiteBase path of
            ' ComDisabled.
            If TypeOf CommanderNode.IMMSItem Is SiteACC Then
                _comEnable = ComDisabled(CommanderNode.IMMSItem)
                If _comEnable = ComDisabledEnum_e.ComOK Then
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteSetDateTime, I18n.GetString("GUIS_SETSITE_2107"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteSeasonAdjust, I18n.GetString("GUIS_SETSITE_2108"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.Breikeeper, I18n.GetString("MDLD_SITECOM_431"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteACCOnOff, I18n.GetString("GUIS_SETSITE_2109"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.Cancels, I18n.GetString("GUIS_CANCELSI_2110"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteStopStations, I18n.GetString("MDLD_STOPIRR_401"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    i.Enabled = True
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteSynchronize, I18n.GetString("GUIS_SYNCHRO_2111"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)

                    Dim bit As Object = GetEmbeddedImageResource("Sync", ImageResType_e.Icon)
                    If bit IsNot Nothing Then
                        AddHandler i.DrawItem, AddressOf DrawItemHandler
                        AddHandler i.MeasureItem, AddressOf MeasureItemHandler
                        If TypeOf bit Is Icon Then
                            bit = DirectCast(bit, Icon).ToBitmap()
                        End If
                        i.Bitmap = CType(bit, Bitmap)
                        i.OwnerDraw = True
                    Else
                        i.OwnerDraw = False
                    End If
                    i.Enabled = True
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)
                ElseIf _comEnable = ComDisabledEnum_e.InvalidPhoneNumber Then
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1104"))
                    s.Add(i)
                ElseIf _comEnable = ComDisabledEnum_e.ComPortNotSet Then
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1105"))
                    s.Add(i)
                Else
                    ' Results other than the two above show the enum member name in the message,
                    ' for example "IPPortNotSet" or "IPAddressNotSet".
                    i = New ExtendedMenuItem(String.Format(I18n.GetString("GUIS_COMDISA_1106"), _comEnable.ToString))
                    s.Add(i)
                End If


            ElseIf TypeOf CommanderNode.IMMSItem Is SiteConventional Then
                ' The same check as for SiteACC, but the command set differs (Pump and SiteOnOff)
                ' and so do the notice texts for the port and fallback cases.
                _comEnable = ComDisabled(CommanderNode.IMMSItem)
                If _comEnable = ComDisabledEnum_e.ComOK Then

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteSetDateTime, I18n.GetString("GUIS_SETSITE_2112"))

                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)

                    i.Enabled = True

                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteSeasonAdjust, I18n.GetString("GUIS_SETSITE_2108"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)

                    i.Enabled = True

                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.Pump, I18n.GetString("GUIS_SETSITE_2113"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)

                    i.Enabled = True

                    s.Add(i)

                    i = New ExtendedMenuItem("-")

                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteOnOff, I18n.GetString("GUIS_SETSITE_2114"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    i.Enabled = True
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteStopStations, I18n.GetString("GUIS_STOPSTA_2105"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    i.Enabled = True
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.SiteSynchronize, I18n.GetString("GUIS_SYNCHRO_2111"))

                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)


                    Dim bit As Object = GetEmbeddedImageResource("Sync", ImageResType_e.Icon)
                    If bit IsNot Nothing Then


                        AddHandler i.DrawItem, AddressOf DrawItemHandler
                        AddHandler i.MeasureItem, AddressOf MeasureItemHandler


                        If TypeOf bit Is Icon Then
                            bit = DirectCast(bit, Icon).ToBitmap()
                        End If
                        i.Bitmap = CType(bit, Bitmap)


                        i.OwnerDraw = True
                    Else
                        i.OwnerDraw = False
                    End If

                    i.Enabled = True
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)


                ElseIf _comEnable = ComDisabledEnum_e.InvalidPhoneNumber Then
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1104"))
                    s.Add(i)
                ElseIf _comEnable = ComDisabledEnum_e.ComPortNotSet Then
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1107"))
                    s.Add(i)
                Else
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1108"))
                    s.Add(i)
                End If
            End If

            ' Configuration is added for every site, whatever its type or communication state.
            tmpCmd = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.Configuration, I18n.GetString("GUIS_CONFIGU_2047"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            result = s.ToArray()

        Catch ex As Exception
            ReadOnlyHandler.HandleException(ex, True)
        End Try

        Return result

    End Function

    Private Function GetReportMenuItems() As ICollection

        ' Builds the report menu: one CurrentFlow command typed as Controller, whatever node is
        ' selected.
        Dim result As ICollection
        Dim s As ArrayList
        Dim tmpCmd As IMMSCommand
        Dim i As ExtendedMenuItem

        Try
            s = New ArrayList
            ' CurrentFlow is not in any of the read-only block lists in CommandMenuClickHandler,
            ' so read-only users can use it.
            tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.CurrentFlow, I18n.GetString("GUIS_VERIFIC_2115"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            result = s.ToArray()

        Catch ex As Exception
            ReadOnlyHandler.HandleException(ex, True)
        End Try

        Return result

    End Function

    Private Function GetAlarmMenuItems(ByVal alarmSource As Object) As ICollection

        ' Builds acknowledge and clear items for an alarm. The alarm's source object is passed
        ' into each AlarmCommand, so subscribers receive it along with the command.
        Dim result As ICollection
        Dim s As New ArrayList
        Dim tmpCmd As AlarmCommand
        Dim i As ExtendedMenuItem

        Try

            ' SiteBase is tested before ControllerBase. The type of the source, not of the
            ' selected node, decides the command type.
            If TypeOf alarmSource Is SiteBase Then

                tmpCmd = New AlarmCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.AcknowledgeAlarm, I18n.GetString("GUIS_VIEWALA_2116"), alarmSource)
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

                tmpCmd = New AlarmCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.ClearAlarm, I18n.GetString("FRMM_CLEARAL_1003"), alarmSource)
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

            ElseIf TypeOf alarmSource Is ControllerBase Then

                tmpCmd = New AlarmCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.AcknowledgeAlarm, I18n.GetString("GUIS_VIEWALA_2116"), alarmSource)
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

                tmpCmd = New AlarmCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ClearAlarm, I18n.GetString("FRMM_CLEARAL_1003"), alarmSource)
                i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                s.Add(i)

            End If

            ' A source that is neither a site nor a controller, including Nothing, gives an empty
            ' array and an empty menu.
            result = s.ToArray()

        Catch ex As Exception
            ReadOnlyHandler.HandleException(ex, True)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Decides whether commands that talk to a device should be offered. Serial and modem links
    ''' need a port number, plus a phone number for modems or a valid address for some controllers.
    ''' TCP-direct and UDP links need an IP address and a positive port. Any exception, such as a
    ''' failed DirectCast, is reported as InvalidObject instead of being passed on.
    ''' </summary>
    Private Function ComDisabled(ByVal o As ISystemDevice) As ComDisabledEnum_e

        Try

            If TypeOf o Is ControllerBase Then
                ' Port settings come from IMMSTools, and the connection type found there selects
                ' between the serial and IP rules below.
                Dim P As PortSettings = IMMSTools.GetPortSettings(o)
                ' Any connection type other than TCPDIRECT or UDP is checked with the serial
                ' rules. Because the operator is And rather than AndAlso, both comparisons always
                ' run.
                If P.ConnectionType <> GlobalUtility.CommConnectionType.TCPDIRECT And P.ConnectionType <> GlobalUtility.CommConnectionType.UDP Then

                    ' A port number of 0 fails before the modem or address checks are reached.
                    If P.PortNumber = 0 Then
                        Return ComDisabledEnum_e.ComPortNotSet
                    End If
                    ' For a controller, the modem test and phone number come from its parent Site,
                    ' not from the controller.
                    If DirectCast(o, ControllerBase).Site.CommType = CommType_e.Modem Then
                        If Len(DirectCast(o, ControllerBase).Site.PhoneNumber) > 0 Then
                            Return ComDisabledEnum_e.ComOK
                        Else
                            Return ComDisabledEnum_e.InvalidPhoneNumber
                        End If
                    Else 'legacy
                        ' A BController on a non-modem serial link passes without any address
                        ' check.
                        If TypeOf o Is BController Then
                            Return ComDisabledEnum_e.ComOK
                        Else
                            ' Only addresses 1 to 999 pass. For example, 0 and 1000 give
                            ' InvalidAddress and 999 gives ComOK. A controller that is neither a
                            ' BController nor an ACCController fails this DirectCast and ends up
                            ' as InvalidObject through the Catch.
                            If DirectCast(o, ACCController).ControllerAddress > 0 And DirectCast(o, ACCController).ControllerAddress < 1000 Then
                                Return ComDisabledEnum_e.ComOK
                            Else
                                Return ComDisabledEnum_e.InvalidAddress
                            End If
                        End If
                    End If
                Else
                    ' Both the address and a port above 0 are needed. A missing address is
                    ' reported before the port is looked at.
                    If P.IpAddress IsNot Nothing Then
                        If P.IpPort > 0 Then
                            Return ComDisabledEnum_e.ComOK
                        Else
                            Return ComDisabledEnum_e.IPPortNotSet
                        End If
                    Else
                        Return ComDisabledEnum_e.IPAddressNotSet
                    End If
                End If
            Else
                ' A system-level item has no communication settings of its own, so it always
                ' passes.
                If TypeOf o Is IMMSSystem Then
                    Return ComDisabledEnum_e.ComOK
                ElseIf TypeOf o Is SiteBase Then

                    ' Sites use the same serial and IP rules as controllers, but read CommType and
                    ' PhoneNumber from the site itself and have no address check.
                    Dim p As PortSettings = IMSCore.IMMSTools.GetPortSettings(o)

                    If p.ConnectionType <> GlobalUtility.CommConnectionType.TCPDIRECT And p.ConnectionType <> GlobalUtility.CommConnectionType.UDP Then

                        If p.PortNumber = 0 Then
                            Return ComDisabledEnum_e.ComPortNotSet
                        End If
                        If DirectCast(o, SiteBase).CommType = CommType_e.Modem Then
                            If Len(DirectCast(o, SiteBase).PhoneNumber) > 0 Then
                                Return ComDisabledEnum_e.ComOK
                            Else
                                Return ComDisabledEnum_e.InvalidPhoneNumber
                            End If
                        End If
                    Else
                        If p.IpAddress IsNot Nothing Then
                            If p.IpPort > 0 Then
                                Return ComDisabledEnum_e.ComOK
                            Else
                                Return ComDisabledEnum_e.IPPortNotSet
                            End If
                        Else
                            Return ComDisabledEnum_e.IPAddressNotSet
                        End If
                    End If
                Else
                    ' Anything that is not a controller, system or site cannot be checked, so its
                    ' commands are withheld.
                    Return ComDisabledEnum_e.InvalidObject 'Invalid object
                End If
            End If

        Catch ex As Exception
            ' Any failure while reading settings or casting is treated the same as an unsupported
            ' object.
            Return ComDisabledEnum_e.InvalidObject
        End Try

    End Function

    ''' <summary>
    ''' list of menu Command Items for a controller
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetControllerMenuItems() As ICollection

        ' Builds the menu for a Controller node. ACCController and other controllers get different
        ' command sets and orders, but both end with synchronize and run commands once ComDisabled
        ' returns ComOK. A notice replaces the device commands otherwise, and Configuration and
        ' CManage are always last.
        Dim result As ICollection
        Dim s As New ArrayList
        Dim tmpCmd As IMMSCommand
        Dim cenable As ComDisabledEnum_e

        Try
            ' Set True only for ACCController. It chooses which of the two later synchronize and
            ' run blocks is used.
            Dim isMasterEnabled As Boolean

            tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Programming, I18n.GetString("CTLA_PROGRAM_1213"))
            Dim i As New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            i = New ExtendedMenuItem("-")
            s.Add(i)

            tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Overview, I18n.GetString("GUIS_OVERVIE_1990"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Alarms, I18n.GetString("TOOL_ALARMS_1125"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)
            i = New ExtendedMenuItem("-")
            s.Add(i)
            ' As for sites, add and delete entries need both non-home mode and the Developer user
            ' type.
            If Not HomeMode Then
                If ApplicationFeaturesManager.UserType = EnumUserType.Developer Then

                    Dim submenuAddController As New ExtendedMenuItem(I18n.GetString("TEST_ADD_229"))
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.AddController, I18n.GetString("CTLL_CONTROL_272"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    submenuAddController.MenuItems.Add(i)
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.AddStation, I18n.GetString("GUIS_STATION_2117"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    submenuAddController.MenuItems.Add(i)
                    s.Add(submenuAddController)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.DeleteController, I18n.GetString("ALAR_DELETE_836"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)
                End If
            End If
            ' Computed once and reused by every branch below, so all device commands in this menu
            ' rest on the same check.
            cenable = ComDisabled(CommanderNode.IMMSItem)

            ' For an ACCController, any notice is added here. The later isMasterEnabled block adds
            ' nothing when the check fails, so only one notice appears.
            If TypeOf CommanderNode.IMMSItem Is ACCController Then
                isMasterEnabled = True
                If cenable = ComDisabledEnum_e.ComOK Then
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ControllerSetDateTime, I18n.GetString("GUIS_SETDATE_2118"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.CommCheck, I18n.GetString("CTLC_COMMCHE_1286"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ProgramDayOff, I18n.GetString("GUIS_SETCONT_2119"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.WeatherSenDayOff, I18n.GetString("GUIS_SETOFFD_2120"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.WeatherSenDayOn, I18n.GetString("GUIS_CANCELO_2121"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ClearMessages, I18n.GetString("GUIS_CLEARDI_2122"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.CurrentFLowDetailData, I18n.GetString("MDLD_REPORTC_408"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.FLowDetailData, I18n.GetString("GUIS_REPORTF_2123"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)

                    Dim bit As Object = GetEmbeddedImageResource("flowdetaildata", ImageResType_e.Icon)
                    If bit IsNot Nothing Then

                        AddHandler i.DrawItem, AddressOf DrawItemHandler
                        AddHandler i.MeasureItem, AddressOf MeasureItemHandler


                        If TypeOf bit Is Icon Then
                            bit = DirectCast(bit, Icon).ToBitmap()
                        End If
                        i.Bitmap = CType(bit, Bitmap)

                        i.OwnerDraw = True
                    Else
                        i.OwnerDraw = False
                    End If

                    s.Add(i)

                ElseIf cenable = ComDisabledEnum_e.InvalidAddress Then

                    ' The invalid-address notice can appear only for an ACCController outside the
                    ' 1 to 999 range.
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1109"))
                    s.Add(i)
                ElseIf cenable = ComDisabledEnum_e.ComPortNotSet Then
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1107"))
                    s.Add(i)
                Else
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1110"))
                    s.Add(i)
                End If

            Else

                ' For other controllers the first block only adds commands on ComOK. Their notice
                ' is added by the second block, again giving exactly one notice.
                isMasterEnabled = False


                If cenable = ComDisabledEnum_e.ComOK Then

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ControllerOnOff, I18n.GetString("GUIS_SETCONT_2124"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)


                    i.Enabled = True
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ProgramDayOff, I18n.GetString("GUIS_SETCONT_2119"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)


                    i.Enabled = True
                    s.Add(i)
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ControllerRainOff, I18n.GetString("GUIS_SETCONT_2125"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    i.Enabled = True

                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.NOTMaster, I18n.GetString("GUIS_SETCONT_2126"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    i.Enabled = True

                    s.Add(i)


                End If

            End If

            ' For an ACCController with ComOK this appends a separator, Synchronize, run program
            ' and run station, and pause, cancel pause and stop.
            If isMasterEnabled Then
                If cenable = ComDisabledEnum_e.ComOK Then

                    ' Unlike the non-ACC block below, a separator comes first here, because the
                    ' previous group ended with the flow-data item and no separator.
                    i = New ExtendedMenuItem("-")
                    s.Add(i)
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ControllerSynchronize, I18n.GetString("FRMC_SYNCHRO_320"))

                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)

                    Dim bit As Object = GetEmbeddedImageResource("Sync", ImageResType_e.Icon)
                    If bit IsNot Nothing Then


                        AddHandler i.DrawItem, AddressOf DrawItemHandler


                        AddHandler i.MeasureItem, AddressOf MeasureItemHandler


                        If TypeOf bit Is Icon Then
                            bit = DirectCast(bit, Icon).ToBitmap()
                        End If
                        i.Bitmap = CType(bit, Bitmap)

                        i.OwnerDraw = True
                    Else
                        i.OwnerDraw = False
                    End If

                    i.Enabled = True
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ProgramRun, I18n.GetString("MDLD_RUNPROG_398"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.StationRun, I18n.GetString("MDLD_RUNSTAT_399"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Pause, I18n.GetString("MDLD_PAUSEIR_410"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.CancelPause, I18n.GetString("MDLD_CANCELP_411"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Stop, I18n.GetString("MDLD_STOPIRR_401"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    s.Add(i)

                End If

            Else


                ' For other controllers, Synchronize follows NOTMaster directly, then run program,
                ' run station and stop. This Stop item uses a different text key from the ACC
                ' version.
                If cenable = ComDisabledEnum_e.ComOK Then
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ControllerSynchronize, I18n.GetString("FRMC_SYNCHRO_320"))

                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)

                    Dim bit As Object = GetEmbeddedImageResource("Sync", ImageResType_e.Icon)
                    If bit IsNot Nothing Then


                        AddHandler i.DrawItem, AddressOf DrawItemHandler
                        AddHandler i.MeasureItem, AddressOf MeasureItemHandler


                        If TypeOf bit Is Icon Then
                            bit = DirectCast(bit, Icon).ToBitmap()
                        End If
                        i.Bitmap = CType(bit, Bitmap)

                        i.OwnerDraw = True
                    Else
                        i.OwnerDraw = False
                    End If

                    i.Enabled = True
                    s.Add(i)

                    i = New ExtendedMenuItem("-")
                    s.Add(i)
                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ProgramRun, I18n.GetString("MDLD_RUNPROG_398"))

                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    i.Enabled = True
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.StationRun, I18n.GetString("MDLD_RUNSTAT_399"))

                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    i.Enabled = True
                    s.Add(i)

                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Stop, I18n.GetString("GUIS_STOPSTA_2105"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    i.Enabled = True
                    s.Add(i)
                ElseIf cenable = ComDisabledEnum_e.InvalidAddress Then
                    ' For non-ACC controllers, InvalidAddress is not returned by ComDisabled. A
                    ' BController passes the serial checks without an address test, and other
                    ' types throw on the ACCController cast and give InvalidObject.
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1109"))
                    s.Add(i)
                ElseIf cenable = ComDisabledEnum_e.ComPortNotSet Then
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1107"))
                    s.Add(i)
                Else
                    i = New ExtendedMenuItem(I18n.GetString("GUIS_COMDISA_1110"))
                    s.Add(i)
                End If
            End If
            ' This separator is added for every controller, even when no repair or sensor entries
            ' follow it.
            i = New ExtendedMenuItem("-")
            s.Add(i)
            ' Repair and sensor reset are offered only for a BController whose communication check
            ' passed.
            If TypeOf CommanderNode.IMMSItem Is BController Then
                If cenable = ComDisabledEnum_e.ComOK Then
                    Dim c As BController = DirectCast(CommanderNode.IMMSItem, BController)
                    ' Repair needs an address above 1. For example, address 1 gives only
                    ' ResetSensors, while address 2 also adds CRepair.
                    If c.ControllerAddress > 1 Then


                        tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.CRepair, I18n.GetString("GUIS_REPAIR_2127"))
                        i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                        i.Enabled = True
                        s.Add(i)
                    End If


                    tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ResetSensors, I18n.GetString("GUIS_RESETSE_2128"))
                    i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
                    i.Enabled = True
                    s.Add(i)
                End If
            End If


            ' Configuration and CManage are added for every controller whatever its communication
            ' state. Read-only users are still blocked from CManage when they click it.
            tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Configuration, I18n.GetString("GUIS_CONFIGU_2047"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            s.Add(i)

            tmpCmd = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.CManage, I18n.GetString("GUIS_CONTROL_2070"))
            i = New ExtendedMenuItem(tmpCmd.DisplayText, New EventHandler(AddressOf CommandMenuClickHandler), tmpCmd)
            i.Enabled = True
            s.Add(i)

            result = s.ToArray()

        Catch ex As Exception
            ReadOnlyHandler.HandleException(ex, True)
        End Try

        Return result

    End Function


#End Region

    ''' <summary>
    ''' Handles clicks on every command item built in this class. Read-only users are stopped with a
    ''' message box for commands that change or control devices. Everything else is published
    ''' through PublishMenuCommand.
    ''' </summary>
    Private Sub CommandMenuClickHandler(ByVal sender As Object, ByVal e As EventArgs)

        Dim mi As ExtendedMenuItem = DirectCast(sender, ExtendedMenuItem)

        ' The block list is chosen by the selected node's IMMSType, not by the command's own type.
        ' So the alarm and report commands, which are in no list, always pass for read-only users.
        If ApplicationFeaturesManager.UserType = EnumUserType.ReadOnlyUser Then
            Select Case CommanderNode.IMMSItem.IMMSType
                Case IMMSCommandType_e.System
                    ' Overview, Alarms and Configuration are not listed, so read-only users can
                    ' still open them from a system node.
                    Select Case mi.Command.Command
                        Case IMMSMenuCommand_e.SystemSetDateTime, IMMSMenuCommand_e.SystemSeasonAdjust, IMMSMenuCommand_e.RainOff, IMMSMenuCommand_e.SystemOnOff, IMMSMenuCommand_e.SystemStopStations, IMMSMenuCommand_e.SystemSynchronize, IMMSMenuCommand_e.AddSite
                            'we can't be too careful
                            MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        ' Commands not in the list fall through to publishing.
                        Case Else
                    End Select
                Case IMMSCommandType_e.Site
                    Select Case mi.Command.Command
                        Case IMMSMenuCommand_e.SiteSetDateTime, IMMSMenuCommand_e.SiteSeasonAdjust, IMMSMenuCommand_e.Pump, IMMSMenuCommand_e.SiteOnOff, IMMSMenuCommand_e.SiteStopStations, IMMSMenuCommand_e.SiteSynchronize, IMMSMenuCommand_e.AddSite, IMMSMenuCommand_e.AddController, IMMSMenuCommand_e.DeleteSite, IMMSMenuCommand_e.Breikeeper, IMMSMenuCommand_e.Cancels
                            'we can't be too careful
                            MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        Case Else
                    End Select
                Case IMMSCommandType_e.Controller
                    ' Controller commands with no match in this list, such as Overview, Alarms,
                    ' Configuration and the alarm commands, are published as normal.
                    Select Case mi.Command.Command
                        Case IMMSMenuCommand_e.Programming, IMMSMenuCommand_e.ControllerSetDateTime, IMMSMenuCommand_e.NOTMaster, IMMSMenuCommand_e.ControllerRainOff, IMMSMenuCommand_e.ControllerOnOff, IMMSMenuCommand_e.ControllerSynchronize, IMMSMenuCommand_e.ProgramRun, IMMSMenuCommand_e.StationRun, IMMSMenuCommand_e.Stop, IMMSMenuCommand_e.AddController, IMMSMenuCommand_e.CManage, IMMSMenuCommand_e.AddStation, IMMSMenuCommand_e.DeleteController, IMMSMenuCommand_e.CRepair, IMMSMenuCommand_e.ResetSensors, IMMSMenuCommand_e.CommCheck, IMMSMenuCommand_e.ProgramDayOff, IMMSMenuCommand_e.WeatherSenDayOff, IMMSMenuCommand_e.WeatherSenDayOn, IMMSMenuCommand_e.CurrentFLowDetailData, IMMSMenuCommand_e.FLowDetailData, IMMSMenuCommand_e.ClearMessages, IMMSMenuCommand_e.Pause, IMMSMenuCommand_e.CancelPause
                            'we can't be too careful
                            MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                    End Select
            End Select
        End If

        'most likely the user clicked on menu item header -> no command assigned
        If mi.Command IsNot Nothing Then
            ' Items built with text only, such as headers, separators and notices, are not wired
            ' to this handler in this class. This check guards any wired item that has no command.
            RaisePublishMenuCommand(mi.Command)
        End If

    End Sub

    ''' <summary>
    ''' Friend access lets other code in the assembly publish a command through the same event that
    ''' menu clicks use.
    ''' </summary>
    Friend Sub RaisePublishMenuCommand(ByVal cmd As IMMSCommand)
        RaiseEvent PublishMenuCommand(cmd)
    End Sub

    ''' <summary>
    ''' Shows the current menu at pos, a point relative to ctl. What it shows is whatever the last
    ''' GenerateMenuItems call built.
    ''' </summary>
    Public Sub DisplayMenu(ByVal ctl As Control, ByVal pos As Point)
        _smartMenu.Show(ctl, pos)
    End Sub

#End Region

End Class
