' Defines GDI+ drawing styles, a 2D vector helper and a point collection. EmuGraphicStyle holds
' pen, fill and text settings. EmuGraphicStyle2 adds editable lists of blend factors, positions
' and colors, which it turns into Blend and ColorBlend objects and copies onto a
' PathGradientBrush. SMVector keeps start and end points whose difference is cached in DX and DY
' only when UpdateVector runs, so callers set the points and then call it before reading distances
' or angles. It also measures point-to-line distance and rotates vectors. PointList stores boxed
' PointF values and can thin a polyline by a distance tolerance.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports L337Toolkit


Public Class EmuGraphicStyle2
    Inherits EmuGraphicStyle

    ''' <summary>
    ''' Element i of BlFactors pairs with element i of CBlendPositions to build the Blend. Element i
    ''' of Colors pairs with element i of blPositions to build the ColorBlend. Each pair of lists
    ''' must stay the same length when applied to a brush.
    ''' </summary>
    Dim BlFactors As New EmuBlendFactorArray
    Dim Clrblnd As New ColorBlend
    Dim Colors As New EmuColorArray
    Dim blPositions As New EmuBlendPositionArray
    Dim CBlendPositions As New EmuBlendPositionArray
    ''' <summary>
    ''' These bounds and the triangle bounds below are only stored and clamped in this class. No
    ''' blend here is built from them.
    ''' </summary>
    Dim _SigmaBellShapeLower As Single = 0.0
    Dim _SigmaBellShapeUpper As Single = 1.0

    Dim _BlendTriangleShapeLower As Single = 0.0
    Dim _BlendTriangleShapeUpper As Single = 1.0

    ''' <summary>
    ''' Supplies the brush's SurroundColors. The defaults leave a single entry holding the fill
    ''' color captured at reset time.
    ''' </summary>
    Dim PSurroundColors As New EmuColorArray
    Dim ColorCenter As Color = Color.White
    Dim ptCenter As PointF
    ''' <summary>
    ''' Blend returns this object. UpdateBlendObject rewrites its arrays in place, so anyone holding
    ''' the reference sees the change. CreateBlendObject and SetDefaultsForPathGradient replace it
    ''' with a new instance instead.
    ''' </summary>
    Dim gpblnd As New Blend

    Dim fillTyp As eGraphicStyleFillType = eGraphicStyleFillType.eFillTypeSolid
    Dim LinearMode As LinearGradientMode = LinearGradientMode.Horizontal
    Dim specblend As eGraphicsSpecialBlendIdentifier = eGraphicsSpecialBlendIdentifier.eNone
    Dim _Texture As Bitmap
    ''' <summary>
    ''' Copies only the ten base-class settings into a new EmuGraphicStyle2. The gradient lists,
    ''' fill type, linear mode, texture, center color and point keep new-instance defaults, as do
    ''' the dash caps, transparencies and string format.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clObj As New EmuGraphicStyle2
        clObj.DashOffset = Me.DashOffset
        clObj.DashStyle = Me.DashStyle
        clObj.Fill = Fill
        clObj.FillColor = Me.FillColor
        clObj.LineColor = Me.LineColor
        clObj.LineWidth = Me.LineWidth
        clObj.IsReserved = Me.IsReserved
        clObj.TextColor = Me.TextColor
        clObj.TextHeight = Me.TextHeight
        clObj.Name = Me.Name
        Return clObj
    End Function

    ''' <summary>
    ''' Resets to a two-stop gradient: blend factors 0 then 1 at positions 0 and 1, and colors white
    ''' then the current FillColor at 0 and 1. The center is white and the surround is FillColor.
    ''' FillColor is read now, so later FillColor changes need another reset.
    ''' </summary>
    Public Sub SetDefaultsForPathGradient()
        Try
            Me.BlFactors.Clear()
            Me.CBlendPositions.Clear()
            Me.Colors.Clear()
            Me.blPositions.Clear()

            Me.BlFactors.Add(0.0)
            Me.BlFactors.Add(1.0)

            Me.CBlendPositions.Add(0.0)
            Me.CBlendPositions.Add(1.0)


            ' Unlike SetDefaultBlendAndColorParameters, this builds new ColorBlend and Blend
            ' objects. References taken earlier keep their old arrays.
            Me.Clrblnd = New ColorBlend
            Me.Colors.Add(Color.White)
            Me.Colors.Add(Me.FillColor)
            Me.blPositions.Add(0.0)
            Me.blPositions.Add(1.0)

            Me.Clrblnd.Colors = Me.Colors.ToArray
            Me.Clrblnd.Positions = Me.blPositions.ToArray
            Me.ColorCenter = Color.White
            Me.PSurroundColors.Clear()

            Me.PSurroundColors.Add(Me.FillColor)
            ' This goes through the Blend property, so it replaces gpblnd itself.
            Me.Blend = New Blend
            Me.Blend.Positions = Me.CBlendPositions.ToArray
            Me.Blend.Factors = Me.BlFactors.ToArray

        Catch ex As Exception
            ' Any failure is handed to the shared handler rather than rethrown, so the lists may
            ' be left partly reset.
            Dim ueh As New UnexpectedExceptionHandler("SMGraphicObjectProperties")
            ueh.HandleException(ex, False)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds Blend from the current factor and position lists. It is needed after the lists are
    ''' edited or replaced through BlendFactors or BlendPositions.
    ''' </summary>
    Private Sub CreateBlendObject()
        Try
            Me.Blend = New Blend
            Me.Blend.Positions = Me.CBlendPositions.ToArray
            Me.Blend.Factors = Me.BlFactors.ToArray

        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("SMGraphicObjectProperties")
            ueh.HandleException(ex, False)
        End Try
    End Sub
    ''' <summary>
    ''' Same as CreateBlendObject for the color lists. It replaces the object returned by
    ''' ColorBlend.
    ''' </summary>
    Private Sub CreateColorBlendObject()
        Try
            Me.ColorBlend = New ColorBlend
            Me.ColorBlend.Colors = Me.Colors.ToArray
            Me.ColorBlend.Positions = Me.blPositions.ToArray

        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("SMGraphicObjectProperties")
            ueh.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both blend objects from the lists, then copies Blend, CenterColor and the surround
    ''' colors onto the caller's brush. The rebuilt ColorBlend is not assigned to the brush here.
    ''' </summary>
    Public Sub LinkPathGradientBrush(ByRef pgb As PathGradientBrush)
        Try
            CreateBlendObject()
            CreateColorBlendObject()
            pgb.Blend = Me.Blend
            pgb.CenterColor = Me.CenterColor
            ' GDI+ rejects more surround colors than the brush's path has points. Such an
            ' exception goes to the handler and leaves the brush partly set.
            pgb.SurroundColors = Me.PathSurroundingColors.ToArray

        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("SMGraphicObjectProperties")
            ueh.HandleException(ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Same default lists as SetDefaultsForPathGradient, but the existing Blend and ColorBlend
    ''' objects are kept and refilled through UpdateBlendObject. CenterColor is left unchanged.
    ''' </summary>
    Public Sub SetDefaultBlendAndColorParameters()
        Try
            Me.BlFactors.Clear()
            Me.CBlendPositions.Clear()
            Me.Colors.Clear()
            Me.blPositions.Clear()

            Me.BlFactors.Add(0.0)
            Me.BlFactors.Add(1.0)

            Me.CBlendPositions.Add(0.0)
            Me.CBlendPositions.Add(1.0)

            Me.Colors.Add(Color.White)
            Me.Colors.Add(Me.FillColor)
            Me.blPositions.Add(0.0)
            Me.blPositions.Add(1.0)

            Me.PSurroundColors.Clear()
            Me.PSurroundColors.Add(Me.FillColor)

            ' Must follow the list edits above. Otherwise the Blend and ColorBlend objects would
            ' keep their old arrays.
            UpdateBlendObject()

        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("SMGraphicObjectProperties")
            ueh.HandleException(ex, False)
        End Try
    End Sub

    Public Property CenterPoint() As System.Drawing.PointF
        Get
            Return ptCenter
        End Get
        Set(ByVal Value As System.Drawing.PointF)
            ptCenter = Value
        End Set
    End Property
    Public Property CenterColor() As System.Drawing.Color
        Get
            Return ColorCenter
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ColorCenter = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()


    End Sub


    ''' <summary>
    ''' Copies the four lists as arrays into the existing Blend and ColorBlend objects without
    ''' replacing them.
    ''' </summary>
    Public Sub UpdateBlendObject()
        Try
            Me.gpblnd.Factors = Me.BlFactors.ToArray
            Me.gpblnd.Positions = Me.CBlendPositions.ToArray
            Me.Clrblnd.Colors = Me.Colors.ToArray
            Me.Clrblnd.Positions = Me.blPositions.ToArray


        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("SMGraphicObjectProperties")
            ueh.HandleException(ex, False)
        End Try
    End Sub


#Region " Class Properties "

    Public Property Texture() As Bitmap
        Get
            Return Me._Texture
        End Get
        Set(ByVal Value As Bitmap)
            Me._Texture = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing a list through this setter, or the other list setters, does not touch Blend or
    ''' ColorBlend until UpdateBlendObject or CreateBlendObject runs.
    ''' </summary>
    Public Property BlendFactors() As EmuBlendFactorArray
        Get
            Return Me.BlFactors
        End Get
        Set(ByVal Value As EmuBlendFactorArray)
            Me.BlFactors = Value
        End Set
    End Property

    Public Property ColorBlend() As ColorBlend
        Get
            Return Me.Clrblnd
        End Get
        Set(ByVal Value As ColorBlend)
            Me.Clrblnd = Value
        End Set
    End Property

    Public Property BlendPositions() As EmuBlendPositionArray
        Get
            Return Me.CBlendPositions
        End Get
        Set(ByVal Value As EmuBlendPositionArray)
            Me.CBlendPositions = Value
        End Set
    End Property

    ''' <summary>
    ''' Clamps only from above: 1.7 is stored as 1.0, while -0.3 is stored unchanged. Lower is not
    ''' compared with Upper, so Lower may end up above it.
    ''' </summary>
    Public Property BlendTriangleShapeUpper() As Single
        Get
            Return Me._BlendTriangleShapeUpper
        End Get
        Set(ByVal Value As Single)
            If Value > 1 Then
                Value = 1.0
            End If
            Me._BlendTriangleShapeUpper = Value
        End Set
    End Property

    ''' <summary>
    ''' Clamps only from below: -0.4 becomes 0.0, while 3 is stored unchanged.
    ''' </summary>
    Public Property BlendTriangleShapeLower() As Single
        Get
            Return Me._BlendTriangleShapeLower
        End Get
        Set(ByVal Value As Single)
            If Value < 0 Then
                Value = 0.0
            End If
            Me._BlendTriangleShapeLower = Value
        End Set
    End Property

    ''' <summary>
    ''' Same one-sided clamp as BlendTriangleShapeUpper.
    ''' </summary>
    Public Property SigmaBellShapeUpper() As Single
        Get
            Return Me._SigmaBellShapeUpper
        End Get
        Set(ByVal Value As Single)
            If Value > 1 Then
                Value = 1.0
            End If
            Me._SigmaBellShapeUpper = Value
        End Set
    End Property

    ''' <summary>
    ''' Same one-sided clamp as BlendTriangleShapeLower.
    ''' </summary>
    Public Property SigmaBellShapeLower() As Single
        Get
            Return Me._SigmaBellShapeLower
        End Get
        Set(ByVal Value As Single)
            If Value < 0 Then
                Value = 0.0
            End If
            Me._SigmaBellShapeLower = Value
        End Set
    End Property

    Public Property ColorBlendPositions() As EmuBlendPositionArray
        Get
            Return Me.blPositions
        End Get
        Set(ByVal Value As EmuBlendPositionArray)
            Me.blPositions = Value
        End Set
    End Property

    Public Property ColorBlendColors() As EmuColorArray
        Get
            Return Me.Colors
        End Get
        Set(ByVal Value As EmuColorArray)
            Me.Colors = Value
        End Set
    End Property
    Public Property PathSurroundingColors() As EmuColorArray
        Get
            Return Me.PSurroundColors
        End Get
        Set(ByVal Value As EmuColorArray)
            Me.PSurroundColors = Value
        End Set
    End Property

    Public Property Blend() As Blend
        Get
            Return Me.gpblnd
        End Get
        Set(ByVal Value As Blend)
            Me.gpblnd = Value
        End Set
    End Property

    Public Property FillType() As eGraphicStyleFillType
        Get
            Return Me.fillTyp
        End Get
        Set(ByVal Value As eGraphicStyleFillType)
            Me.fillTyp = Value
        End Set
    End Property

    Public Property SpecialBlendIdentifier() As eGraphicsSpecialBlendIdentifier
        Get
            Return Me.specblend
        End Get
        Set(ByVal Value As eGraphicsSpecialBlendIdentifier)
            Me.specblend = Value
        End Set
    End Property

    Public Property LinearGradientMode() As LinearGradientMode
        Get
            Return Me.LinearMode
        End Get
        Set(ByVal Value As LinearGradientMode)
            Me.LinearMode = Value
        End Set
    End Property


