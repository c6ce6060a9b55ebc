' An owner-drawn combo box that shows each item as a layer row: an on/off state icon, an optional
' type icon, then the layer's name. The constructor loads the icons once from the executing
' assembly's embedded resources, matched by name suffix. Any icon not found stays Nothing, and the
' draw routine skips it. RefreshLayersCombo raises a Shared event, so handlers hear it whichever
' instance raised it. Each row is drawn on a fixed 20-pixel height.
Option Strict On
Option Explicit On 

Imports L337Toolkit
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Windows.Forms
Imports Fenlazo.Surveyor.SurveyorGraphics.Layers
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects

Public Class ctlLayerCombo
    Inherits System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Shared, so one handler subscription covers the refresh requests of every ctlLayerCombo
    ''' instance.
    ''' </summary>
    Public Shared Event RefreshLayers()


    ''' <summary>
    ''' These five icons are set only by LoadLayerIcons; each one stays Nothing when no resource
    ''' name matches.
    ''' </summary>
    Private _showLayerOnIcon As Icon
    Private _showLayerOffIcon As Icon
    Private _pipeLayerIcon As Icon
    Private _controlZoneLayerIcon As Icon
    Private _MGRPLayerIcon As Icon
    Private _ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("SMControlsLib")


    Public Sub New()
        InitializeComponent()
        '
        'Apply icons for layer doofer??
        Try
            ' A failed icon load is reported here, and the combo is still built without icons.
            LoadLayerIcons()
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try
    End Sub
    Protected Sub LoadLayerIcons()
        Try
            '
            'LOad up layer dopo images
            Dim myAssembly As [Assembly]
            Dim sr As System.IO.Stream
            Dim resNames() As String
            Dim cnt As Integer
            Dim i As Icon
            Dim assemblyName As String

            ' Scans every manifest resource name of the assembly that contains this class.
            myAssembly = [Assembly].GetExecutingAssembly()
            assemblyName = myAssembly.GetName.Name.ToString
            resNames = myAssembly.GetManifestResourceNames()
            For cnt = 0 To resNames.GetUpperBound(0)

                ' The leading "*" matches any namespace prefix on the resource name; if several
                ' resources match, the last one in the list wins.
                If resNames(cnt) Like "*.layerstateoff.ico" Then
                    sr = myAssembly.GetManifestResourceStream(resNames(cnt))
                    i = New Icon(sr)
                    ' The stream is closed after the Icon is constructed from it.
                    sr.Close()
                    If Not i Is Nothing Then
                        _showLayerOffIcon = i
                    End If
                ElseIf resNames(cnt) Like "*.layerstateon.ico" Then
                    sr = myAssembly.GetManifestResourceStream(resNames(cnt))
                    i = New Icon(sr)
                    sr.Close()
                    If Not i Is Nothing Then
                        _showLayerOnIcon = i
                    End If
                ElseIf resNames(cnt) Like "*.ControlZone.ico" Then
                    sr = myAssembly.GetManifestResourceStream(resNames(cnt))
                    i = New Icon(sr)
                    sr.Close()
                    If Not i Is Nothing Then
                        _controlZoneLayerIcon = i
                    End If

                ElseIf resNames(cnt) Like "*.PipeLayerType.ico" Then
                    sr = myAssembly.GetManifestResourceStream(resNames(cnt))
                    i = New Icon(sr)
                    sr.Close()
                    If Not i Is Nothing Then
                        _pipeLayerIcon = i
                    End If

                ElseIf resNames(cnt) Like "*.MGRPLayer.ico" Then
                    sr = myAssembly.GetManifestResourceStream(resNames(cnt))
                    i = New Icon(sr)
                    sr.Close()
                    If Not i Is Nothing Then
                        _MGRPLayerIcon = i
                    End If
                End If
            Next
        Catch exp As Exception
            ' An exception stops the scan; icons loaded before it stay set and the rest stay
            ' Nothing.
            _ueh.HandleException(exp, True)
        End Try
    End Sub


    Public Sub SetMyColorTheme()
        Try
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try
    End Sub

    ''' <summary>
    ''' MyBase is not called, so MeasureItem event handlers are not raised; every row gets height
    ''' 20.
    ''' </summary>
    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
        e.ItemHeight = 20
    End Sub

    ''' <summary>
    ''' Callers use this to ask subscribers of the Shared RefreshLayers event to repopulate the
    ''' list.
    ''' </summary>
    Public Sub RefreshLayersCombo()
        Try
            RaiseEvent RefreshLayers()
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try

    End Sub

    Private Sub ctlLayerCombo_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles MyBase.DrawItem
        Try
            Dim g As Graphics = e.Graphics
            Dim bckBrush As SolidBrush
            Dim ForeBrush As Brush
            Dim font As Font
            Dim fontBrush As SolidBrush
            Dim layer As SMLayer
            ' With an empty list, e.Index is -1 and only the background is drawn. An item that
            ' is not an SMLayer makes this line throw, and the row is not drawn.
            If e.Index < 0 Then
                e.DrawBackground()
                Return
            End If
            ' A null or non-SMLayer item makes this cast throw, and the exception is handled
            ' below.
            layer = CType(Items(e.Index), SMLayer)

            ' The rectangle is inset 2 px on every side: bounds (0,0,200,20) give (2,2,196,16). It
            ' is filled as the row background and used to place the icons.
            Dim iconRect As New Rectangle(e.Bounds.Location.X + 2, e.Bounds.Y + 2, e.Bounds.Width - 4, e.Bounds.Height - 4)
            Dim extraStringOffset As Integer
            ' A new brush in the item's foreground color is created on every draw and disposed at
            ' the end of this method.
            fontBrush = Nothing
            If fontBrush Is Nothing Then
                fontBrush = New SolidBrush(e.ForeColor)
            ElseIf Not fontBrush.Color.Equals(e.ForeColor) Then
                fontBrush.Dispose()
                fontBrush = New SolidBrush(e.ForeColor)
            End If

            ' A selected row uses the system highlight-text brush on a Control-colored rectangle;
            ' other rows use the item color on white.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                ForeBrush = System.Drawing.SystemBrushes.HighlightText
                bckBrush = New SolidBrush(System.Drawing.SystemColors.Control)
            Else
                bckBrush = New SolidBrush(Color.White)
                ForeBrush = fontBrush
            End If
            font = Me.Font

            ' The full row is painted in the state's colors first, then the inset rectangle is
            ' painted over it.
            e.DrawBackground()
            e.Graphics.FillRectangle(bckBrush, iconRect)
            ' The state icon sits at iconRect.X + 5, and a type icon at iconRect.X + 26.
            If layer.LayerOn Then
                If _showLayerOnIcon IsNot Nothing Then
                    g.DrawIcon(_showLayerOnIcon, iconRect.X + 5, iconRect.Y - 1)
                End If

                ' MGRP is tested only inside the control-zone branch, so an SMMGRPLayer gets its
                ' own icon instead of the generic control-zone one.
                If TypeOf layer Is SMControlZoneLayer Then
                    If TypeOf layer Is SMMGRPLayer Then
                        If _MGRPLayerIcon IsNot Nothing Then
                            g.DrawIcon(_MGRPLayerIcon, iconRect.X + 10 + 16, iconRect.Y - 1)
                            ' The offset is set only when a type icon is actually drawn. With
                            ' bounds X = 0, the text starts at 25 without a type icon and at 51
                            ' with one.
                            extraStringOffset = 26
                        End If
                    Else
                        If _controlZoneLayerIcon IsNot Nothing Then
                            g.DrawIcon(_controlZoneLayerIcon, iconRect.X + 10 + 16, iconRect.Y - 1)
                            extraStringOffset = 26
                        End If
                    End If

                ElseIf TypeOf layer Is SMPipeLayer Then
                    If _pipeLayerIcon IsNot Nothing Then
                        g.DrawIcon(_pipeLayerIcon, iconRect.X + 10 + 16, iconRect.Y - 1)
                        extraStringOffset = 26
                    End If
                End If

            Else
                If _showLayerOffIcon IsNot Nothing Then
                    g.DrawIcon(_showLayerOffIcon, iconRect.X + 5, iconRect.Y - 1)
                End If

                If TypeOf layer Is SMControlZoneLayer Then
                    If TypeOf layer Is SMMGRPLayer Then
                        If _MGRPLayerIcon IsNot Nothing Then
                            g.DrawIcon(_MGRPLayerIcon, iconRect.X + 10 + 16, iconRect.Y - 1)
                            extraStringOffset = 26
                        End If
                    Else
                        If _controlZoneLayerIcon IsNot Nothing Then
                            g.DrawIcon(_controlZoneLayerIcon, iconRect.X + 10 + 16, iconRect.Y - 1)
                            extraStringOffset = 26
                        End If
                    End If

                ElseIf TypeOf layer Is SMPipeLayer Then
                    If _pipeLayerIcon IsNot Nothing Then
                        g.DrawIcon(_pipeLayerIcon, iconRect.X + 10 + 16, iconRect.Y - 1)
                        extraStringOffset = 26
                    End If
                End If
            End If
            ' The text is placed from e.Bounds, not iconRect, with the 2-px top inset.
            e.Graphics.DrawString(layer.Name, font, ForeBrush, e.Bounds.X + 25 + extraStringOffset, e.Bounds.Y + 2)
            e.DrawFocusRectangle()
            ' ForeBrush is not disposed, since it is either fontBrush or a shared system brush.
            bckBrush.Dispose()
            fontBrush.Dispose()
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try
    End Sub

End Class
