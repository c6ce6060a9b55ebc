Imports Fenlazo.Surveyor.SurveyorGraphics.Tools

Namespace GraphicObjects

    ''' <summary>
    ''' Carries the map edit mode and vertex mode to every map control: the events are shared,
    ''' so whatever instance publishes, every control that listens through any instance hears.
    ''' </summary>
    Public Class MapEditModeMGR

        ''' <summary>
        ''' These are kept in shared fields so every caller reads the same modes. The edit mode
        ''' starts as ViewMode and the vertex mode as None.
        ''' </summary>
        Private Shared s_lastMode As eMapHostApplicationMode = eMapHostApplicationMode.ViewMode
        Private Shared s_vertexMode As eVertexMode = eVertexMode.None

        ''' <summary>
        ''' These are shared events, so a handler added through any instance hears every publish.
        ''' The event keeps holding a handler until it is removed with RemoveHandler.
        ''' </summary>
        Public Shared Event PublishMapEditMode(ByVal mode As eMapHostApplicationMode)
        Public Shared Event PublishVertexModeChanged(ByVal source As Object, ByVal mode As eVertexMode)
        Public Shared Event PublishSystemProgramType(ByVal sender As Object, ByVal programType As eSystemProgramType)

        ''' <summary>The edit mode published last, by any manager.</summary>
        Public Shared ReadOnly Property LastPublishedEditMode() As eMapHostApplicationMode
            Get
                Return s_lastMode
            End Get
        End Property

        ''' <summary>
        ''' Setting this directly changes the mode without raising PublishVertexModeChanged, whereas
        ''' PublishGlobalVertexModeChange does both.
        ''' </summary>
        Public Shared Property CurrentVertexMode() As eVertexMode
            Get
                Return s_vertexMode
            End Get
            Set(ByVal value As eVertexMode)
                s_vertexMode = value
            End Set
        End Property

        Public Shared Sub PublishGlobalMapEditMode(ByVal sender As Object, ByVal mode As eMapHostApplicationMode)
            ' The mode is stored before the event is raised, so a handler that reads
            ' LastPublishedEditMode already sees the new mode. The event carries the mode but not
            ' the sender.
            s_lastMode = mode
            RaiseEvent PublishMapEditMode(mode)
        End Sub

        Public Shared Sub PublishGlobalVertexModeChange(ByVal sender As Object, ByVal mode As eVertexMode)
            ' The mode is stored first here too, so handlers reading CurrentVertexMode see the
            ' mode being published.
            s_vertexMode = mode
            RaiseEvent PublishVertexModeChanged(sender, mode)
        End Sub

        Public Shared Sub PublishGlobalSystemProgramType(ByVal sender As Object, ByVal programType As eSystemProgramType)
            ' The program type is only passed on, and nothing keeps it for later readers.
            RaiseEvent PublishSystemProgramType(sender, programType)
        End Sub

    End Class

    ''' <summary>Tells every layer list that the layers changed.</summary>
    Public Class LayerMGR

        Public Shared Event RefreshAllLayers(ByVal sender As Object)

        Public Shared Sub RefreshLayers(ByVal sender As Object)
            ' With no handlers attached, RaiseEvent does nothing.
            RaiseEvent RefreshAllLayers(sender)
        End Sub

    End Class

    ''' <summary>A zoom and the offset of the map at that zoom.</summary>
    Public Class ZoomTransform
        ''' <summary>
        ''' Both values are set only by the constructor, so a ZoomTransform never changes. A new
        ''' position or zoom needs a new instance.
        ''' </summary>
        Private m_transform As PointF
        Private m_zoom As Single

        Public Sub New(ByVal transform As PointF, ByVal zoomDecimal As Single)
            m_transform = transform
            m_zoom = zoomDecimal
        End Sub

        Public ReadOnly Property Transform() As PointF
            Get
                Return m_transform
            End Get
        End Property

        Public ReadOnly Property ZoomDecimal() As Single
            Get
                Return m_zoom
            End Get
        End Property
    End Class

    ''' <summary>A named view of the map.</summary>
    Public Class SMView
        Inherits SMNamedItem
        ''' <summary>
        ''' The zoom is fixed at construction, and the view exposes no setter for it.
        ''' </summary>
        Private m_zoom As ZoomTransform

        Public Sub New(ByVal name As String, ByVal zoom As ZoomTransform)
            MyBase.New(name)
            m_zoom = zoom
        End Sub

        Public ReadOnly Property ZoomTransform() As ZoomTransform
            Get
                Return m_zoom
            End Get
        End Property
    End Class

    ''' <summary>A list of map objects by key, shown in the object tree under its title.</summary>
    Public Class SMGraphicObjectList
        Inherits SMItemsCollection(Of SMGraphicObject)

        ''' <summary>
        ''' This is the text returned by ToString, which is what the object tree shows for the list.
        ''' </summary>
        Private m_title As String

        Public Sub New(ByVal title As String)
            m_title = title
        End Sub

        ''' <summary>
        ''' Each object is filed under its own Key.
        ''' </summary>
        Protected Overrides Function KeyOf(ByVal item As SMGraphicObject) As String
            Return item.Key
        End Function

        Public Overrides Function ToString() As String
            Return m_title
        End Function
    End Class

    Public Class SMModelSpaceObjects
        Inherits SMGraphicObjectList
        Public Sub New()
            ' Each of these subclasses only fixes the title its list shows in the tree.
            MyBase.New("Map Objects")
        End Sub
    End Class

    Public Class SMModelSpaceEntities
        Inherits SMGraphicObjectList
        Public Sub New()
            MyBase.New("Drawing Entities")
        End Sub
    End Class

    Public Class SMControllerBoundaries
        Inherits SMGraphicObjectList
        Public Sub New()
            MyBase.New("Controller Boundaries")
        End Sub
    End Class

    Public Class SMLocationBoundaries
        Inherits SMGraphicObjectList
        Public Sub New()
            MyBase.New("Location Boundaries")
        End Sub
    End Class

    Public Class SMSubGroupBoundaries
        Inherits SMGraphicObjectList
        Public Sub New()
            MyBase.New("Sub Group Boundaries")
        End Sub
    End Class

End Namespace
