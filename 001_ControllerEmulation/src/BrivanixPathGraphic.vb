Imports System.Math
Imports L337Toolkit

#Region "BrivanixPathGraphic Class"
''' <summary>
''' Base for path shapes. GPath holds the stored geometry and GPathTransformed is what Draw and
''' DrawSelected paint. Rotate and scale write only GPathTransformed. TranslatePath and the
''' UpdateGPath overloads replace or move GPath and keep PathPoints and PointTypes in step with it.
''' </summary>
Public MustInherit Class BrivanixPathGraphic
    Inherits BrivanixGraphicObject

#Region "Member Variables"
    Dim mOrigin As PointF       'origin of path
    Dim mIsClosed As Boolean    'flag for closed profile
    Dim mLength As Double       'lenght of path
    Dim mArea As Double         'area
    Dim mIsSpline As Boolean    'spline path flag
    Dim mPathPts() As PointF    'the path points
    Dim mPtTypes() As Byte      'array of point types
    Dim mPtList As Object       'linked list of path points
    Dim mGPath As Drawing2D.GraphicsPath    'graphic path object
    Dim mGPathTrans As Drawing2D.GraphicsPath   'modified graphic path with transform applied
    Dim ExpHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("SMPathGraphic")
    Public DrawDataPoints As Boolean 'toggle draw datapoints
#End Region

#Region "Constructors"
    ''' <summary>
    ''' When ptList has three or more points, UpdateGPath builds a closed polygon from them.
    ''' </summary>
    Public Sub New(ByVal ptList As PointList)
        'new instance from existing point list
        mPtList = ptList
        UpdateGPath(ptList)
    End Sub

    Public Sub New()
        'initialize linked point list
        mPtList = New PointList
    End Sub
#End Region

#Region "Properties"
    Public Property Origin() As PointF  'origin 
        Get
            Return mOrigin
        End Get
        Set(ByVal Value As PointF)
            mOrigin = Value
        End Set
    End Property

    Public Overridable Property IsSpline() As Boolean
        Get
            'flag indicates curve-fit spline
            Return mIsSpline
        End Get
        Set(ByVal Value As Boolean)
            mIsSpline = Value
        End Set
    End Property

    Public Overridable Property GPath() As Drawing2D.GraphicsPath
        Get
            Return mGPath
        End Get
        Set(ByVal Value As Drawing2D.GraphicsPath)
            ' Setting GPath also copies its bounds into X, Y, Width and Height; a Nothing value
            ' throws at GetBounds.
            mGPath = Value
            'calculate the boundingbox of the path
            Dim rect As RectangleF
            rect = mGPath.GetBounds
            X = rect.Left
            Y = rect.Top
            Width = rect.Width
            Height = rect.Height
        End Set
    End Property

    Public Property IsClosed() As Boolean
        Get
            Return mIsClosed
        End Get
        Set(ByVal Value As Boolean)
            mIsClosed = Value
        End Set
    End Property

    Public Overridable Property GPathTransformed() As Drawing2D.GraphicsPath
        Get
            Return mGPathTrans
        End Get
        Set(ByVal Value As Drawing2D.GraphicsPath)
            mGPathTrans = Value
        End Set
    End Property

    Public Property PointTypes() As Byte()
        'point types of the spline path
        Get
            Dim ptts() As Byte
            Try
                ptts = mPtTypes
            Catch ex As Exception
            End Try
            Return ptts
        End Get
        Set(ByVal Value As Byte())
            mPtTypes = Value
        End Set
    End Property

    Public Property PathPoints() As PointF()
        Get
            Dim ptts() As PointF
            Try
                ptts = mPathPts
            Catch ex As Exception
            End Try
            Return ptts
        End Get
        Set(ByVal Value As PointF())
            mPathPts = Value
        End Set
    End Property

    Public Overridable Property Length() As Double    'length of path
        Get
            Return mLength
        End Get
        Set(ByVal Value As Double)
            mLength = Value
        End Set
    End Property

    Public Overridable Property Area() As Double
        Get
            Return mArea
        End Get
        Set(ByVal Value As Double)
            mArea = Value
        End Set
    End Property

    Public Property Points() As PointList
        'actual defined point collection, no additional points calculated for curve fit
        Get
            Points = mPtList
        End Get
        Set(ByVal Value As PointList)
            mPtList = Value
        End Set
    End Property