#End Region

End Class
''' <summary>
''' Base style with pen, dash, fill, text and string-format settings. Every property is a plain
''' field store with no validation.
''' </summary>
<Serializable()> Public Class EmuGraphicStyle
    Implements IDisposable, ICloneable

    ''' <summary>
    ''' The custom line cap is excluded from serialization, so a deserialized style has no cap.
    ''' </summary>
    <NonSerialized()> Dim imgLCap As System.Drawing.Drawing2D.CustomLineCap
    Dim _DashOffset As Single = 1.0

    Dim _DashEndCap As Drawing2D.DashCap = DashCap.Flat
    Dim _DashStartCap As Drawing2D.DashCap = DashCap.Flat
    Dim _DashStyle As Drawing2D.DashStyle = DashStyle.Solid

    Dim _Fill As Boolean = True
    ''' <summary>
    ''' The transparency bytes and colors are stored separately. Nothing in this class combines
    ''' them.
    ''' </summary>
    Dim _FillTrans As Byte = 255
    Dim _FillClr As System.Drawing.Color = Color.FromArgb(255, Color.SteelBlue)

    Dim _LineWidth As Single = 2.5F
    Dim _LineClr As System.Drawing.Color = Color.FromArgb(255, Color.Black)
    Dim _LineTrans As Byte = 255
    Dim _TextClr As System.Drawing.Color = Color.Black
    Dim _TextHeight As Single = 15.0F

    Dim _bIsReserved As Boolean = False
    ''' <summary>
    ''' Each style owns its own StringFormat, centered by both constructors.
    ''' </summary>
    Dim fmt As New StringFormat
    Dim stylName As String = "[Default Style]"

    Public Property StringFormat() As StringFormat
        Get
            Return Me.fmt
        End Get
        Set(ByVal Value As StringFormat)
            Me.fmt = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Me.stylName
    End Function
    Public Property IsReserved() As Boolean
        Get
            Return Me._bIsReserved
        End Get
        Set(ByVal Value As Boolean)
            Me._bIsReserved = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.stylName
        End Get
        Set(ByVal Value As String)
            Me.stylName = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the default name and always marks the style reserved.
    ''' </summary>
    Public Sub New()
        Me.Name = Me.stylName
        Me.IsReserved = True
        Me.StringFormat.Alignment = StringAlignment.Center
    End Sub

    ''' <summary>
    ''' A style is reserved only when its name matches the default-style name exactly. Any other
    ''' name, including a case variant, is not reserved.
    ''' </summary>
    Public Sub New(ByVal name As String)
        Me.Name = name
        If name = "[Default Style]" Then
            Me.IsReserved = True
        Else
            Me.IsReserved = False
        End If
        Me.StringFormat.Alignment = StringAlignment.Center
    End Sub

    Public Property TextHeight() As Single
        Get
            Return Me._TextHeight
        End Get
        Set(ByVal Value As Single)
            Me._TextHeight = Value
        End Set
    End Property

    Public Property TextColor() As Color
        Get
            Return Me._TextClr
        End Get
        Set(ByVal Value As Color)
            Me._TextClr = Value
        End Set
    End Property

    Public Property CustomLineCap() As System.Drawing.Drawing2D.CustomLineCap
        Get
            Return Me.imgLCap
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.CustomLineCap)
            Me.imgLCap = Value
        End Set
    End Property

    Public Property DashCapEnd() As System.Drawing.Drawing2D.DashCap
        Get
            Return Me._DashEndCap
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.DashCap)
            Me._DashEndCap = Value
        End Set
    End Property

    Public Property DashCapStart() As System.Drawing.Drawing2D.DashCap
        Get
            Return Me._DashStartCap
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.DashCap)
            Me._DashStartCap = Value
        End Set
    End Property

    Public Property DashOffset() As Single
        Get
            Return Me._DashOffset
        End Get
        Set(ByVal Value As Single)
            Me._DashOffset = Value
        End Set
    End Property

    Public Property DashStyle() As System.Drawing.Drawing2D.DashStyle
        Get
            Return Me._DashStyle
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.DashStyle)
            Me._DashStyle = Value
        End Set
    End Property

    Public Property LineTransparency() As Byte
        Get
            Return Me._LineTrans
        End Get
        Set(ByVal Value As Byte)
            Me._LineTrans = Value
        End Set
    End Property

    Public Property FillTransparency() As Byte
        Get
            Return Me._FillTrans
        End Get
        Set(ByVal Value As Byte)
            Me._FillTrans = Value
        End Set
    End Property

    Public Property Fill() As Boolean
        Get
            Return Me._Fill
        End Get
        Set(ByVal Value As Boolean)
            Me._Fill = Value
        End Set
    End Property

    Public Property FillColor() As System.Drawing.Color
        Get
            Return Me._FillClr
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._FillClr = Value
        End Set
    End Property

    Public Property LineColor() As System.Drawing.Color
        Get
            Return Me._LineClr
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._LineClr = Value
        End Set
    End Property

    Public Property LineWidth() As Single
        Get
            Return Me._LineWidth
        End Get
        Set(ByVal Value As Single)
            Me._LineWidth = Value
        End Set
    End Property

    Public Sub Dispose() Implements System.IDisposable.Dispose

    End Sub

    ''' <summary>
    ''' Copies ten settings into a new EmuGraphicStyle. Dash caps, transparencies, StringFormat and
    ''' CustomLineCap keep the new instance's defaults.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        Dim clObj As New EmuGraphicStyle
        clObj.DashOffset = Me.DashOffset
        clObj.DashStyle = Me.DashStyle
        clObj.Fill = Fill
        clObj.FillColor = Me.FillColor
        clObj.LineColor = Me.LineColor
        clObj.LineWidth = Me.LineWidth
        clObj.IsReserved = Me.IsReserved
        clObj.TextColor = Me.TextColor
        clObj.TextHeight = Me.TextHeight
        clObj.Name = Me.Name
        Return clObj
    End Function
