' Builds a side panel with two tabs: an unlinked-objects tab whose view buttons switch between a
' graphic-objects tree and a surveyor-objects tree, and a layers tab whose list shows system and
' user layers with check boxes. The constructor wires the buttons to one shared handler and then
' runs the setup calls. The handler records the chosen view in mvarUnlinkedViewOption and reloads
' the matching tree. Icon fields feed two image lists built in a fixed order, which fixes each
' icon's image index in the trees. Option Compare Text makes the Select Case on button command
' text ignore letter case.
Option Compare Text

Imports System.Collections
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports L337Toolkit

Partial Public Class ctlVerticalTabbedStrip
    Inherits System.Windows.Forms.UserControl

#Region " Declarations "

  ''' <summary>
  ''' Starts as BySurveyorCTLRs and is overwritten on every button click, including with None for
  ''' unknown command text; ActiveViewOption reads and writes it without reloading or showing any
  ''' tree.
  ''' </summary>
  Private mvarUnlinkedViewOption As eUnlinkedViewOptions = eUnlinkedViewOptions.BySurveyorCTLRs
  Private mvarViewOptions() As eUnlinkedViewOptions
  Private m_ViewBySuveyorMGRPsNodeList As New ArrayList
  Private m_SurveyorObjectsPopulated As Boolean = True
  Private m_CurrentGraphicObjectNode As SMExtendedTreeViewNode
  Private m_CurrentSurveyorObjectNode As SMExtendedTreeViewNode
#End Region


  Public Event CloseVerticalTabbedStrip As CloseVerticalTabbedStripEventHandler
  Public Event MinimizeVerticalTabbedStrip As MinimizeVerticalTabbedStripEventHandler
  Public Event ZoomToSelectedMapNode As ZoomToSelectedMapNodeEventHandler

#Region " Declarations "

  Private WithEvents m_LMGR As New GraphicObjects.LayerMGR

  Private m_SurveyorSpatialData As Collections.Specialized.HybridDictionary = New Collections.Specialized.HybridDictionary

  Private m_MapNodeCollection As TreeNodeCollection
  Private m_ParentMapNode As Object

  Private m_Database As SMDB
  Private m_ParentLayerNode As Object

  ''' <summary>
  ''' Each list is rebuilt by its setup method below and assigned to one tree view, so tree node
  ''' image indexes refer to positions in these lists.
  ''' </summary>
  Private mimgListLayerExplorer As ImageList, m_imgListLayerAnalyser As ImageList
  '*************************************************
  'Add Layers
  Private LAYBlackVisible As System.Drawing.Icon
  Private LAYGRAYVisible As System.Drawing.Icon
  Private LAYWHITEVisible As System.Drawing.Icon
  'Add Control Points
  Private CTLsOrderedLWActionl As System.Drawing.Icon
  Private CTLJobComplete As System.Drawing.Icon
  'Add Polylines
  Private ItemLine_1 As System.Drawing.Icon
  Private ItemLine_2 As System.Drawing.Icon
  Private STATIone As System.Drawing.Icon
  Private STATItwo As System.Drawing.Icon
  Private STATIthre As System.Drawing.Icon
  Private STATIfour As System.Drawing.Icon
  'Add Point Icons
  Private PointType1 As System.Drawing.Icon
  'Add Coordinates
  Private ItembluecircleCoords As System.Drawing.Icon
  'Add View
  Private AtView1 As System.Drawing.Icon
  'Add Waypoints
  Private WapPtsPre As System.Drawing.Icon
  Private WapPtsPost As System.Drawing.Icon
  Private WapPtsTrans As System.Drawing.Icon
  Private WapPts As System.Drawing.Icon

  Private m_imgCursor As System.Windows.Forms.Cursor

  Private WapPtsRef As System.Drawing.Icon
  Private LoadsOfInactive As System.Drawing.Icon
  Private LoadsOfActive As System.Drawing.Icon
  Private LoadsofYD As System.Drawing.Icon
  'Add Protected Ares
  Private SA1 As System.Drawing.Icon
  Private SA2 As System.Drawing.Icon
  Private LoadsOfStacked As System.Drawing.Icon
  Private LoadsOfBL As System.Drawing.Icon
  Private LoadsOfField As System.Drawing.Icon
  '*************************************************
  Private PSPCategory As System.Drawing.Icon
  Private PSPSubStation As System.Drawing.Icon
  Private PSPControlZone As System.Drawing.Icon
  Private PSPController As System.Drawing.Icon
  Private PSPLoad As System.Drawing.Icon

  Private WithEvents m_frmAddNewLayer As frmAddNewLayer

  ''' <summary>
  ''' Every Catch block in this class passes its exception here with True rather than letting it
  ''' reach the caller, so a failure inside any method ends only that method.
  ''' </summary>
  Private m_ExHandler As New UnexpectedExceptionHandler("ctlVerticalTabbedStrip")

#End Region


#Region " Windows Form Designer generated code "

  Private components As System.ComponentModel.IContainer

  Friend WithEvents lblClose As System.Windows.Forms.Label
  Friend WithEvents tabUnlinked As System.Windows.Forms.TabPage
  Friend WithEvents tabLayers As System.Windows.Forms.TabPage
  Friend WithEvents tabLibrary As System.Windows.Forms.TabPage
  Friend WithEvents lvwMapObjects As System.Windows.Forms.ListView
  Friend WithEvents cboCategory As System.Windows.Forms.ComboBox
  Friend WithEvents tbarLibrary As System.Windows.Forms.ToolBar
  Friend WithEvents tabEditor As System.Windows.Forms.TabControl
  Friend WithEvents panelLayerEdit As System.Windows.Forms.Panel
  Friend WithEvents lvwLayers As System.Windows.Forms.ListView
  Friend WithEvents imgListLayers As System.Windows.Forms.ImageList
  Friend WithEvents btnToggleLayerState As System.Windows.Forms.Button
  Friend WithEvents btnLayerAdd As System.Windows.Forms.Button
  Friend WithEvents btnRenameLayer As System.Windows.Forms.Button
  Friend WithEvents btnLayerDelete As System.Windows.Forms.Button
  Friend WithEvents ttipControl As System.Windows.Forms.ToolTip
  Friend WithEvents panUnlinkedOptions As System.Windows.Forms.Panel
  Friend WithEvents btnViewGraphicObjects As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton
  Friend WithEvents btnViewSurveyorObjectsByMGRP As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton
  Friend WithEvents btnViewSurveyorObjectsByController As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton
  Friend WithEvents panViewByOption As System.Windows.Forms.Panel
  Public WithEvents mwTVGraphicObjects As System.Windows.Forms.TreeView
  Public WithEvents mwtvwSurveyorObjects As System.Windows.Forms.TreeView
  Friend WithEvents btnRefresh As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton

#End Region

  Public Sub New()
    MyBase.New()

    'This call is required by the Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call.
    Try
      ' AddHandler is used so that one handler serves all three view buttons. These lines run
      ' before the setup calls below, so the buttons stay attached if those calls throw.
      AddHandler btnViewGraphicObjects.Click, AddressOf btnViewButtons_Click
      AddHandler btnViewSurveyorObjectsByMGRP.Click, AddressOf btnViewButtons_Click
      AddHandler btnViewSurveyorObjectsByController.Click, AddressOf btnViewButtons_Click
      AddHandler btnRefresh.Click, AddressOf btnRefresh_Click

      ' These setup calls share one Try, so if an earlier call throws, the later ones are skipped
      ' and the control is left partly set up.
      SetupViewByOptions()
      SetupViewByNodesForMapObjects()
      LoadControlLayerData()

    Catch exc As Exception
      m_ExHandler.HandleException(exc, True)
    End Try
  End Sub

#Region " Properties "

  ''' <summary>
  ''' The setter only stores the value; it calls neither mwtvwSetActiveView nor the refresh method,
  ''' so the visible tree stays as it was until a view button is clicked.
  ''' </summary>
  Public Property ActiveViewOption() As eUnlinkedViewOptions
    Get
      Return mvarUnlinkedViewOption
    End Get
    Set(ByVal Value As eUnlinkedViewOptions)
      mvarUnlinkedViewOption = Value
    End Set
  End Property

#End Region

  ''' <summary>
  ''' Changes only which tree is visible, with no reload; BySurveyorMGRPs and BySurveyorCTLRs both
  ''' show the same surveyor tree, and None leaves both trees as they were.
  ''' </summary>
  Private Sub mwtvwSetActiveView(ByVal vv As eUnlinkedViewOptions)
    Try
      Select Case vv
        Case eUnlinkedViewOptions.ByGraphicObjects
          mwTVGraphicObjects.Visible = True
          mwtvwSurveyorObjects.Visible = False
        Case eUnlinkedViewOptions.BySurveyorMGRPs
          mwTVGraphicObjects.Visible = False
          mwtvwSurveyorObjects.Visible = True
        Case eUnlinkedViewOptions.BySurveyorCTLRs
          mwTVGraphicObjects.Visible = False
          mwtvwSurveyorObjects.Visible = True
        Case eUnlinkedViewOptions.None
      End Select
    Catch exc As Exception
      m_ExHandler.HandleException(exc, True)
    End Try
  End Sub

  ''' <summary>
  ''' Same visibility rules as mwtvwSetActiveView, but each case first reloads its tree: graphic
  ''' objects through LoadGraphicsObjectsToTreeView, MGRPs through LoadSurveyorTree, and controllers
  ''' inline below.
  ''' </summary>
  Private Sub mwtvwSetActiveViewRefreshOnly(ByVal vv As eUnlinkedViewOptions)
    Try
      Select Case vv
        Case eUnlinkedViewOptions.ByGraphicObjects
          LoadGraphicsObjectsToTreeView()
          mwTVGraphicObjects.Visible = True
          mwtvwSurveyorObjects.Visible = False
        Case eUnlinkedViewOptions.BySurveyorMGRPs
          LoadSurveyorTree(ClientDB)
          mwTVGraphicObjects.Visible = False
          mwtvwSurveyorObjects.Visible = True
        Case eUnlinkedViewOptions.BySurveyorCTLRs
          ' The Try/Finally pairs EndUpdate with BeginUpdate, so the tree resumes painting even
          ' when loading throws; without it, a failed load would leave the tree frozen.
          mwtvwSurveyorObjects.BeginUpdate()
          Try
          mwtvwSurveyorObjects.Nodes.Clear()
          ' With no ClientDB the tree is left empty after the Clear, yet it is still shown.
          If ClientDB IsNot Nothing Then
            Dim snc As ICollection = Load_mwTVGraphicObjects_Tree(ClientDB)
            If snc IsNot Nothing AndAlso snc.Count > 0 Then
              ' VB array bounds are upper indexes, so Count - 1 gives Count slots; for example, 3
              ' nodes give nca(0 To 2). The single AddRange then adds all nodes in one batch.
              Dim nca(snc.Count - 1) As SMExtendedTreeViewNode
              snc.CopyTo(nca, 0)
              mwtvwSurveyorObjects.Nodes.AddRange(nca)
            End If
          End If
          Finally
            mwtvwSurveyorObjects.EndUpdate()
          End Try
          mwTVGraphicObjects.Visible = False
          mwtvwSurveyorObjects.Visible = True
        Case eUnlinkedViewOptions.None
      End Select
    Catch exc As Exception
      m_ExHandler.HandleException(exc, True)
    End Try
  End Sub

  ''' <summary>
  ''' Maps a button's trimmed Command text to a view option, stores it, and reloads that view.
  ''' Because of Option Compare Text, "view by mgrp" matches "View By MGRP".
  ''' </summary>
  Private Sub btnViewButtons_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim b As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton
    Dim s As String
    Dim vv As eUnlinkedViewOptions

    Try
      If sender IsNot Nothing AndAlso TypeOf sender Is Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton Then
        b = CType(sender, Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlCommandButton)
        ' Len of a Nothing string is 0, so a button with an empty or missing Command is ignored
        ' and the stored option is left unchanged.
        If Len(b.Command) > 0 Then
          s = Trim(b.Command)
          Select Case s
            Case "View Graphic Objects"
              vv = eUnlinkedViewOptions.ByGraphicObjects
              mvarUnlinkedViewOption = vv
              mwtvwSetActiveViewRefreshOnly(vv)
            Case "View By MGRP"
              vv = eUnlinkedViewOptions.BySurveyorMGRPs
              mvarUnlinkedViewOption = vv
              mwtvwSetActiveViewRefreshOnly(vv)
            Case "View By Controller"
              vv = eUnlinkedViewOptions.BySurveyorCTLRs
              mvarUnlinkedViewOption = vv
              mwtvwSetActiveViewRefreshOnly(vv)
            Case Else
              ' Unknown text stores None, and the refresh method does nothing for None, so the
              ' previously shown tree stays visible even though ActiveViewOption now reports None.
              vv = eUnlinkedViewOptions.None
              mvarUnlinkedViewOption = vv
              mwtvwSetActiveViewRefreshOnly(vv)
          End Select
        End If
      End If
    Catch exc As Exception
      m_ExHandler.HandleException(exc, True)
    End Try
  End Sub

  ''' <summary>
  ''' Rebuilds the layer list from scratch each time: system layers first, then user layers, with
  ''' one column as wide as the list. Image index 0 marks a layer that is on and 1 one that is off;
  ''' Checked mirrors LayerOn; Tag holds the layer so handlers can map an item back to it. Does
  ''' nothing while Database is Nothing.
  ''' </summary>
  Private Sub LoadLayersList()
    Dim lyr As GraphicObjects.SMLayer, intIdx As Integer
    Dim lviNew As ListViewItem, lviNewUser As ListViewItem

    Try
      If Database IsNot Nothing Then
        lvwLayers.BeginUpdate()
        Try
        lvwLayers.View = View.Details
        lvwLayers.Columns.Clear()
        lvwLayers.Items.Clear()
        lvwLayers.Columns.Add("Layer Name", lvwLayers.Width, HorizontalAlignment.Center)

        ' SystemLayers is reached through the type name SMDB rather than through the Database
        ' instance, and it is cast to SMLayers to get SortedValuesByType, which fixes the order of
        ' the system part of the list.
        For Each lyr In CType(SMDB.SystemLayers, GraphicObjects.SMLayers).SortedValuesByType
          ' Control zone layers are left out of the list; every other system layer is shown.
          If Not TypeOf lyr Is GraphicObjects.SMControlZoneLayer Then
            If lyr.LayerOn Then
              intIdx = 0
            Else
              intIdx = 1
            End If
            lviNew = New ListViewItem(lyr.Name, intIdx)
            lviNew.Checked = lyr.LayerOn
            lviNew.Tag = lyr
            lvwLayers.Items.Add(lviNew)
          End If
        Next
        ' User layers are not filtered and are appended in the order the dictionary returns its
        ' values.
        For Each lyr In Database.UserLayers.Values
          If lyr.LayerOn Then
            intIdx = 0
          Else
            intIdx = 1
          End If
          lviNewUser = New ListViewItem(lyr.Name, intIdx)
          lviNewUser.Checked = lyr.LayerOn
          lviNewUser.Tag = lyr
          lvwLayers.Items.Add(lviNewUser)
        Next
        Finally
          lvwLayers.EndUpdate()
        End Try
      End If
    Catch exc As Exception
      m_ExHandler.HandleException(exc, True)
    End Try
  End Sub