#End Region

    Public Overridable Sub RemovePt(ByVal pt As PointF)
        Points.RemovePoint(pt)
    End Sub

    ''' <summary>
    ''' Returns True only when GPath has at least two points and as many types as points. With a
    ''' one-point GPath or no GPath, it tries to rebuild GPath and returns whether that worked.
    ''' </summary>
    Public Function IsValidPath() As Boolean
        If Not GPath Is Nothing Then
            'verify path
            If GPath.PathPoints.GetUpperBound(0) > 0 Then
                'must be more than 1 point to draw something
                '.GetBounds crashes the app if
                'it can't make a rectangle based on the supplied points
                If GPath.PathData.Types.GetUpperBound(0) > 0 Then
                    'types array must >= 2 members for .GetBounds to work!
                    If GPath.PathData.Types.GetUpperBound(0) = GPath.PathPoints.GetUpperBound(0) Then
                        'make sure we have a valid path
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                ' GPath holds a single point, so it is rebuilt from Points with default types:
                ' Start followed by Bezier3 entries.
                If Points.Count > 0 Then
                    'no graphics path to work with
                    ReDim PathPoints(Points.Count - 1)
                    ReDim PointTypes(Points.Count - 1)

                    'load the array and try to make a path
                    PathPoints = Points.ToPtArray
                    PointTypes = AddDefaultPointTypes(Points.Count - 1)

                    'now try to make a path
                    If UpdateGPath(PathPoints, PointTypes) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Else
            'we have point data, but no gpath, get the shape!
            If UpdateGPath(PathPoints, PointTypes) Then
                ' With no GPath yet, one is built from PathPoints and PointTypes. Fewer than two
                ' points or arrays of different lengths give False.
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Overrides Sub RotateObject(ByVal rotVal As Single, ByVal rotPt As PointF)
        'point of reference to use for rotating the object
        Try
            Dim mtrx As New System.Drawing.Drawing2D.Matrix
            'rotate the path, not rotate the entire object. 
            mtrx.RotateAt(rotVal, rotPt, Drawing2D.MatrixOrder.Append)
            ' The rotation is applied to a copy, so GPath keeps the unrotated geometry and only
            ' GPathTransformed shows the result. The angle is in degrees, as Matrix.RotateAt takes
            ' it.
            Dim MyPath As System.Drawing.Drawing2D.GraphicsPath = GPath.Clone

            MyPath.Transform(mtrx)
            GPathTransformed = MyPath

            mtrx.Dispose()

        Catch ex As Exception

            Dim handler As New UnexpectedExceptionHandler("SMPathGraphic")
            handler.HandleException(ex, True)
        End Try
    End Sub

    Public Overrides Function GetPosition() As PointF
        Try
            If Not GPath Is Nothing Then
                Dim bounds As RectangleF
                ' The position is the top-left corner of the path's bounds. Any failure, including
                ' a path that cannot be built, yields (0,0).
                bounds = GPath.GetBounds
                Return bounds.Location
            Else
                'try to make a shape outa this puppy,
                UpdateGPath(mPtList, mPtTypes)
                Dim bounds As RectangleF
                bounds = GPath.GetBounds
                Return bounds.Location
            End If
        Catch e As Exception
            'nada!
            Return New PointF(0, 0)
        End Try

    End Function

    Public Overrides Sub SetPosition(ByVal pt As PointF)
        Try
            If Not GPath Is Nothing Then
                'calculate new position for the object and translate the path
                Dim bounds As RectangleF
                bounds = GPath.GetBounds
                ' This delta brings the top-left corner of the bounds onto pt. Example: bounds at
                ' (10,20) and pt (15,5) give a move of (5,-15).
                Dim deltaX As Single = pt.X - bounds.Left
                Dim deltaY As Single = pt.Y - bounds.Top

                TranslatePath(deltaX, deltaY)
            Else
                'we're moving an entity with the point disk, not spline, so
                'the GPath hasnt bin created yet!
                If IsValidPath() Then
                    'calculate new position for the object and translate the path
                    Dim bounds As RectangleF
                    bounds = GPath.GetBounds
                    Dim deltaX As Single = pt.X - bounds.Left
                    Dim deltaY As Single = pt.Y - bounds.Top

                    TranslatePath(deltaX, deltaY)
                End If
            End If
        Catch ex As Exception
            'what me worry?
        End Try
    End Sub

    Function GetCurveFitPoints(ByVal pathDat As Drawing2D.PathData, _
                               ByVal blnCloseCurve As Boolean) As Drawing2D.PathData
        ' Returns Nothing when IsSpline is False, because the function ends without a Return, and
        ' also when reading the path data throws.
        Try
            'update length
            If IsSpline Then
                'remove the extra points on our spline so 
                'the curve fit algoritm works properly
                Dim tempPathData As New Drawing2D.PathData
                Dim plCurvePtList As PointList = New PointList
                Dim ptTypeList As PointTypeList = New PointTypeList
                Dim intCounter As Integer
                'get the points
                For intCounter = 0 To pathDat.Points.GetUpperBound(0) Step 3
                    plCurvePtList.Add(pathDat.Points(intCounter))
                    ptTypeList.Add(pathDat.Types(intCounter))
                Next
                ' Repeating point 0 at the end makes the fitted curve return to its start.
                If blnCloseCurve Then
                    plCurvePtList.Add(pathDat.Points(0))
                    ptTypeList.Add(Drawing2D.PathPointType.Bezier)
                End If
                tempPathData.Points = plCurvePtList.ToPtArray
                tempPathData.Types = ptTypeList.ToPtTypeArray
                Return tempPathData
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Appends a copy of the first point, with newType, to copies of PathPoints and PointTypes.
    ''' Only the straight-line branch uses those copies; the spline branch rebuilds from the
    ''' on-curve points of GPath instead.
    ''' </summary>
    Private Function ModifyPathData(ByVal newType As Byte, _
                             ByVal blnIsSpline As Boolean) As Boolean
        Dim ptlist As New PointList
        Dim typelist As New PointTypeList
        'make copies
        ptlist.AddPoints(Me.PathPoints)
        ' PathPoints must hold at least one point; an empty or missing array throws here, outside
        ' the Try.
        ptlist.Add(Me.PathPoints(0))
        typelist.AddPointTypes(Me.PointTypes)
        typelist.Add(newType)

        'rebuild the point collection
        Dim pts() As PointF = ptlist.ToPtArray
        Dim ptTypes() As Byte = typelist.ToPtTypeArray

        Try
            'dang, this code still isnt perfect. you can get disjointed ptsets.

            Dim newGpath As New Drawing2D.GraphicsPath

            If blnIsSpline Then

                Dim gpathdata As New Drawing2D.PathData
                gpathdata = GetCurveFitPoints(Me.GPath.PathData, True)

                If Not gpathdata Is Nothing Then
                    ' AddCurve draws a cardinal spline through the points, so the rebuilt path
                    ' passes through each kept point rather than treating them as control points.
                    newGpath.AddCurve(gpathdata.Points)

                    GPath = newGpath
                    ' GPath and GPathTransformed end up as the same object.
                    GPathTransformed = GPath
                    Return True
                Else
                    Return False
                End If
            Else
                Me.GPath = New Drawing2D.GraphicsPath(pts, ptTypes)
                Me.GPathTransformed = Me.GPath
                Return True
            End If
        Catch ex As Exception
            ExpHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' mt is passed on to UpdateArea, where it transforms the region scans.
    ''' </summary>
    Public Sub ClosePath(ByVal mt As Drawing2D.Matrix)
        'closes the GPath
        If Not Me.IsSpline Then
            'determine if already closed
            If EmuDeclarations.ArePointsEqual(Me.PathPoints(Me.PathPoints.GetUpperBound(0)), Me.PathPoints(0)) = False Then
                'dont add the line, just close the polygon.
                'old was causing bad region calcs! (region defined by previous path wasnt widened, thus incorrect
                Dim newType As Drawing2D.PathPointType = Drawing2D.PathPointType.Line
                ' On success GPath is rebuilt with the first point repeated as a line end. Its
                ' figure is then closed, so fill and region calculations see an enclosed shape.
                If ModifyPathData(newType, False) = True Then
                    Me.GPath.CloseFigure()
                    Me.GPathTransformed = Me.GPath
                    Me.Rectangle = Me.GPath.GetBounds
                    Me.IsClosed = True
                    Me.UpdateLength()
                    Me.UpdateArea(mt)
                Else
                    MsgBox("Error closing path!", MsgBoxStyle.Information)
                End If
            End If
        Else
            'determine if already closed
            If EmuDeclarations.ArePointsEqual(Me.PathPoints(Me.PathPoints.GetUpperBound(0)), Me.PathPoints(0)) = False Then
                'violates input rules, add the closing points and assign the closed flag
                'necessary to ensure closing shape will work!
                Dim newType As Drawing2D.PathPointType = Drawing2D.PathPointType.Bezier
                If ModifyPathData(newType, True) = True Then
                    'try to close the figure one more time
                    Me.GPath.CloseFigure()
                    Me.GPathTransformed = Me.GPath
                    Me.Rectangle = Me.GPath.GetBounds
                    Me.IsClosed = True
                    Me.UpdateLength()
                    Me.UpdateArea(mt)
                Else
                    MsgBox("Error closing path!", MsgBoxStyle.Information)
                End If
            End If
            ' This runs whether or not the end points matched, so a spline path always leaves here
            ' marked closed, with length, area and Rectangle recomputed.
            Me.GPath.CloseFigure()
            Me.GPathTransformed = Me.GPath
            Me.Rectangle = Me.GPath.GetBounds
            Me.IsClosed = True
            Me.UpdateLength()
            Me.UpdateArea(mt)
        End If


    End Sub

    Public Overridable Sub UpdateLength()
        'updates the length of the path
        Try
            If Not Me.GPath Is Nothing Then
                'exit if there are no line segments
                If Me.GPath.PathData.Points.GetUpperBound(0) <= 0 Then Exit Sub
                'could have points associated with it without forming the actual shape.
                Dim i As Integer
                Dim sum As Double
                Dim dx As Double
                ' Sums the straight distances between consecutive stored path points. For Bezier
                ' data the control points are included, so the result is the length of the control
                ' polygon. Example: (0,0), (3,4), (3,10) give 5 + 6 = 11.
                For i = 0 To Me.GPath.PathData.Points.GetUpperBound(0) - 1
                    'are we on last point, or does one exist?
                    dx = SMVector.ReturnDistance(Me.GPath.PathData.Points(i), _
                                        Me.GPath.PathData.Points(i + 1))
                    sum = sum + dx
                Next
                ' Rounded to two decimals; any failure sets 0.
                Me.Length = System.Math.Round(sum, 2)
            End If
        Catch exp As Exception
            Me.Length = 0.0
        End Try
    End Sub

    ''' <summary>
    ''' The area is the summed area of the region scan rectangles after transforming by mt. Filled
    ''' or closed paths count their interior; open unfilled paths count the band covered by the pen
    ''' stroke.
    ''' </summary>
    Public Overridable Sub UpdateArea(ByVal mt As Drawing2D.Matrix)
        ' This local shadows the Area property; the result is written to Me.Area at the end.
        Dim Area As Double
        'graphic paths can be open or closed.
        'allow calc of open areas thats have a fill color
        Try
            If Me.GraphicProperties.Fill = True Or Me.IsClosed Then
                'this is a closed sub pth, is this a polygon?
                If IsValidPath() = True Then
                    'more than two points required to create area!
                    'test for the region type
                    If Me.GPath.PathPoints.GetUpperBound(0) > 1 Then
                        'its allowed to be complex if we arent working with a spline
                        'but all its loops must be inpolygon functions
                        'calc everything from the spline function
                        Dim region As New Region(Me.GPath)
                        Dim scanUnit(), rectUnit As RectangleF
                        scanUnit = region.GetRegionScans(mt)
                        For Each rectUnit In scanUnit
                            Area = Area + rectUnit.Width * rectUnit.Height
                        Next
                        region.Dispose()
                    Else
                        Me.Area = 0
                        Exit Sub
                    End If
                Else
                    'path wasnt valid, calc fielure!
                    If IsValidPath() Then
                        'we're hittesting an open path or line!!!
                        'create a temporary path for hit-testing
                        Dim tempPath As Drawing2D.GraphicsPath = Me.GPath.Clone
                        Dim pen As New Pen(GraphicProperties.LineColor, _
                                            GraphicProperties.LineWidth)
                        pen.DashStyle = GraphicProperties.DashStyle
                        ' Widening with the line width and dash style turns the outline into a
                        ' fillable band, so the result is the stroked area.
                        tempPath.Widen(pen)

                        Dim region As New Region(tempPath)
                        Dim scanUnit(), rectUnit As RectangleF
                        scanUnit = region.GetRegionScans(mt)
                        For Each rectUnit In scanUnit
                            Area = Area + rectUnit.Width * rectUnit.Height
                        Next
                        pen.Dispose()
                        region.Dispose()
                        tempPath.Dispose()
                    End If
                End If
            Else
                'fill color is not enabled for open shapes, calc area
                'based on the widened path data
                If IsValidPath() Then
                    'create a temporary path for hit-testing
                    Dim tempPath As Drawing2D.GraphicsPath = Me.GPath.Clone
                    Dim pen As New Pen(GraphicProperties.LineColor, _
                                        GraphicProperties.LineWidth)
                    ' If widening fails, the region is built from the unwidened path.
                    Try
                        tempPath.Widen(pen)
                    Catch ex2 As Exception
                        'widen failed, ignore!
                    End Try


                    Dim region As New Region(tempPath)
                    Dim scanUnit(), rectUnit As RectangleF
                    scanUnit = region.GetRegionScans(mt)
                    For Each rectUnit In scanUnit
                        Area = Area + rectUnit.Width * rectUnit.Height
                    Next
                    pen.Dispose()
                    region.Dispose()
                    tempPath.Dispose()
                End If
            End If
            Me.Area = Area
        Catch ex As Exception
            Me.Area = 0.0
        End Try
    End Sub

    Public Sub ScalePath(ByVal xScale As Single, _
                         ByVal yScale As Single, _
                         ByVal refPt As PointF)
        'reference point to use for sitespace calculation
        'determines how much linear displacement is required
        'along X and Y
        Dim scaleX, scaleY As Single
        'get delta X and Y for reference point specified
        'mouse loc is reference pt on page

        Dim mtrx As New Drawing2D.Matrix
        Dim gPathModified As New Drawing2D.GraphicsPath
        gPathModified = GPath.Clone

        'put scale range restrictions here
        If xScale < 0.2 Then xScale = 0.2
        If yScale < 0.2 Then yScale = 0.2

        If xScale > 10.0 Then xScale = 10.0
        If yScale > 10.0 Then yScale = 10.0

        scaleX = -refPt.X
        scaleY = -refPt.Y

        'scale relative to the drawing reference point
        mtrx.Translate(scaleX, scaleY)
        mtrx.Scale(xScale, yScale, Drawing2D.MatrixOrder.Append)
        mtrx.Translate(-scaleX, -scaleY, Drawing2D.MatrixOrder.Append)

        'scale about origin by transforming gpath to conformal coordinate system
        gPathModified.Transform(mtrx)
        ' Only GPathTransformed changes; GPath keeps the unscaled geometry.
        GPathTransformed = gPathModified
        mtrx.Dispose()

    End Sub

    Public Sub ScalePath(ByVal xScale As Single, _
                         ByVal yScale As Single)
        'this method scales about object origin (i.e. x=0, y=0 of the object [upper left corner of bounding rect])
        Dim scaleX, scaleY As Single
        'get delta X and Y for reference point specified
        'mouse loc is reference pt on page

        Dim mtrx As New Drawing2D.Matrix
        Dim gPathModified As New Drawing2D.GraphicsPath
        gPathModified = GPath.Clone

        'put scale range restrictions here
        If xScale < 0.2 Then xScale = 0.2
        If yScale < 0.2 Then yScale = 0.2

        If xScale > 10.0 Then xScale = 10.0
        If yScale > 10.0 Then yScale = 10.0

        ' Here s is minus the bounds origin, so the fixed point is the top-left corner of the
        ' bounding rectangle. Example: with bounds at (10,20) and scale 2, (10,20) stays and
        ' (15,20) moves to (20,20).
        scaleX = -gPathModified.GetBounds.X
        scaleY = -gPathModified.GetBounds.Y

        'scale relative to the drawing reference point
        mtrx.Translate(scaleX, scaleY)
        mtrx.Scale(xScale, yScale, Drawing2D.MatrixOrder.Append)
        mtrx.Translate(-scaleX, -scaleY, Drawing2D.MatrixOrder.Append)

        'scale about origin by transforming gpath to conformal coordinate system
        gPathModified.Transform(mtrx)
        GPathTransformed = gPathModified
        mtrx.Dispose()

    End Sub

    Public Sub TranslatePath(ByVal dx As Single, ByVal dy As Single)
        'will move entire object by the specified deltas
        'we will use this method when moving the object

        Dim mtrxTranslate As New Drawing2D.Matrix

        Try
            mtrxTranslate.Translate(dx, dy)
            ' Unlike rotate and scale, this moves GPath itself. PathPoints, PointTypes and
            ' Rectangle are then read back from it so they stay in step. GPathTransformed moves
            ' too only when it refers to the same path object.
            GPath.Transform(mtrxTranslate)
            PathPoints = GPath.PathPoints
            PointTypes = GPath.PathTypes
            Me.Rectangle = GPath.GetBounds
            mtrxTranslate.Dispose()
        Catch ex As Exception
            Dim handler As New UnexpectedExceptionHandler("SMPathGraphic")
            handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the segment of oent's path nearest to pickPt, inserts pickPt between that segment's
    ''' two points and rebuilds oent's path. Returns the segment's two indices, or {-1, -1} when no
    ''' segment is near enough or an error occurs.
    ''' </summary>
    Public Function RefineSegmentInPointArray(ByVal pickPt As PointF, _
                                               ByVal distTolerance As Single, _
                                               ByRef oent As BrivanixPathGraphic, _
                                               ByRef foundPts As PointF(), _
                                               ByRef newPtType As Byte) As Integer()
        'used to find a 
        'search through the passed point collection
        'if the distToLine test finds the pt, add it to the point array,
        'and set the found flag,
        'return the index for the point found
        'effectively adds a point to a pointCol if pickpt distToLine from line is
        'less than previously established distTolerance value
        '4/17/01 modified to add point after reading prev type for line seg
        Dim myCollection As New Collection  'auto coll for distTol values
        Dim segKey, newKey As String
        Dim d, distToLine As Single
        Dim validsegpts As PointF()
        Dim tempPt As PointF
        Dim idx As Integer
        Dim newline As Boolean = False

        Dim indexVals As Integer()
        Dim newPtArrayList As PointF()
        Dim pt0, px As PointF
        Dim xseg, yseg As Single
        Dim insertedType As Byte

        Dim segpts As PointList
        Dim stringVals() As String
        Dim found As Boolean


        tempPt = pickPt
        Try
            'get the target entitys path data
            Dim ptCol As PointF() = oent.GPath.PathPoints
            Dim ptTypes() As Byte = oent.GPath.PathData.Types
            ' On the last index pt0 and px keep the previous segment's values, so the final
            ' segment is tested twice and no segment wraps back to point 0.
            For idx = 0 To ptCol.GetUpperBound(0)
                'get the descrete line seg points
                If idx <> ptCol.GetUpperBound(0) Then
                    'not last line segment
                    pt0 = ptCol(idx)
                    'get descrete line segment points
                    px = ptCol(idx + 1)
                    'make key
                    newKey = idx.ToString + "-" + (idx + 1).ToString
                End If
                'this wouldnt have been a problem if I had added the points
                'in the creation sequence and deleted them in negative order
                'looks like screwed up point indexing is causing the problem
                'stepping thru the code line by line worked, I add the points in
                'the pointlist that contains the modified point values in the proper order!

                'do the actual testing
                xseg = px.X - pt0.X 'x dist between two consecutive points
                yseg = px.Y - pt0.Y 'y dist between two consecutive points
                ' A pick counts when it is closer to the line than distTolerance, whatever the
                ' segment's length.

                distToLine = SMVector.DistPointToLine(tempPt.X, tempPt.Y, 0, _
                                            pt0.X, pt0.Y, 0, _
                                            xseg, yseg, 0, newline)

                ' Only hits for which DistPointToLine leaves newline False are counted.
                If distToLine < distTolerance AndAlso newline = False Then
                    'its on the line, add the points to our entity and return the proper index
                    Dim pauses() As PointF = New PointF() {pt0, tempPt, px}
                    validsegpts = pauses

                    ' The collection holds one entry, the nearest hit so far; a nearer segment
                    ' replaces it together with segKey.
                    If myCollection.Count = 0 Then
                        myCollection.Add(distToLine, newKey, Nothing, Nothing)
                        segKey = newKey
                        d = distToLine
                    ElseIf distToLine < CDbl(myCollection(1)) Then
                        myCollection = New Collection
                        myCollection.Add(distToLine, newKey, Nothing, Nothing)
                        segKey = newKey
                    End If
                    found = True
                    ' foundPts receives the triple of the segment currently held as nearest.
                    If segKey = newKey Then foundPts = validsegpts
                End If
            Next

            'could have found a valid seg, or not
            If found Then
                'we found a pt, get the vertex array and start
                'manip it with the needed index values.
                stringVals = Split(segKey, "-", -1, CompareMethod.Text)
                newPtType = insertedType    'send back the type for use in create state
                'reparse our segments
                segpts = New PointList
                segpts.AddPoints(ptCol)
                segpts.InsertAt(stringVals(1), tempPt)
                'insert new type at segtype index-0=1
                Dim mList As New ArrayList
                mList.AddRange(ptTypes)
                ' The new point takes the type of the segment's first point. A Start type becomes
                ' Line, so the figure keeps a single start.
                newPtType = ptTypes(stringVals(0))
                If newPtType = Drawing2D.PathPointType.Start Then
                    'setting to anything but lineto (1) will screw mod oper!
                    newPtType = Drawing2D.PathPointType.Line
                End If
                mList.Insert(stringVals(1), newPtType)

                ' This array has one slot more than the old types array, matching the inserted
                ' point.
                Dim newByteArray(ptTypes.GetUpperBound(0) + 1) As Byte
                'copy the contents from our list to the array

                mList.CopyTo(newByteArray, 0)
                'recreate our path
                newPtArrayList = segpts.ToPtArray
                'again - tracks are nuggies, update the length
                'before swapping pathLength = 0
                'swap paths
                oent.UpdateLength()
                ' Length is recalculated from the new path after this swap.
                oent.GPath = New Drawing2D.GraphicsPath(newPtArrayList, newByteArray)
                oent.UpdateLength()
                oent.GPathTransformed = oent.GPath
                oent.Rectangle = oent.GPath.GetBounds
                'as a nasty alert against programming future mods - dont update point
                'types for a profile unless it has bin previously created!
                indexVals = New Integer() {stringVals(0), stringVals(1)}
                Return indexVals
            Else
                indexVals = New Integer() {-1, -1}
                Return indexVals
            End If
        Catch ex As Exception
            Dim handler As New UnexpectedExceptionHandler("SMPathGraphic")
            handler.HandleException(ex, True)
            indexVals = New Integer() {-1, -1}
            Return indexVals
        End Try
    End Function

    Public Overridable Sub SetGraphicProperties(ByVal grProps As EmuGraphicStyle2)
        Me.GraphicProperties = grProps
    End Sub

    ''' <summary>
    ''' With GPath Nothing, the function ends without a Return and gives False.
    ''' </summary>
    Public Overrides Function HitTest(ByVal pt As PointF) As Boolean
        'allows checking of line segments for hittest functionality
        Try

            Dim gp As New Drawing2D.GraphicsPath
            If Not GPath Is Nothing Then
                'we must have at least two points and one line seg for a linHitTest
                If GPath.PathPoints.GetUpperBound(0) = 1 Then
                    ' A two-point path is tested as a segment. A hit needs a distance within half
                    ' the line width and useLine left False.
                    Dim distToLine, refLineLength As Single
                    Dim useLine As Boolean
                    Dim shortLine As SMVector
                    Dim dx, dy As Single
                    shortLine = New SMVector(GPath.PathPoints(0), GPath.PathPoints(1))
                    dx = GPath.PathPoints(1).X - GPath.PathPoints(0).X
                    dy = GPath.PathPoints(1).Y - GPath.PathPoints(0).Y
                    'and the point is within the blue path, the test is within the zone
                    refLineLength = CSng((GraphicProperties.LineWidth / 2))
                    'following calls a modified version DistToLine that returns the pt that determines the
                    'shortest line based on mouse click ('clickPt') ref ptA
                    'but we want to do a hit test on the segment, not the shortest line to the pt
                    'the point does not lie along the specified segment
                    distToLine = SMVector.DistPointToLine(pt.X, pt.Y, 0, _
                                                          GPath.PathPoints(0).X, GPath.PathPoints(0).Y, 0, _
                                                          dx, dy, 0, useLine)
                    If distToLine <= refLineLength Then
                        'its inside the outer line seg,
                        If Not useLine Then
                            'but not inside the line
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        'its outside the outer linsegment
                        Return False
                    End If
                End If
                'blue path is the path max and min fit to
                gp.Dispose()
                gp = GPath.Clone
                ' Filled paths are hit anywhere inside. Unfilled paths are hit only within a pen
                ' 1.35 times the line width around the outline; for example, a line width of 2
                ' gives a 2.7-unit pen.
                If Me.GraphicProperties.Fill Then
                    Dim rgn As New Region(Me.GPath)
                    Dim hit As Boolean = rgn.IsVisible(pt)
                    rgn.Dispose()
                    gp.Dispose()
                    Return hit
                Else
                    'No Fill, spline criteria calcs the gr props
                    Dim pn As New Pen(Color.Blue, Me.GraphicProperties.LineWidth * 1.35)
                    Dim hit As Boolean = gp.IsOutlineVisible(pt, pn)
                    pn.Dispose()
                    gp.Dispose()
                    Return hit
                End If
            Else
                gp.Dispose()
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This only appends to Points; GPath stays as it was until an UpdateGPath overload runs.
    ''' </summary>
    Public Overridable Sub AddPt(ByVal pt As PointF)
        'add and update rendering of the path connecting each consecutive point
        'in our PointList with a linesegment so we can see it on the screen
        If Points Is Nothing Then
            Points = New PointList
        End If

        Points.Add(pt)
    End Sub

    'how would be go go about starting from a point arrown and rotated
    'create a path using only the AddPt method
    Public Sub UpdateGPath()
        'Modified 15-OCT-2001
        'this sub needs to erase the gpath if there isnt sufficient
        'gpath members to create a line! comment me out as below and arrown ask why the contextmenus go away
        'once the Gpath is removed from the point.

        Try

            'af the number of points exceeds 2, make a path and update it!
            If Not Points Is Nothing Then
                ' With fewer than two points, the existing GPath, arrays and Rectangle are left
                ' unchanged.
                If Points.Count >= 2 Then
                    Dim pathGr As New Drawing2D.GraphicsPath
                    ' Each pair of consecutive points becomes a straight line in one open figure;
                    ' no closing segment is added.
                    For i As Integer = 0 To Points.Count - 1
                        Dim p1, p2 As PointF
                        p1 = Points(i)
                        'are we on last point, or does one exist?
                        'when i==count-1, p2 = p[i], no line is drawn, enters if above
                        'wouldnt let us pair it up with a zero length line.
                        If i + 1 > Points.Count - 1 Then Exit For
                        p2 = Points(i + 1)
                        pathGr.AddLine(p1, p2)
                    Next

                    'load the point collection
                    GPath = pathGr
                    GPathTransformed = pathGr

                    ' PathPoints and PointTypes receive copies of the new path's data.
                    ReDim PathPoints(pathGr.PathData.Points.Length - 1)
                    ReDim PointTypes(pathGr.PathData.Types.Length - 1)

                    pathGr.PathData.Points.CopyTo(PathPoints, 0)
                    pathGr.PathData.Types.CopyTo(PointTypes, 0)
                    Rectangle = Me.GPath.GetBounds
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub UpdateGPath(ByVal mx As Drawing2D.Matrix)
        'Modified 15-OCT-2001
        'this sub needs to erase the gpath if there isnt sufficient
        'gpath members to create a line! comment me out as below and arrown ask why the contextmenus go away
        'once the Gpath is removed from the point.

        Try

            'af the number of points exceeds 2, make a path and update it!
            If Not Points Is Nothing Then
                ' This builds the same path as the parameterless overload, but mx is applied
                ' before storing and Rectangle is not updated here. The GPath setter still resets
                ' X, Y, Width and Height.
                If Points.Count >= 2 Then
                    Dim pathGr As New Drawing2D.GraphicsPath
                    For i As Integer = 0 To Points.Count - 1
                        Dim p1, p2 As PointF
                        p1 = Points(i)
                        'are we on last point, or does one exist?
                        'when i==count-1, p2 = p[i], no line is drawn, enters if above
                        'wouldnt let us pair it up with a zero length line.
                        If i + 1 > Points.Count - 1 Then Exit For
                        p2 = Points(i + 1)
                        pathGr.AddLine(p1, p2)
                    Next

                    'need to apply the cumulative matrix here
                    'dont use translate point, use whatever the user has done to the paths with
                    'their mouse by calling another method with an object transform!!!!
                    If Not mx Is Nothing Then
                        pathGr.Transform(mx)     'added for transform testing
                    End If

                    'load the point collection
                    GPath = pathGr
                    GPathTransformed = pathGr

                    ReDim PathPoints(pathGr.PathData.Points.Length - 1)
                    ReDim PointTypes(pathGr.PathData.Types.Length - 1)

                    pathGr.PathData.Points.CopyTo(PathPoints, 0)
                    pathGr.PathData.Types.CopyTo(PointTypes, 0)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Draws from GPathTransformed. Closed shapes are filled with the border colour; then the
    ''' outline, widened by the selection pen, is filled and traced.
    ''' </summary>
    Public Overrides Sub DrawSelected(ByVal g As Graphics)
        Try
            'just trace over the thing to create a proper selcol.
            'remember - dont update the entitie's actual profile path
            'to the selected shape, blue path can be selected. Get the
            'thickness appropriate for a dotted pathh
            Dim blueVein As New Pen(Color.LightBlue, EmuDeclarations.PATH_SELECTED_WIDTH)
            Dim myRed As New Pen(Color.Blue, 0.8)
            Dim gp As Drawing2D.GraphicsPath
            If Me.IsValidPath Then
                gp = GPathTransformed.Clone
                If True = Me.IsClosed Then
                    'fill the closed shape with the selcolx
                    'should be as close to the real shape as possible
                    Using br As New SolidBrush(EmuDeclarations.COL_SELECTED_BORDER)
                        g.FillPath(br, Me.GPathTransformed)
                    End Using
                End If
                'only outline the red if it looks like were slection a bent-pin thing
                gp.Widen(blueVein)
                Using br As New SolidBrush(EmuDeclarations.COL_SELECTED)
                    g.FillPath(br, gp)
                End Using
                g.DrawPath(myRed, gp) 'line tracing the actual profile path
            Else
                'we do have a point arr
                If mPathPts.GetUpperBound(0) > 0 Then
                    'have the point array, try to reconstruct the path
                    UpdateGPath(mPathPts, mPtTypes)
                    gp = GPathTransformed.Clone
                    If True = Me.IsClosed Then
                        'fill the closed shape with the selcolx
                        'should be as close to the real shape as possible
                        Using br As New SolidBrush(EmuDeclarations.COL_SELECTED_BORDER)
                            g.FillPath(br, gp)
                        End Using
                    End If
                    'only outline the red if it looks like were slection a bent-pin thing
                    gp.Widen(blueVein)
                    Using br As New SolidBrush(EmuDeclarations.COL_SELECTED)
                        g.FillPath(br, gp)
                    End Using
                    g.DrawPath(myRed, gp)
                Else
                    ' With no usable path, this only loads mPathPts and mPtTypes from Points for a
                    ' later call, and nothing is drawn.
                    If Points.Count > 0 Then
                        'outline the points of the new profile to be added using the selcol var
                        ReDim mPathPts(Points.Count - 1)
                        ReDim mPtTypes(Points.Count - 1)
                        mPathPts = Points.ToPtArray
                        mPtTypes = AddDefaultPointTypes(Points.Count - 1)
                    End If
                End If
            End If
            myRed.Dispose()
            blueVein.Dispose()
            gp.Dispose()
        Catch ex As Exception
            'no impact
        End Try
    End Sub

    ''' <summary>
    ''' size is an upper bound, so size + 1 types come back: Start first and Bezier3 for the rest.
    ''' Example: size 3 gives Start, Bezier3, Bezier3, Bezier3.
    ''' </summary>
    Public Function AddDefaultPointTypes(ByVal size As Integer) As Byte()
        'useful for formatting mouse path data points
        Dim pathDatArr() As Byte
        Dim j As Integer

        ReDim pathDatArr(size)
        For j = 0 To size
            If j = 0 Then
                pathDatArr(j) = Drawing2D.PathPointType.Start
            Else
                pathDatArr(j) = Drawing2D.PathPointType.Bezier3
            End If
        Next

        Return pathDatArr
    End Function

    ''' <summary>
    ''' A filled path with at least three points is hit when rect touches its interior. Otherwise a
    ''' path of two or more points, counted from the PathPoints array, is widened by its line width
    ''' and hit when rect touches that band. With GPath Nothing, the result is False.
    ''' </summary>
    Public Overrides Function HitTest(ByVal rect As RectangleF) As Boolean
        Try
            Dim isHitByRect As Boolean = False
            If Not GPath Is Nothing Then
                Dim gp As Drawing2D.GraphicsPath = GPath.Clone
                'change to vis method for closed same as for pt
                Dim reg As New Region(gp)
                'if the path exists, it can be hit-tested!
                If (GPath.PathPoints.GetUpperBound(0) >= 2 AndAlso _
                    GraphicProperties.Fill) Then
                    'were dealing with a multi-line segment with more than one point
                    isHitByRect = reg.IsVisible(rect)
                    reg.Dispose()
                    gp.Dispose()
                    Return isHitByRect
                ElseIf PathPoints.GetUpperBound(0) >= 1 Then
                    'one line seg, the simplest region: a line!
                    Try
                        Using wp As New Pen(Color.Black, GraphicProperties.LineWidth)
                            gp.Widen(wp)
                        End Using
                        reg.Dispose()
                        reg = New Region(gp)
                        isHitByRect = reg.IsVisible(rect)
                        reg.Dispose()
                        gp.Dispose()
                        Return isHitByRect
                    Catch idk As Exception
                        gp.Dispose()
                        reg.Dispose()
                        'this does indeed occur - whenever you have a path object thats bigger
                        'than the viewscreen and you try to click through it. The reason is that the
                        'entire path isnt enclosed by the rect!
                        Return False
                    End Try
                End If
                reg.Dispose()
                gp.Dispose()
                Return False
            End If
        Catch ex As Exception
            'nothing to do
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty size when GPath is Nothing or its bounds throw.
    ''' </summary>
    Public Overrides Function GetSize() As System.Drawing.SizeF
        'returns the size of the bounding rectangle for this shape
        Dim mySize As SizeF
        'get the point array
        If Not GPath Is Nothing Then
            Try
                mySize = GPath.GetBounds.Size
            Catch ex As Exception
                ExpHandler.HandleException(ex, False)
            End Try
        End If
        Return mySize
    End Function

    ''' <summary>
    ''' Fills first and then draws the outline on top; both use GPathTransformed.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal xScale As Single, ByVal yScale As Single)
        Try
            Dim svState As Drawing2D.GraphicsContainer
            Dim pn As New Pen(GraphicProperties.LineColor, GraphicProperties.LineWidth)
            pn.DashStyle = GraphicProperties.DashStyle
            pn.DashOffset = GraphicProperties.DashOffset
            Dim trns As Drawing2D.Matrix

            'save the matrix so we dont shot our path into another quadrant!!! x = -400.78...
            svState = g.BeginContainer
            trns = g.Transform

            Try
                If Me.GraphicProperties.Fill = True Then
                    Using br As New SolidBrush(Me.GraphicProperties.FillColor)
                        g.FillPath(br, Me.GPathTransformed)
                    End Using
                End If

                'make sure we dont draw a zero length profile, this will crash the
                'gr object in GDI+ 
                If pn.Width > 0 Then
                    g.DrawPath(pn, Me.GPathTransformed)
                End If

                'dataPts 08-13-2002
                If DrawDataPoints Then
                    Try

                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception
                ' IsValidPath may rebuild GPath from the stored points, so a later draw can
                ' succeed.
                Dim bx As Boolean = Me.IsValidPath

            Finally
                pn.Dispose()
                g.Transform = trns 'reset the transform order from the Translate0
                g.EndContainer(svState)
            End Try
        Catch ex As Exception
            Dim bx As Boolean = Me.IsValidPath
        End Try
    End Sub

    ''' <summary>
    ''' Needs at least two points. A types array of a different length makes the GraphicsPath
    ''' constructor throw, which returns False. The arrays are stored as given, and Rectangle is not
    ''' updated.
    ''' </summary>
    Public Overridable Function UpdateGPath(ByVal pts As PointF(), _
                                            ByVal ptTypes As Byte()) As Boolean
        'modified 08-03-2002
        'improved logic and exception handling, the boating point disks wont draw if gpath is not updates
        'in the first place!
        Try
            If pts.GetUpperBound(0) >= 1 Then
                'create a new path
                Dim gPath1 As New Drawing2D.GraphicsPath(pts, ptTypes)
                Me.GPath = gPath1
                Me.GPathTransformed = gPath1
                Me.PathPoints = pts
                Me.PointTypes = ptTypes
                Return True
            Else
                'not enuff pts
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' With fewer than two points, the Try ends without a Return and the function gives False.
    ''' PathPoints and PointTypes are read back from the new path.
    ''' </summary>
    Public Overridable Function UpdateGPath(ByVal ptlist As PointList, _
                                            ByVal ptTypes As Byte()) As Boolean
        'modified 08-03-2002
        'improved logic and exception handling, the boating point disks wont draw if gpath is not updates
        'in the first place!
        Try
            If ptlist.Count >= 2 Then
                'get path data
                Dim gp As New Drawing2D.GraphicsPath(ptlist.ToPtArray, ptTypes)
                Me.GPath = gp
                Me.PathPoints = Me.GPath.PathPoints
                Me.PointTypes = Me.GPath.PathData.Types
                Me.GPathTransformed = gp
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' GPath is replaced by an empty path first, so it stays empty when ptList is empty. Three or
    ''' more points become a closed polygon, and one or two become open lines. IsClosed is not
    ''' changed.
    ''' </summary>
    Public Overridable Function UpdateGPath(ByVal ptList As PointList) As Boolean
        Try
            'first we need to load the points to the gpath and update boundaries
            'this will reload the point disks as well. 


            'remember - the BrivanixPathGraphic has an internal point list. Thats all it knows about.
            'the entity Pointlist has its own list full of point collection useful members!
            Me.GPath = New Drawing2D.GraphicsPath
            If ptList.Count > 0 Then
                Dim ptArr() As PointF = ptList.ToPtArray
                If ptList.Count >= 3 Then
                    'create a polygon 
                    Me.GPath.AddPolygon(ptArr)
                    Me.GPath.CloseFigure()
                Else
                    'add a line between the points
                    Me.GPath.AddLines(ptArr)
                End If
                'everytime the user adds a point, remove the outdated point collection
                'and get a fresh one. The screen is an objects external representation, the
                'pointcollection is its internal representation, anyplace that the path is translated
                'rotated or scaled, the point collection MUST MUST MUST be updated! otherwise display
                'your GraphicsPath here
                Me.PathPoints = Me.GPath.PathData.Points
                Me.PointTypes = Me.GPath.PathData.Types
                Me.GPathTransformed = GPath
                Me.Rectangle = GPath.GetBounds
                Return True
            Else
                'mouse click occured, but mess with it cant create graphicspath
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
#End Region