End Class

''' <summary>
''' Gradient style that also carries one Boolean flag, stored and returned unchanged.
''' </summary>
Public Class ETProgramBandStyle
    Inherits EmuGraphicStyle2

    Dim bHasNWWViolation As Boolean
    Public Sub New()
        MyBase.new()
    End Sub

    Public Property HasNWWViolation() As Boolean
        Get
            Return Me.bHasNWWViolation
        End Get
        Set(ByVal Value As Boolean)
            Me.bHasNWWViolation = Value
        End Set
    End Property

End Class


''' <summary>
''' 2D displacement held as DX and DY plus optional start and end points. The flags record whether
''' each point has been set, and UpdateVector derives DX and DY from them. The shared methods do
''' point and line geometry with no instance state.
''' </summary>
Public Class SMVector

#Region " Public Shared Methods "

    ''' <summary>
    ''' Euclidean distance: (0,0) to (3,4) gives dx 3, dy 4 and a result of 5.
    ''' </summary>
    Public Shared Function ReturnDistance(ByVal pt1 As PointF, ByVal pt2 As PointF) As Double
        Dim vdist As Double = 0.0
        vdist = GetDistance(CType(pt2.X - pt1.X, Double), CType(pt2.Y - pt1.Y, Double))
        Return vdist
    End Function

    ''' <summary>
    ''' Returns the perpendicular distance from the hit point to the infinite 3D line through
    ''' (TLX1,TLY1,TLZ1) along the direction vector. Separately, blnOutOfRange reports whether the
    ''' point's XY projection lies outside the segment's span. Example: point (3,4,0), start
    ''' (0,0,0), direction (10,0,0) gives 4 with blnOutOfRange False.
    ''' </summary>
    Public Shared Function DistPointToLine(ByVal hitPtx As Single, ByVal hitPty As Single, ByVal hitPtz As Single, _
                                    ByVal TLX1 As Single, ByVal TLY1 As Single, ByVal TLZ1 As Single, ByVal vecXTarg As Single, ByVal vecYTarg As Single, _
                                    ByVal vecZTarg As Single, ByRef blnOutOfRange As Boolean) As Single


        Dim srcX As Double
        Dim srcY As Double
        Dim srcZ As Double

        Dim M As Single
        Dim N As Single

        Dim ptTarg As PointF
        Dim ptLineSt As PointF
        Dim ptLineEnd As PointF

        Dim denom As Double
        Dim QDist2 As Double
        Dim QxHat As Double
        Dim QyHat As Double
        Dim QzHat As Double
        Dim VDist As Double
        Dim VxHat As Double
        Dim VyHat As Double
        Dim VzHat As Double
        Dim Sigma As Double

        ptTarg = New PointF(0.0, 0.0)
        ptLineSt = New PointF(0.0, 0.0)
        ptLineEnd = New PointF(0.0, 0.0)

        ptTarg.X = CType(hitPtx, Single)
        ptTarg.Y = CType(hitPty, Single)

        ptLineSt.X = CType(TLX1, Single)
        ptLineSt.Y = CType(TLY1, Single)

        ' The segment end is start plus direction. Only X and Y go to the range test, so Z never
        ' affects blnOutOfRange.
        Dim ptEndX As Double = TLX1 + vecXTarg
        Dim ptEndY As Double = TLY1 + vecYTarg
        Dim ptEndZ As Double = TLZ1 + vecZTarg

        ptLineEnd.X = CType(ptEndX, Single)
        ptLineEnd.Y = CType(ptEndY, Single)

        ' Vector from the line start to the hit point, which all the distance math below uses.
        srcX = hitPtx - TLX1
        srcY = hitPty - TLY1
        srcZ = hitPtz - TLZ1

        M = vecXTarg / vecYTarg

        If M <> 0 Then
            N = -(1 / M)
        End If

        denom = (Math.Sqrt((srcX * srcX) + (srcY * srcY) + (srcZ * srcZ)))

        VxHat = srcX / denom
        VyHat = srcY / denom
        VzHat = srcZ / denom

        ' QDist2 is the squared length of that vector. Sigma is its dot product with the
        ' direction. In the example they are 25 and 30.
        QDist2 = ((srcX * srcX) + (srcY * srcY) + (srcZ * srcZ))
        Sigma = ((srcX * vecXTarg) + (srcY * vecYTarg) + (srcZ * vecZTarg))

        VDist = Math.Sqrt(((vecXTarg * vecXTarg) + (vecYTarg * vecYTarg) + (vecZTarg * vecZTarg)))

        QxHat = vecXTarg / VDist
        QyHat = vecYTarg / VDist
        QzHat = vecZTarg / VDist

        Dim vwwDot As Double = ((VxHat * QxHat) + (VyHat * QyHat) + (VzHat * QzHat))

        ' The range test is strict, so a point level with either endpoint counts as out of range.
        If IsPtWithinRange(ptTarg, ptLineSt, ptLineEnd) Then
            blnOutOfRange = False
        Else
            blnOutOfRange = True
        End If

        ' Dividing the dot product by the direction length gives the projection onto the line, 30
        ' / 10 = 3 in the example. Pythagoras then leaves sqrt(25 - 9) = 4.
        Dim nscalar As Double = Sigma / VDist

        ' Rounding the projection to Single can make the difference slightly negative. Math.Max
        ' keeps the square root at 0 in that case.
        Return Math.Sqrt(Math.Max(0.0, QDist2 - ((CSng(nscalar)) ^ 2)))

    End Function


    ''' <summary>
    ''' True when ptHit lies strictly between the two lines perpendicular to the segment through its
    ''' endpoints, with no limit on distance from the segment. Vertical segments compare only Y and
    ''' horizontal segments compare only X.
    ''' </summary>
    Public Shared Function IsPtWithinRange(ByVal ptHit As PointF, ByVal ptLSt As PointF, ByVal ptLEnd As PointF) As Boolean
        Dim m As Double
        Dim k As Double
        Dim b1 As Double
        Dim b2 As Double

        If ptLEnd.Y - ptLSt.Y <> 0 Then
            Dim vftest As Single = ptLEnd.X - ptLSt.X
            If vftest = 0 Then
                'x remains constant
                k = 0
                If ptLEnd.Y > ptLSt.Y Then
                    'y is increasing
                    If ptHit.Y > ptLSt.Y And ptHit.Y < ptLEnd.Y Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    'y is decreasing
                    If ptHit.Y > ptLEnd.Y And ptHit.Y < ptLSt.Y Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            ElseIf vftest > 0 Then
                ' k is the perpendicular slope. b1 and b2 are the Y values of the perpendiculars
                ' through the start and end, evaluated at ptHit.X. Example: start (0,0), end
                ' (4,4), hit (2,1) gives k -1, b1 -2 and b2 6, so 1 lies between them and the
                ' result is True.
                m = (ptLEnd.Y - ptLSt.Y) / (ptLEnd.X - ptLSt.X)
                k = -(1 / m)

                b1 = k * ptHit.X - (k * ptLSt.X) + ptLSt.Y
                b2 = k * ptHit.X - (k * ptLEnd.X) + ptLEnd.Y
                ' The perpendiculars can cross ptHit.X in either order, so the larger of b1 and b2
                ' is taken as the upper bound. Hit (5,5) on the same segment gives b1 -5 and b2 3,
                ' so the result is False.
                If b1 > b2 Then
                    If ptHit.Y > b2 And ptHit.Y < b1 Then
                        Return True
                    Else : Return False
                    End If
                Else
                    If ptHit.Y > b1 And ptHit.Y < b2 Then
                        Return True
                    Else : Return False
                    End If
                End If
            ElseIf vftest < 0 Then
                m = (ptLEnd.Y - ptLSt.Y) / (ptLEnd.X - ptLSt.X)
                k = -(1 / m)

                b1 = k * ptHit.X - (k * ptLSt.X) + ptLSt.Y
                b2 = k * ptHit.X - (k * ptLEnd.X) + ptLEnd.Y
                If b1 > b2 Then
                    If ptHit.Y > b2 And ptHit.Y < b1 Then
                        Return True
                    Else : Return False
                    End If
                Else
                    If ptHit.Y > b1 And ptHit.Y < b2 Then
                        Return True
                    Else : Return False
                    End If
                End If

            End If
        Else
            'line segment is horizontal
            If ptLSt.X > ptLEnd.X Then
                ' The X range is tested whichever way the segment runs.
                If ptHit.X > ptLEnd.X And ptHit.X < ptLSt.X Then
                    Return True
                Else : Return False
                End If
            Else
                If ptHit.X > ptLSt.X And ptHit.X < ptLEnd.X Then
                    Return True
                Else : Return False
                End If
            End If
        End If
    End Function


