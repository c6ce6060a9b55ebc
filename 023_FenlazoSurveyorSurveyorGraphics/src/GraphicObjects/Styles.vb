Imports System.Drawing.Drawing2D
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools

Namespace GraphicObjects

    ''' <summary>
    ''' SortedValuesByType orders by this value descending, so System (1) layers come before User
    ''' (0) layers.
    ''' </summary>
    Public Enum eLayerType
        User = 0
        System = 1
    End Enum

    ''' <summary>A map item known by its name, which it shows as its text (layers, styles, views, block categories).</summary>
    Public MustInherit Class SMNamedItem
        Private m_name As String

        Protected Sub New(ByVal name As String)
            m_name = name
        End Sub

        Public Property Name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        ''' <summary>
        ''' List and combo boxes show an item's ToString, so each item appears under its name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_name
        End Function
    End Class

    ''' <summary>A drawing layer: objects on a layer that is off are not drawn.</summary>
    Public Class SMLayer
        Inherits SMNamedItem
        Private m_type As eLayerType
        ''' <summary>
        ''' Layers start on; MapSurface.ChangeLayerState flips this flag and repaints.
        ''' </summary>
        Private m_on As Boolean = True

        Public Sub New(ByVal name As String, ByVal layerType As eLayerType)
            MyBase.New(name)
            m_type = layerType
        End Sub

        Public Property LayerType() As eLayerType
            Get
                Return m_type
            End Get
            Set(ByVal value As eLayerType)
                m_type = value
            End Set
        End Property

        Public Property LayerOn() As Boolean
            Get
                Return m_on
            End Get
            Set(ByVal value As Boolean)
                m_on = value
            End Set
        End Property
    End Class

    ''' <summary>A layer for pipes.</summary>
    Public Class SMPipeLayer
        Inherits SMLayer
        Public Sub New(ByVal name As String, ByVal layerType As eLayerType)
            MyBase.New(name, layerType)
        End Sub
    End Class

    ''' <summary>A layer for control zone boundaries.</summary>
    Public Class SMControlZoneLayer
        Inherits SMLayer
        Public Sub New(ByVal name As String, ByVal layerType As eLayerType)
            MyBase.New(name, layerType)
        End Sub
    End Class

    ''' <summary>A control zone layer for management group boundaries.</summary>
    Public Class SMMGRPLayer
        Inherits SMControlZoneLayer
        Public Sub New(ByVal name As String, ByVal layerType As eLayerType)
            MyBase.New(name, layerType)
        End Sub
    End Class

    Public Class SMLayers
        Inherits SMItemsCollection(Of SMLayer)

        ''' <summary>The system layers first, then the user layers, each sorted by name.</summary>
        Public ReadOnly Property SortedValuesByType() As SMLayer()
            Get
                ' Ties on type are broken by name with a case-insensitive ordinal compare: a
                ' system layer A with user layers b and a2 gives A, a2, b. ToArray builds a new
                ' array on each read, so reordering it leaves the collection as it was.
                Return Values.OrderByDescending(Function(l) l.LayerType).ThenBy(Function(l) l.Name, StringComparer.OrdinalIgnoreCase).ToArray()
            End Get
        End Property
    End Class

    ''' <summary>How a map object is drawn: its layer, colours, line and text.</summary>
    Public Class SMGraphicStyle
        Inherits SMNamedItem
        Private m_layer As SMLayer
        ''' <summary>
        ''' Defaults: black lines one unit wide and solid, black text 10 high, and a white fill
        ''' colour with filling off.
        ''' </summary>
        Private m_lineColor As Color = Color.Black
        Private m_fillColor As Color = Color.White
        Private m_textColor As Color = Color.Black
        Private m_fill As Boolean
        Private m_lineWidth As Single = 1
        Private m_textHeight As Single = 10
        Private m_dashStyle As DashStyle = DashStyle.Solid

        Public Sub New()
            MyBase.New("")
        End Sub

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub

        Public Property Layer() As SMLayer
            Get
                Return m_layer
            End Get
            Set(ByVal value As SMLayer)
                m_layer = value
            End Set
        End Property

        Public Property LineColor() As Color
            Get
                Return m_lineColor
            End Get
            Set(ByVal value As Color)
                m_lineColor = value
            End Set
        End Property

        Public Property FillColor() As Color
            Get
                Return m_fillColor
            End Get
            Set(ByVal value As Color)
                m_fillColor = value
            End Set
        End Property

        Public Property TextColor() As Color
            Get
                Return m_textColor
            End Get
            Set(ByVal value As Color)
                m_textColor = value
            End Set
        End Property

        Public Property Fill() As Boolean
            Get
                Return m_fill
            End Get
            Set(ByVal value As Boolean)
                m_fill = value
            End Set
        End Property

        Public Property LineWidth() As Single
            Get
                Return m_lineWidth
            End Get
            Set(ByVal value As Single)
                m_lineWidth = value
            End Set
        End Property

        Public Property TextHeight() As Single
            Get
                Return m_textHeight
            End Get
            Set(ByVal value As Single)
                m_textHeight = value
            End Set
        End Property

        Public Property DashStyle() As DashStyle
            Get
                Return m_dashStyle
            End Get
            Set(ByVal value As DashStyle)
                m_dashStyle = value
            End Set
        End Property

        ''' <summary>Transparency of the line, 0 (clear) to 255 (solid): the alpha of LineColor.</summary>
        Public Property LineTransparency() As Integer
            Get
                Return m_lineColor.A
            End Get
            Set(ByVal value As Integer)
                ' FromArgb keeps the red, green and blue of the line colour and takes the value as
                ' alpha: red at 128 becomes half-transparent red. A value outside 0 to 255 makes
                ' FromArgb throw.
                m_lineColor = Color.FromArgb(value, m_lineColor)
            End Set
        End Property

        ''' <summary>Transparency of the fill, 0 (clear) to 255 (solid): the alpha of FillColor.</summary>
        Public Property FillTransparency() As Integer
            Get
                Return m_fillColor.A
            End Get
            Set(ByVal value As Integer)
                ' As for the line, only the alpha of the fill colour changes and its red, green
                ' and blue stay.
                m_fillColor = Color.FromArgb(value, m_fillColor)
            End Set
        End Property

        Public Function Clone() As SMGraphicStyle
            ' Colours, widths, flags and dash style are copied, but the copy refers to the same
            ' SMLayer object, so turning that layer off affects both styles.
            Return CType(Me.MemberwiseClone(), SMGraphicStyle)
        End Function
    End Class

    Public Class SMNamedStyles
        Inherits SMItemsCollection(Of SMGraphicStyle)

        ''' <summary>A replaced or added style under that name.</summary>
        Default Public Overloads Property Item(ByVal key As String) As SMGraphicStyle
            Get
                Return MyBase.Item(key)
            End Get
            Set(ByVal value As SMGraphicStyle)
                ' Removing an existing entry first leaves a single style under the name before Add
                ' stores the new one.
                If Contains(key) Then Remove(key)
                Add(value, key)
            End Set
        End Property

        ''' <summary>A copy holding copies of the styles.</summary>
        Public Function Clone() As SMNamedStyles
            Dim c As New SMNamedStyles
            ' Each style is cloned, so editing the copy's styles leaves the originals alone,
            ' though they still share their layers; keys are added in the order of m_keys.
            For Each k As String In m_keys
                c.Add(m_items(k).Clone(), k)
            Next
            Return c
        End Function
    End Class

End Namespace