#Region "   Use Generic ImageList   "
  'use generic imagelist

  Private Sub SetupSurveyorLinkedImageList()
    'icons for nodes
    Try
      ' Adds icons in a fixed order and skips any that are Nothing, which shifts later indexes
      ' down; for example, if PSPSubStation is Nothing, PSPControlZone lands at index 1 instead of
      ' 2.
      m_imgListLayerAnalyser = New ImageList()
      For i As Integer = 0 To 6
        Dim ico As System.Drawing.Icon = Nothing
        Select Case i
          Case 0
            ico = PSPCategory
          Case 1
            ico = PSPSubStation
          Case 2
            ico = PSPControlZone
          Case 3
            ico = PSPController
          Case 4
            ico = PSPLoad
          Case 5
            ico = AtView1
          Case 6
            ico = WapPtsPre
        End Select
        If ico IsNot Nothing Then
          m_imgListLayerAnalyser.Images.Add(ico)
        End If
      Next
      ' Surveyor tree nodes pick their images by position in this list, so the order in the loop
      ' above must match the indexes the nodes use.
      mwtvwSurveyorObjects.ImageList = m_imgListLayerAnalyser
    Catch exc As Exception
      m_ExHandler.HandleException(exc, True)
    End Try
  End Sub

  Private Sub SetupSMListImageList()
    Try

      ' Slots 0 to 2 all add LAYBlackVisible, so when every icon is present, LAYGRAYVisible sits
      ' at index 3 and LoadsOfField at 25. LoadsofYD, SA1, SA2 and the PSP icons are not placed in
      ' this list.
      mimgListLayerExplorer = New ImageList()
      For i As Integer = 0 To 25
        Dim ico As System.Drawing.Icon = Nothing
        Select Case i
          Case 0
            ico = LAYBlackVisible
          Case 1
            ico = LAYBlackVisible
          Case 2
            ico = LAYBlackVisible
          Case 3
            ico = LAYGRAYVisible
          Case 4
            ico = LAYWHITEVisible
          Case 5
            ico = CTLsOrderedLWActionl
          Case 6
            ico = CTLJobComplete
          Case 7
            ico = ItemLine_1
          Case 8
            ico = ItemLine_2
          Case 9
            ico = STATIone
          Case 10
            ico = STATItwo
          Case 11
            ico = STATIthre
          Case 12
            ico = STATIfour
          Case 13
            ico = PointType1
          Case 14
            ico = ItembluecircleCoords
          Case 15
            ico = AtView1
          Case 16
            ico = WapPtsPre
          Case 17
            ico = WapPts
          Case 18
            ico = WapPtsPost
          Case 19
            ico = WapPtsTrans
          Case 20
            ico = WapPtsRef
          Case 21
            ico = LoadsOfInactive
          Case 22
            ico = LoadsOfActive
          Case 23
            ico = LoadsOfStacked
          Case 24
            ico = LoadsOfBL
          Case 25
            ico = LoadsOfField
        End Select
        If ico IsNot Nothing Then
          mimgListLayerExplorer.Images.Add(ico)
        End If
      Next
      ' The graphic-objects tree uses this list, so its node image indexes depend on the slot
      ' order and on which icons were skipped as Nothing.
      mwTVGraphicObjects.ImageList = mimgListLayerExplorer
    Catch exc As Exception
      m_ExHandler.HandleException(exc, True)
    End Try
  End Sub

#End Region


End Class