#End Region

#Region " Class Properties "

    ''' <summary>
    ''' Computed from the cached DX and DY, so it is stale if the points changed after the last
    ''' UpdateVector.
    ''' </summary>
    Public ReadOnly Property Distance() As Double
        Get
            Return GetDistance(sngDX, sngDY)
        End Get
    End Property
    ''' <summary>
    ''' Setting a point marks it as set but does not recompute DX or DY.
    ''' </summary>
    Public Property EndPoint() As PointF
        Get
            Return Me.ptEndPoint
        End Get
        Set(ByVal Value As PointF)
            Me.ptEndPoint = Value
            bEndPointSet = True
        End Set
    End Property
    Public Property StartPoint() As PointF
        Get
            Return Me.ptStartPoint
        End Get
        Set(ByVal Value As PointF)
            Me.ptStartPoint = Value
            bStartPointSet = True
        End Set
    End Property

#End Region

#Region " Class O/C "

    ''' <summary>
    ''' Same result as the shared overload, applied to this vector's DX and DY.
    ''' </summary>
    Public Function GetDistance() As Double
        Dim dstnc As Double
        dstnc = ((Me.DX ^ 2) + (Me.DY ^ 2)) ^ 0.5
        Return dstnc
    End Function

    Public Shared Function GetDistance(ByVal dxVal As Double, ByVal dyVal As Double) As Double
        Dim dstnc As Double
        dstnc = ((dxVal ^ 2) + (dyVal ^ 2)) ^ 0.5
        Return dstnc
    End Function
    ''' <summary>
    ''' Returns radians. Off the axes it is Math.Atan2, which lies in (-pi, pi], so points below the
    ''' X axis give negative angles. On the axes it returns 0, pi/2, pi or 3pi/2. For dx = dy = 0 no
    ''' branch matches and the function returns 0.
    ''' </summary>
    Public Function VectorAngle(ByVal dx As Double, ByVal dy As Double) As Double
        Dim VectorSum As Double = GetDistance(dx, dy)
        If dx > 0 And dy > 0 Then 'if in quadrant 1, angle is between 0 and 90 degrees
            Return Math.Atan2(dy, dx)
        ElseIf dx < 0 And dy > 0 Then 'if in quadrant 2, angle must be between 90 and 180 degrees
            Return Math.Atan2(dy, dx)
        ElseIf dx < 0 And dy < 0 Then 'if in quadrant 3, angle must be between 180 and 270 degrees, or pi to 3/2 pi
            Return Math.Atan2(dy, dx)
        ElseIf dx > 0 And dy < 0 Then 'if in quadrant 4, angle must be between 3/2pi and 2 pi
            Return Math.Atan2(dy, dx)
        ElseIf dx = 0 And dy < 0 Then
            Return (3 / 2) * 3.14159265359
        ElseIf dx = 0 And dy > 0 Then
            Return 3.14159265359 / 2
        ElseIf dy = 0 And dx > 0 Then
            Return 0
        ElseIf dy = 0 And dx < 0 Then
            Return 3.14159265359
        End If

    End Function

    ''' <summary>
    ''' Moves distFromStPt from StPt along the direction (DX, DY). Example: StPt (1,1), DX 3, DY 4,
    ''' distance 10 gives angle atan2(4,3), cos 0.6, sin 0.8 and the point (7,9). It also overwrites
    ''' this vector's EndPoint with StartPoint plus (DX, DY).
    ''' </summary>
    Public Function GeneratePtOnVector(ByVal StPt As PointF, ByVal DX As Single, ByVal DY As Single, ByVal distFromStPt As Single) As PointF
        Me.EndPoint = New PointF(Me.StartPoint.X + DX, Me.StartPoint.Y + DY)
        Dim Angle As Double = VectorAngle(DX, DY)
        Dim ndx As Double = distFromStPt * Math.Cos(Angle)
        Dim ndy As Double = distFromStPt * Math.Sin(Angle)
        Return New PointF(StPt.X + ndx, StPt.Y + ndy)
    End Function

    ''' <summary>
    ''' Same step using a given angle in radians, with no change to this vector.
    ''' </summary>
    Public Function GeneratePtOnVector(ByVal StPt As PointF, ByVal angRadians As Single, ByVal distFromStPt As Single) As PointF

        Dim Angle As Double = angRadians
        Dim ndx As Double = distFromStPt * Math.Cos(Angle)
        Dim ndy As Double = distFromStPt * Math.Sin(Angle)
        Return New PointF(StPt.X + ndx, StPt.Y + ndy)
    End Function
    ''' <summary>
    ''' Uses the direction from StPt to EndPt. The result can lie beyond EndPt when the distance
    ''' exceeds the segment length. Equal points give angle 0, so the step runs along +X.
    ''' </summary>
    Public Function GeneratePtOnVector(ByVal StPt As PointF, ByVal EndPt As PointF, ByVal distFromStPt As Single) As PointF
        Dim DX As Double = EndPt.X - StPt.X
        Dim DY As Double = EndPt.Y - StPt.Y
        Dim Angle As Double = VectorAngle(DX, DY)
        Dim ndx As Double = distFromStPt * Math.Cos(Angle)
        Dim ndy As Double = distFromStPt * Math.Sin(Angle)
        Return New PointF(StPt.X + ndx, StPt.Y + ndy)
    End Function
    Public Property DX() As Single
        Get
            Return Me.sngDX
        End Get
        Set(ByVal Value As Single)
            Me.sngDX = Value
        End Set
    End Property

    Public Property DY() As Single
        Get
            Return Me.sngDY
        End Get
        Set(ByVal Value As Single)
            Me.sngDY = Value
        End Set
    End Property

#End Region

#Region " Construction "

    ''' <summary>
    ''' The point setters already mark both points as set. UpdateVector then fills DX and DY from
    ''' the difference.
    ''' </summary>
    Public Sub New(ByVal pt1 As PointF, ByVal pt2 As PointF)
        Me.StartPoint = pt1
        Me.EndPoint = pt2
        bEndPointSet = True
        bStartPointSet = True
        Me.UpdateVector()
    End Sub

    Public Sub New()
        Me.bStartPointSet = False
        Me.bEndPointSet = False
    End Sub

    ''' <summary>
    ''' A free vector with no points. UpdateVector returns False and leaves DX and DY as given.
    ''' </summary>
    Public Sub New(ByVal dx As Single, ByVal dy As Single)
        Me.sngDX = dx
        Me.sngDY = dy
        bStartPointSet = False
        bEndPointSet = False
    End Sub
    ''' <summary>
    ''' Only the start is set, so DX and DY stay 0 until an end point is set and UpdateVector runs.
    ''' </summary>
    Public Sub New(ByVal stPt As PointF)
        Me.StartPoint = stPt
        Me.bEndPointSet = False
    End Sub
    ''' <summary>
    ''' DX and DY are kept as given, because the end point is unset and UpdateVector would not
    ''' overwrite them.
    ''' </summary>
    Public Sub New(ByVal dx As Single, ByVal dy As Single, ByVal stPt As PointF)
        Me.sngDX = dx
        Me.sngDY = dy
        Me.StartPoint = stPt
    End Sub

    ''' <summary>
    ''' Translates the object by (DX, DY). Any exception is caught and ignored, so a failure leaves
    ''' the object at whatever step was reached.
    ''' </summary>
    Public Sub DisplaceGraphicObject(ByRef oent As BrivanixGraphicObject)

        Try


            ' Path graphics are moved by transforming their GraphicsPath in place. The same path
            ' object is then assigned to both the path and the transformed path.
            If TypeOf (oent) Is BrivanixPathGraphic Then
                Dim gpth As Drawing2D.GraphicsPath
                gpth = CType(oent, BrivanixPathGraphic).GPath
                Dim mxDisplace As New Drawing2D.Matrix
                mxDisplace.Translate(Me.DX, Me.DY)
                gpth.Transform(mxDisplace)
                CType(oent, BrivanixPathGraphic).GPath = gpth
                CType(oent, BrivanixPathGraphic).GPathTransformed = gpth
                oent.LastPosition = oent.Rectangle.Location
                mxDisplace.Dispose()
                Exit Sub
            End If


            ' Other objects are moved by translating their rectangle as a path and placing them at
            ' the bounds' top-left corner.
            Dim path1 As New Drawing2D.GraphicsPath
            path1.AddRectangle(oent.Rectangle)
            Dim mxDisplaceR As New Drawing2D.Matrix
            mxDisplaceR.Translate(Me.DX, Me.DY)
            path1.Transform(mxDisplaceR)
            Dim rcBounds As RectangleF = path1.GetBounds()
            oent.SetPosition(rcBounds.Location)
            oent.LastPosition = oent.Rectangle.Location
            mxDisplaceR.Dispose()
            path1.Dispose()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Recomputes DX and DY as end minus start only when both points have been set. It returns
    ''' whether it did so.
    ''' </summary>
    Public Function UpdateVector() As Boolean
        If Me.bStartPointSet = True And Me.bEndPointSet = True Then
            Me.DX = Me.EndPoint.X - Me.StartPoint.X
            Me.DY = Me.EndPoint.Y - Me.StartPoint.Y
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Rotates the direction by theta degrees about the start point and returns a new vector 12
    ''' units long, whatever the input length. It returns Nothing when either component is zero or
    ''' when an exception reaches the handler.
    ''' </summary>
    Public Shared Function RotateVector(ByVal vecIn As SMVector, ByVal theta As Single) As SMVector
        Try
            If vecIn.DX = 0 Or vecIn.DY = 0 Then Return Nothing


            Dim mx As New System.Drawing.Drawing2D.Matrix
            ' Matrix.RotateAt takes degrees, not radians.
            mx.RotateAt(theta, vecIn.StartPoint, Drawing2D.MatrixOrder.Append)
            ' Requires vecIn's start and end points, because the sample point is taken along the
            ' line between them.
            Dim pts() As PointF = New PointF() {vecIn.GeneratePtOnVector(vecIn.StartPoint, vecIn.EndPoint, 12)}
            mx.TransformPoints(pts)
            Dim vecout As New SMVector(vecIn.StartPoint, pts(0))
            vecout.UpdateVector()
            Return vecout
        Catch ex As Exception
            Dim ueh As New UnexpectedExceptionHandler("SMTools")
            ueh.HandleException(ex, False)
        End Try

    End Function
    ''' <summary>
    ''' Returns vec2 minus vec1, which is the reverse of the usual operand order. The result has no
    ''' points set.
    ''' </summary>
    Public Function Subtract(ByVal vec1 As SMVector, ByVal vec2 As SMVector) As SMVector
        Dim vec3 As New SMVector
        vec3.DX = vec2.DX - vec1.DX
        vec3.DY = vec2.DY - vec1.DY
        Return vec3
    End Function
    ''' <summary>
    ''' Component-wise sum. The result has no points set.
    ''' </summary>
    Public Function Add(ByVal vec1 As SMVector, ByVal vec2 As SMVector) As SMVector
        Dim vec3 As New SMVector
        vec3.DX = vec1.DX + vec2.DX
        vec3.DY = vec1.DY + vec2.DY
        Return vec3
    End Function

#End Region

#Region " Class Members "
    Protected sngDX As Single
    Protected sngDY As Single
    Protected ptStartPoint As PointF
    Protected ptEndPoint As PointF
    ''' <summary>
    ''' These flags are set by the point setters and constructors, and they gate UpdateVector.
    ''' </summary>
    Protected bStartPointSet As Boolean
    Protected bEndPointSet As Boolean
    Protected dStraightLineDistance As Double

#End Region

End Class
''' <summary>
''' ArrayList-backed list of boxed PointF values. Lookups compare by value, so equal points are
''' indistinguishable.
''' </summary>
Public Class PointList
    Inherits CollectionBase

    ''' <summary>
    ''' Copies the points into a new array. An empty list returns Nothing rather than an empty
    ''' array.
    ''' </summary>
    Function ToPtArray() As PointF()
        If InnerList.Count > 0 Then
            Dim ptarray(0 To InnerList.Count - 1) As PointF
            InnerList.CopyTo(ptarray, 0)
            Return ptarray
        End If

    End Function
    ''' <summary>
    ''' Thins a polyline: a point is kept when it lies farther than weedTol from the point at idxSt.
    ''' The first and last points are always kept. Example: (0,0),(1,0),(10,0),(20,0) with tolerance
    ''' 5 drops (1,0) and returns the other three.
    ''' </summary>
    Function OptimizeptList(ByVal ptsIn As PointList, ByVal weedTol As Single) As PointList
        Dim ptsOut As New PointList
        Dim n As Integer = ptsIn.Count
        ' A two-point input is returned as the same instance, not a copy. Fewer than two points
        ' skip the loop and return an empty list.
        If n = 2 Then Return ptsIn
        Dim tmpVec As New SMVector
        Dim idxSt As Integer
        Dim idxEnd As Integer
        Dim vecDist As Double
        ' idxEnd advances on every pass, while idxSt advances by one only when a point is kept.
        For i As Integer = 1 To n - 1
            If i = 1 Then
                idxSt = 0
                idxEnd = 1
                tmpVec.StartPoint = ptsIn(idxSt)
                tmpVec.EndPoint = ptsIn(idxEnd)
                tmpVec.UpdateVector()
                ptsOut.Add(ptsIn.Item(0))

            ElseIf i = n - 1 Then
                ' The final point is added without a distance test and ends the loop.
                ptsOut.Add(ptsIn(i))
                Exit For
            Else
                tmpVec.StartPoint = ptsIn(idxSt)
                tmpVec.EndPoint = ptsIn(idxEnd)
                tmpVec.UpdateVector()
            End If
            vecDist = tmpVec.Distance
            If vecDist > weedTol Then
                ptsOut.Add(tmpVec.EndPoint)
                idxSt += 1
                idxEnd += 1
            Else
                idxEnd += 1
            End If
        Next i

        Return ptsOut
    End Function
    Sub Optimize(ByVal weedDist As Single)
        For i As Integer = 0 To Me.InnerList.Count - 1
        Next i

    End Sub
    ''' <summary>
    ''' The PointF is boxed into the ArrayList. Reads through Item unbox a copy, so changing the
    ''' returned point does not change the list.
    ''' </summary>
    Sub Add(ByVal opt As PointF)
        InnerList.Add(opt)
    End Sub
    ''' <summary>
    ''' An empty array adds nothing, because GetUpperBound(0) is -1.
    ''' </summary>
    Sub AddPoints(ByVal opts() As PointF)
        Dim ptTmp As PointF
        For i As Integer = 0 To opts.GetUpperBound(0)
            ptTmp = opts(i)
            InnerList.Add(ptTmp)
        Next i
    End Sub
    ''' <summary>
    ''' Removes only the first point equal by value. A missing point is ignored.
    ''' </summary>
    Sub RemovePoint(ByRef opt As PointF)
        If InnerList.Contains(opt) Then
            InnerList.Remove(opt)
        End If
    End Sub
    ''' <summary>
    ''' Index -1 reads as a default (0,0) point and is ignored on write. Other out-of-range indexes
    ''' throw from the ArrayList.
    ''' </summary>
    Default Property Item(ByVal iIndex As Integer) As PointF
        Get
            Dim ptVal As New PointF
            If iIndex <> -1 Then
                Dim val As Object
                val = InnerList.Item(iIndex)
                If val Is Nothing Then
                    Return Nothing
                Else
                    Return val
                End If
            End If
            Return ptVal
        End Get
        Set(ByVal Value As PointF)
            If iIndex <> -1 Then
                InnerList.Item(iIndex) = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns -1 when no equal point exists.
    ''' </summary>
    Function IndexOf(ByVal val As Object) As Long
        Return (InnerList.IndexOf(val))
    End Function
    Sub InsertAt(ByVal index As Integer, ByVal val As PointF)
        InnerList.Insert(index, val)
    End Sub

    ''' <summary>
    ''' Replaces the first point equal to ptToMove. If none matches, IndexOf gives -1 and the
    ''' indexer throws ArgumentOutOfRangeException.
    ''' </summary>
    Sub MovePt(ByVal ptToMove As PointF, ByVal newPtLocation As PointF)
        Dim tmppt As PointF
        Dim m As Integer = InnerList.IndexOf(ptToMove)
        tmppt = InnerList(m)
        tmppt.X = newPtLocation.X
        tmppt.Y = newPtLocation.Y
        InnerList(m) = tmppt
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

End Class
