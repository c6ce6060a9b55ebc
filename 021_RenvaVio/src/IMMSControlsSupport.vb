' Shared helpers for this application's forms: a check for serial-port conflicts across three port
' roles, a recursive routine that recolours a whole control tree, and a Vector class for 2D
' geometry, hit tests and points placed along a direction. Several ArrayList subclasses keep only
' one item type by sending AddRange through a filtering Add. Two Infragistics draw filters take
' over painting of tree expansion indicators and node text; each loads bitmaps in its constructor
' and releases them in Dispose. The rest are option holders and column descriptors for reports and
' ET settings grids, labelled through I18n lookups.
Option Compare Text
Imports BellaNia
Imports System.Drawing
Imports System.Windows.Forms
Imports DraraRen.clsFenlazoMath
Imports System.Drawing.Drawing2D
Imports L337Toolkit
Imports Infragistics.Win.UltraWinTree
Imports GenericCommManager
Imports Infragistics.Win
Imports IMSCore.CoreFramework
Imports UMD.HCIL.Piccolo.Util
Imports DraraRen
Partial Public Module IMMSControlsSupport
    ''' <summary>
    ''' Imports from kernel32. GetLocaleInfo is bound to the ANSI entry point and writes into
    ''' lpLCData, so a caller must pass a string already at least cchData characters long.
    ''' </summary>
    Public Declare Function GetSystemDefaultLCID Lib "kernel32" () As Long
    Public Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" _
     (ByVal Locale As Long, ByVal LCType As Long, ByVal lpLCData As String, _
      ByVal cchData As Long) As Long
    ''' <summary>
    ''' LCType codes for GetLocaleInfo that select a locale's short date pattern and its time
    ''' format; the long date pattern code follows below.
    ''' </summary>
    Public Const LOCALE_SSHORTDATE = &H1F
    Public Const LOCALE_STIMEFORMAT = &H1003

    Public Const LOCALE_SLONGDATE = &H20
    ''' <summary>
    ''' Pi to eleven decimals; VectorAngle uses it for the angles of axis-aligned directions.
    ''' </summary>
    Public Const PI As Double = 3.14159265359

    ''' <summary>
    ''' Reports whether the port chosen for role cpt is already assigned in sysData to one of the
    ''' other two roles. The port's own role is never compared, so reselecting the same port for
    ''' that role is not a conflict.
    ''' </summary>
    Public Function IsPortInUse(ByVal portVal As ComportEnumWrapper, ByVal cpt As GenericCommManager.CommPortType, ByVal sysData As IMMSSystem) As Boolean
        Try
            ' A port value of noport never conflicts with anything.
            If portVal.Value = CommPort_e.noport Then
                Return False
            Else
                ' Each role is checked against the other two. For example, cpt = ACC with a port
                ' equal to sysData.ModemPort returns True even when CCCPort differs. Port types
                ' other than ACC, CCC and Modem compare against nothing.
                Select Case cpt
                    Case CommPortType.ACC
                        If sysData.CCCPort = portVal.Value Then
                            Return True
                        End If
                        If sysData.ModemPort = portVal.Value Then
                            Return True
                        End If
                    Case CommPortType.CCC
                        If sysData.ACCHardwirePort = portVal.Value Then
                            Return True
                        End If
                        If sysData.ModemPort = portVal.Value Then
                            Return True
                        End If
                    Case CommPortType.Modem
                        If sysData.ACCHardwirePort = portVal.Value Then
                            Return True
                        End If
                        If sysData.CCCPort = portVal.Value Then
                            Return True
                        End If
                End Select
                ' No match among the other roles, or an unhandled port type, means the port is
                ' free.
                Return False
            End If
        Catch ex As Exception
            ' After the handler runs, the function falls out of the Try and returns the Boolean
            ' default, False.
            Dim exh As New UnexpectedExceptionHandler("IMMSControlsSupport")
            exh.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Shows the localized information box with a single OK button; any exception while showing it
    ''' is ignored.
    ''' </summary>
    Public Sub ShowCycleSoakDisabledMessage()
        Try
            MessageBox.Show(I18n.GetString("IMMS_CYCLESO_1904"), I18n.GetString("IMMS_EDITCYC_1905"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Recolours ctl and then every descendant, depth first. Containers, labels, check boxes, radio
    ''' buttons and ctlCustomManual become transparent, Splitters steel blue, and Buttons a
    ''' lightened UI colour. A TreeView keeps its own colour, but its children are still visited.
    ''' Every other control gets WhiteSmoke.
    ''' </summary>
    Friend Sub ApplyControlTheme(ByVal ctl As Windows.Forms.Control)
        Try
            If TypeOf (ctl) Is System.Windows.Forms.Panel Or TypeOf (ctl) Is System.Windows.Forms.GroupBox Or TypeOf (ctl) Is System.Windows.Forms.SplitContainer Then
                Try
                    ' Setting Transparent raises an exception on controls whose style does not
                    ' allow a transparent back colour; the inner Try keeps that from stopping the
                    ' walk over the rest of the tree.
                    ctl.BackColor = Color.Transparent
                    Exit Try
                Catch ex As Exception

                    Exit Try
                End Try

                'Handle the flatstyle issue for label ,checkbox and radiobutton 
            ElseIf TypeOf (ctl) Is Label Or TypeOf (ctl) Is CheckBox Or TypeOf (ctl) Is RadioButton Then
                Try
                    If TypeOf (ctl) Is Label Then
                        ' Labels get the flat style before their back colour is cleared, which the
                        ' comment above ties to how they render.
                        CType(ctl, Label).FlatStyle = FlatStyle.Flat
                    End If

                    ctl.BackColor = Color.Transparent
                    Exit Try
                Catch ex As Exception

                    Exit Try
                End Try

            ElseIf TypeOf (ctl) Is System.Windows.Forms.Splitter Then
                ctl.BackColor = Color.LightSteelBlue
            ElseIf TypeOf (ctl) Is System.Windows.Forms.Button Then
                ctl.BackColor = ControlPaint.Light(DraraRen.GlobalUtility.COLORS_IMMSUICOLOR_LIGHT)
            ElseIf TypeOf (ctl) Is ctlCustomManual Then
                ctl.BackColor = Color.Transparent
            ElseIf TypeOf (ctl) Is Windows.Forms.TreeView Then

            Else
                Try
                    ' Failures on this fallback colour are ignored, so the recursion below still
                    ' runs for this control.
                    ctl.BackColor = Color.WhiteSmoke
                Catch ex As Exception

                End Try
            End If

            ' This runs for every branch above, so each nested control is themed however deep it
            ' sits.
            If ctl.HasChildren Then
                For Each s As Control In ctl.Controls
                    ApplyControlTheme(s)
                Next
            End If
        Catch ex As Exception
            Dim exh As New UnexpectedExceptionHandler("IMMSControlsSupport")
            exh.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Serializable set of report options: which sections to include, where the file goes, and
    ''' which format ControllerReportType selects.
    ''' </summary>
    <System.Serializable()> _
    Public Class ControllerReportObject
        Public IncludeScheduling As Boolean
        Public IncludeNonWaterWindows As Boolean
        Public IncludeControllerHardware As Boolean
        Public IncludeStationSSGSettings As Boolean
        Public IncludeCustomManuals As Boolean
        Public IncludeETSettings As Boolean
        Public ReportPath As String
        Public ReportType As ControllerReportType
    End Class
    <System.Serializable()> _
    Public Enum ControllerReportType
        PDFReport
        XPSReport
        PlainText
    End Enum
    Public Enum TreeViewMode
        HomeMode
        RetrieveMode
        RetrievedControllers

    End Enum
    ''' <summary>
    ''' The explicit values fix each name's integer, so code that converts between these names and
    ''' numbers depends on this order.
    ''' </summary>
    Public Enum ETColumnName
        Name = 0
        Program = 1
        Deficit = 2
        Pct = 3
        Cycle = 4
        Soak = 5
        CycleSoakMode = 6
        PlantType = 7
        SlopePercentage = 8
        SoilType = 9
        Sun = 10
        SprinklerType = 11
        Precip = 12
        Efficiency = 13

    End Enum
    ''' <summary>
    ''' A 2D vector stored as deltas (DX, DY) with optional start and end points. Shared helpers
    ''' measure distance from a point to a line and test whether a point lies beside a segment.
    ''' </summary>
    Public Class Vector

        Protected _vecX As Single
        Protected _vecY As Single
        Protected _srtPoint As PointF
        Protected _endPoint As PointF
        ''' <summary>
        ''' These flags record whether each point was really set. UpdateVector recomputes the deltas
        ''' only when both are True.
        ''' </summary>
        Protected _srtPointInit As Boolean
        Protected _endPointInit As Boolean
        Protected _theta As Double

        ''' <summary>
        ''' Euclidean distance between two points, from their coordinate differences.
        ''' </summary>
        Public Shared Function ReturnDistance(ByVal pt1 As PointF, ByVal pt2 As PointF) As Double
            Return Vector.GetDistance(pt2.X - pt1.X, pt2.Y - pt1.Y)
        End Function
        ''' <summary>
        ''' Returns the perpendicular distance from the hit point P to the infinite 3D line through
        ''' start A along direction d, as sqrt(|AP|^2 - (AP·d/|d|)^2). blnOutOfRange is set from a
        ''' 2D test on whether P lies beside the segment from A to A+d. The direction must be
        ''' non-zero, or the divisions by its length give NaN.
        ''' </summary>
        Public Shared Function DistPointToLine(ByVal hitPtx As Single, ByVal hitPty As Single, ByVal hitPtz As Single, ByVal TLX1 As Single, ByVal TLY1 As Single, ByVal TLZ1 As Single, ByVal vecXTarg As Single, ByVal vecYTarg As Single, ByVal vecZTarg As Single, ByRef blnOutOfRange As Boolean) As Single
            ' hitPtx = x - coord of hit point
            ' hitPty = y - coord of hit pt
            ' TLX1 = x location of trace line's initial point
            ' TLY1 = y location of trace line's initial point
            ' TLZ1 = z - loc of trace line's initial point
            ' vecXTarg = x - direction of the trace line
            ' vecYTarg = y - direction of the trace line
            ' vecZTarg = z - direction of the trace line
            Dim theta_p_o As Double
            Dim theta_p_l As Double
            Dim theta_o_l As Double
            Dim mag_p_o As Double
            Dim mag_ptTL_pt_collision As Double
            Dim numerator As Double
            Dim vec_tt_pt_collision As Double
            Dim vec_tt As Double
            Dim vec_tt_mag As Double
            Dim a As Double
            Dim b As Double
            Dim c As Double
            Dim res As Double
            Dim recipYInterceptSlope As Single
            Dim YIntVal As Single
            Dim collisionPt As PointF = New PointF
            Dim TLPt1 As PointF = New PointF
            Dim TLPt2 As PointF

            TLPt2 = New PointF
            ' Only X and Y are kept for the range test, so that test ignores Z.
            collisionPt.X = hitPtx
            collisionPt.Y = hitPty

            TLPt1.X = TLX1
            TLPt1.Y = TLY1
            ' The segment end for the range test is the start point plus one direction vector, so
            ' the "range" spans exactly one length of d.
            a = TLX1 + vecXTarg
            b = TLY1 + vecYTarg
            c = TLZ1 + vecZTarg
            TLPt2.X = a
            TLPt2.Y = b

            ' a, b and c are reused here as the components of AP, the vector from the line's start
            ' to the hit point.
            a = hitPtx - TLX1 'vect b/t start pt of trace line and 
            ' Hit pt
            b = hitPty - TLY1
            c = hitPtz - TLZ1
            recipYInterceptSlope = vecXTarg / vecYTarg
            ' recall the formula for inverse slope 
            If recipYInterceptSlope <> 0 Then
                YIntVal = -(1 / (recipYInterceptSlope))

            End If

            mag_p_o = Math.Sqrt(a * a + b * b + c * c) ' vector b/t start of trace line and collision pt

            theta_p_o = a / mag_p_o

            theta_p_l = b / mag_p_o
            theta_o_l = c / mag_p_o
            ' The squared length of AP, the hypotenuse term in the final Pythagorean step.
            vec_tt_mag = a * a + b * b + c * c
            ' The dot product AP·d; dividing it by |d| below gives the length of AP's projection
            ' onto the line.
            numerator = a * vecXTarg + b * vecYTarg + c * vecZTarg
            mag_ptTL_pt_collision = Math.Sqrt(vecXTarg * vecXTarg + vecYTarg * vecYTarg + vecZTarg * vecZTarg)
            Dim a1 As Double = vecXTarg / mag_ptTL_pt_collision
            Dim b1 As Double = vecYTarg / mag_ptTL_pt_collision
            Dim c1 As Double = vecZTarg / mag_ptTL_pt_collision
            vec_tt = theta_p_o * a1 + theta_p_l * b1 + theta_o_l * c1


            ' vect(PO)* vect(TT) = (Magnitudes of vect(PO) and vect(TT))*cos(theta) 
            ' ' where theta is the angle that subtends the start of 
            ' the trace line to the collision pt
            If IsPtWithinRange(collisionPt, TLPt1, TLPt2) Then
                blnOutOfRange = False
            Else
                blnOutOfRange = True
            End If

            ' Worked example: P=(3,4,0), A=(0,0,0), d=(1,0,0) gives |AP|^2=25, projection 3,
            ' distance sqrt(25-9)=4. P's X of 3 lies beyond the segment from X=0 to X=1, so
            ' blnOutOfRange is True.
            res = (numerator) / (mag_ptTL_pt_collision)
            Return Math.Sqrt(vec_tt_mag - CSng(res) ^ 2)
        End Function
        ''' <summary>
        ''' True when ptHit lies strictly between the two lines through the segment's endpoints that
        ''' are perpendicular to it, meaning its projection falls inside the segment. Points exactly
        ''' on either boundary line return False.
        ''' </summary>
        Public Shared Function IsPtWithinRange(ByVal ptHit As PointF, ByVal ptLSt As PointF, ByVal ptLEnd As PointF) As Boolean
            Dim recipLineSlope As Double
            Dim DXVal As Single
            Dim YValLS As Double
            Dim PtVal As Double
            Dim YValLE As Double
            ' Segments with a Y change take this branch; horizontal segments go to the Else at the
            ' end.
            If ptLEnd.Y - ptLSt.Y <> 0 Then
                DXVal = ptLEnd.X - ptLSt.X
                ' A vertical segment's perpendiculars are horizontal lines, so only Y is compared,
                ' with the larger endpoint Y as the upper bound.
                If DXVal = 0 Then
                    recipLineSlope = 0
                    If ptLEnd.Y > ptLSt.Y Then
                        If ptHit.Y > ptLSt.Y And ptHit.Y < ptLEnd.Y Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        If ptHit.Y > ptLEnd.Y And ptHit.Y < ptLSt.Y Then
                            Return True
                        Else
                            Return False
                        End If

                    End If
                End If

                ' For a sloped segment, both perpendicular lines of slope -1/m are evaluated at
                ' ptHit.X. For example, segment (0,0)-(2,2) has m=1 and m'=-1; hit (1,0.5) gives
                ' YValLS=-1 and YValLE=3, and 0.5 lies between them, so the result is True.
                If DXVal > 0 Then
                    recipLineSlope = (ptLEnd.Y - ptLSt.Y) / (ptLEnd.X - ptLSt.X)
                    recipLineSlope = -(1.0 / recipLineSlope)
                    YValLS = ((recipLineSlope) * ptHit.X) - ((recipLineSlope) * ptLSt.X) + ptLSt.Y
                    YValLE = recipLineSlope * ptHit.X - recipLineSlope * ptLEnd.X + ptLEnd.Y
                    ' Whichever perpendicular line is higher at ptHit.X becomes the upper bound,
                    ' so the test works whichever way the segment points.
                    If YValLS > YValLE Then
                        If ptHit.Y > YValLE And ptHit.Y < YValLS Then
                            Return True

                        Else
                            Return False
                        End If
                    Else
                        If ptHit.Y > YValLS And ptHit.Y < YValLE Then
                            Return True
                        Else
                            Return False
                        End If
                    End If

                End If
                ' The same perpendicular test for segments running toward negative X; the slope
                ' formula gives the same lines whichever way X changes.
                If DXVal < 0 Then
                    recipLineSlope = (ptLEnd.Y - ptLSt.Y) / (ptLEnd.X - ptLSt.X)
                    recipLineSlope = -(1.0 / recipLineSlope)
                    YValLS = ((recipLineSlope) * ptHit.X) - ((recipLineSlope) * ptLSt.X) + ptLSt.Y
                    YValLE = recipLineSlope * ptHit.X - recipLineSlope * ptLEnd.X + ptLEnd.Y
                    If YValLS > YValLE Then
                        If ptHit.Y > YValLE And ptHit.Y < YValLS Then
                            Return True

                        Else
                            Return False
                        End If
                    Else
                        If ptHit.Y > YValLS And ptHit.Y < YValLE Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                ' A horizontal segment's perpendiculars are vertical lines, so only X is compared,
                ' strictly between the two endpoint X values.
                If ptLSt.X > ptLEnd.X Then
                    If ptHit.X > ptLEnd.X And ptHit.X < ptLSt.X Then
                        Return True

                    Else
                        Return False
                    End If
                Else
                    If ptHit.X > ptLSt.X And ptHit.X < ptLEnd.X Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            End If
        End Function
        ''' <summary>
        ''' Length computed from the stored deltas, not from the points, so it reflects whatever DX
        ''' and DY were last set to.
        ''' </summary>
        Public ReadOnly Property Distance() As Double
            Get
                Return GetDistance(_vecX, _vecY)
            End Get
        End Property
        ''' <summary>
        ''' The setters also mark the point as initialised, which UpdateVector requires.
        ''' </summary>
        Public Property EndPoint() As PointF
            Get
                Return _endPoint
            End Get
            Set(ByVal Value As PointF)
                _endPoint = Value
                _endPointInit = True
            End Set
        End Property
        Public Property StartPoint() As PointF
            Get
                Return _srtPoint
            End Get
            Set(ByVal Value As PointF)
                _srtPoint = Value
                _srtPointInit = True
            End Set
        End Property
        ''' <summary>
        ''' Same length as Distance, read through the DX and DY properties.
        ''' </summary>
        Public Function GetDistance() As Double
            Return (DX ^ 2 + DY ^ 2) ^ 0.5

        End Function
        ''' <summary>
        ''' Euclidean length of a (dx, dy) pair; for example, (3,4) gives 5.
        ''' </summary>
        Public Shared Function GetDistance(ByVal dxVal As Double, ByVal dyVal As Double) As Double
            Return (dxVal ^ 2 + dyVal ^ 2) ^ 0.5
        End Function
        ''' <summary>
        ''' Direction angle of (dx, dy) in radians. The four quadrants use Atan2, which yields
        ''' values in (-π, π). The axis cases return 0, π/2, π and 1.5π, so straight down is 1.5π
        ''' while a down-right vector is negative. (0,0) matches no branch and returns the default
        ''' 0.
        ''' </summary>
        Public Function VectorAngle(ByVal dx As Double, ByVal dy As Double) As Double
            ' created 9/22/04
            Dim mag As Double
            mag = GetDistance(dx, dy)
            If dx > 0 And dy > 0 Then
                Return Math.Atan2(dy, dx)

            ElseIf dx < 0 And dy > 0 Then
                Return Math.Atan2(dy, dx)
            ElseIf dx < 0 And dy < 0 Then
                Return Math.Atan2(dy, dx)
            ElseIf dx > 0 And dy < 0 Then
                Return Math.Atan2(dy, dx)
            ElseIf dx = 0 And dy < 0 Then
                ' Axis-aligned directions use the module's PI. Cos and sin of these angles still
                ' give the expected unit steps for the GeneratePtOnVector overloads.
                Return 1.5 * PI
            ElseIf dx = 0 And dy > 0 Then
                Return 0.5 * PI
            ElseIf dy = 0 And dx > 0 Then
                Return 0
            ElseIf dy = 0 And dx < 0 Then
                Return PI
            End If
        End Function
        ''' <summary>
        ''' Also overwrites this instance's EndPoint with StartPoint+(DX,DY), using the instance's
        ''' StartPoint rather than StPt. The returned point is distFromStPt along the (DX,DY)
        ''' direction from StPt. Example: DX=3, DY=4, distance 10 gives StPt+(6,8).
        ''' </summary>
        Public Function GeneratePtOnVector(ByVal StPt As PointF, ByVal DX As Single, ByVal DY As Single, ByVal distFromStPt As Single) As PointF
            EndPoint = New PointF(StartPoint.X + DX, StartPoint.Y + DY)
            Dim newTheta As Double = VectorAngle(DX, DY)
            Dim newVecDeltaX As Double = distFromStPt * Math.Cos(newTheta)
            Dim newVecDeltaY As Double = distFromStPt * Math.Sin(newTheta)


            Return New PointF(StPt.X + newVecDeltaX, StPt.Y + newVecDeltaY)
        End Function
        ''' <summary>
        ''' Places a point distFromStPt from StPt at the given angle in radians; a negative distance
        ''' steps the opposite way.
        ''' </summary>
        Public Function GeneratePtOnVector(ByVal StPt As PointF, ByVal angRadians As Single, ByVal distFromStPt As Single) As PointF


            Dim newTheta As Double = angRadians
            Dim newVecDeltaX As Double = distFromStPt * Math.Cos(newTheta)
            Dim newVecDeltaY As Double = distFromStPt * Math.Sin(newTheta)


            Return New PointF(StPt.X + newVecDeltaX, StPt.Y + newVecDeltaY)
        End Function
        ''' <summary>
        ''' Steps distFromStPt from StPt toward EndPt. The result can pass EndPt when the distance
        ''' exceeds the gap; this instance is not changed.
        ''' </summary>
        Public Function GeneratePtOnVector(ByVal StPt As PointF, ByVal EndPt As PointF, ByVal distFromStPt As Single) As PointF


            Dim DX As Double = EndPt.X - StPt.X
            Dim DY As Double = EndPt.Y - StPt.Y
            Dim newTheta As Double = VectorAngle(DX, DY)

            Dim newVecDeltaX As Double = distFromStPt * Math.Cos(newTheta)
            Dim newVecDeltaY As Double = distFromStPt * Math.Sin(newTheta)


            Return New PointF(StPt.X + newVecDeltaX, StPt.Y + newVecDeltaY)
        End Function
        Public Property DX() As Single
            Get
                Return _vecX
            End Get
            Set(ByVal Value As Single)
                _vecX = Value
            End Set
        End Property
        Public Property DY() As Single
            Get
                Return _vecY
            End Get
            Set(ByVal Value As Single)
                _vecY = Value
            End Set
        End Property
        ''' <summary>
        ''' Both points count as set, so UpdateVector fills DX and DY from them immediately.
        ''' </summary>
        Public Sub New(ByVal pt1 As PointF, ByVal pt2 As PointF)
            StartPoint = pt1
            EndPoint = pt2
            _srtPointInit = True
            _endPointInit = True
            UpdateVector()

        End Sub
        ''' <summary>
        ''' An empty vector: zero deltas and no points, so UpdateVector returns False until both
        ''' points are assigned.
        ''' </summary>
        Public Sub New()
            _srtPointInit = False
            _endPointInit = False

        End Sub
        Public Sub New(ByVal dx As Single, ByVal dy As Single)
            _vecX = dx
            _vecY = dy
            _srtPointInit = False
            _endPointInit = False
        End Sub

        ''' <summary>
        ''' Only the start point is set, so the deltas stay zero until an EndPoint is assigned and
        ''' UpdateVector runs.
        ''' </summary>
        Public Sub New(ByVal stPt As PointF)
            StartPoint = stPt
            _endPointInit = False
        End Sub
        ''' <summary>
        ''' Deltas come from the arguments; with no end point flagged, UpdateVector leaves them
        ''' untouched.
        ''' </summary>
        Public Sub New(ByVal dx As Single, ByVal dy As Single, ByVal stPt As PointF)
            _vecX = dx
            _vecY = dy
            StartPoint = stPt
        End Sub

        ''' <summary>
        ''' Recomputes DX and DY as EndPoint minus StartPoint and returns True, but only when both
        ''' points were set. Otherwise it returns False and keeps the current deltas.
        ''' </summary>
        Public Function UpdateVector() As Boolean
            ' created 9/22/04
            ' compute the distance in x and in y from Startpt to EndPt
            If _srtPointInit And _endPointInit Then


                DX = EndPoint.X - StartPoint.X
                DY = EndPoint.Y - StartPoint.Y
                Return True
            Else
                Return False

            End If

        End Function

        ''' <summary>
        ''' Rotates a vector about its start point and returns a new Vector from the same start to
        ''' the rotated tip. It returns Nothing when either delta is zero, and also after an
        ''' exception is passed to the handler.
        ''' </summary>
        Public Shared Function RotateVector(ByVal vecIn As Vector, ByVal theta As Single) As Vector
            Dim tfMat As Drawing2D.Matrix
            Dim vecArr() As PointF
            Dim retVec As Vector
            Try
                ' Horizontal and vertical input vectors fail this test, so they are never rotated.
                If vecIn.DX <> 0 AndAlso vecIn.DY <> 0 Then
                    tfMat = New Drawing2D.Matrix

                    ' Matrix.RotateAt takes its angle in degrees, so theta is degrees here, unlike
                    ' the radians used by VectorAngle.
                    tfMat.RotateAt(theta, vecIn.StartPoint, Drawing2D.MatrixOrder.Append)
                    vecArr = New PointF(0) {}
                    ' The tip that gets rotated is 12 units along the input direction, so the
                    ' result is always 12 long whatever the input's length.
                    vecArr(0) = vecIn.GeneratePtOnVector(vecIn.StartPoint, vecIn.EndPoint, 12)
                    tfMat.TransformPoints(vecArr)
                    tfMat.Dispose()
                    retVec = New Vector(vecIn.StartPoint, vecArr(0))
                    retVec.UpdateVector()
                    Return retVec
                Else

                    Return Nothing
                End If

            Catch ex As Exception
                Dim exh As New UnexpectedExceptionHandler("SMTools")
                exh.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' The result is vec2 minus vec1 (second minus first). It has deltas only, with no points
        ''' set.
        ''' </summary>
        Public Function Subtract(ByVal vec1 As Vector, ByVal vec2 As Vector) As Vector
            Dim retVal As Vector
            retVal = New Vector()
            retVal.DX = vec2.DX - vec1.DX
            retVal.DY = vec2.DY - vec1.DY
            Return retVal
        End Function
        ''' <summary>
        ''' Component-wise sum of the two vectors' deltas; the result carries no start or end point.
        ''' </summary>
        Public Function Add(ByVal vec1 As Vector, ByVal vec2 As Vector) As Vector
            Dim retVal As Vector
            retVal = New Vector()
            retVal.DX = vec1.DX + vec2.DX
            retVal.DY = vec1.DY + vec2.DY

            Return retVal
        End Function
    End Class
    ''' <summary>
    ''' ArrayList that stores only Alarm instances; any other value given to Add is dropped without
    ''' an error.
    ''' </summary>
    Public Class AlarmsList
        Inherits ArrayList

        Overrides Function Add(ByVal value As Object) As Integer
            If TypeOf (value) Is IMSCore.CoreFramework.Alarm Then
                Return MyBase.Add(value)
            End If


        End Function
        ''' <summary>
        ''' Sends each item through the filtering Add, so bulk adds skip non-Alarm items as well.
        ''' </summary>
        Public Overrides Sub AddRange(ByVal c As System.Collections.ICollection)
            Dim o As Object
            For Each o In c
                Add(o)

            Next
        End Sub


    End Class

    ''' <summary>
    ''' ArrayList typed for EMUSubEvent items through an overloaded indexer and Add.
    ''' </summary>
    Public Class IrrigationEventsList
        Inherits System.Collections.ArrayList

        Default Overloads Property Item(ByVal index As Integer) As ControllerEmulation.EMUSubEvent
            Get
                Return MyBase.Item(index)
            End Get
            Set(ByVal Value As ControllerEmulation.EMUSubEvent)
                ' Assignments that are neither an EMUSubEvent nor Nothing leave the slot
                ' unchanged.
                If TypeOf (Value) Is ControllerEmulation.EMUSubEvent Or Value Is Nothing Then
                    MyBase.Item(index) = Value
                End If
            End Set
        End Property
        Overloads Function Add(ByVal value As ControllerEmulation.EMUSubEvent) As Integer
            If TypeOf (value) Is ControllerEmulation.EMUSubEvent Then
                MyBase.Add(value)
            End If


        End Function
        ''' <summary>
        ''' Each element is cast with CType, so any element that is not an EMUSubEvent raises
        ''' InvalidCastException. Nothing elements pass the cast and are then skipped by Add.
        ''' </summary>
        Public Overrides Sub AddRange(ByVal c As System.Collections.ICollection)
            Dim o As Object
            For Each o In c
                Me.Add(CType(o, ControllerEmulation.EMUSubEvent))

            Next
        End Sub
    End Class
    ''' <summary>
    ''' ArrayList that keeps only NonWaterWindow items, filtering in Add, AddRange and the indexer
    ''' setter.
    ''' </summary>
    Public Class NonWaterWindowsList
        Inherits ArrayList


        Overrides Function Add(ByVal value As Object) As Integer
            If TypeOf (value) Is NonWaterWindow Then
                MyBase.Add(value)
            End If


        End Function
        Public Overrides Sub AddRange(ByVal c As System.Collections.ICollection)
            Dim o As Object
            For Each o In c
                Add(o)

            Next
        End Sub
        ''' <summary>
        ''' Reads return the stored object unchanged; writes accept only a NonWaterWindow or Nothing
        ''' and ignore anything else.
        ''' </summary>
        Default Public Overrides Property Item(ByVal index As Integer) As Object
            Get


                Return MyBase.Item(index)
            End Get
            Set(ByVal Value As Object)
                If TypeOf (Value) Is NonWaterWindow Or Value Is Nothing Then
                    MyBase.Item(index) = Value
                End If
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Infragistics draw filter that paints the tree's expand/collapse glyphs with the
    ''' application's own bitmaps, converted from icon resources once per filter instance.
    ''' </summary>
    Public Class ExpansionIndicatorDrawFilter
        Implements IUIElementDrawFilter, IDisposable
        Private _expandedImg As Image
        Private _unExpandedImg As Image
        Public Sub New()
            _expandedImg = My.Resources.node_expanded.ToBitmap()
            _unExpandedImg = My.Resources.node_collapsed.ToBitmap()

        End Sub

        ''' <summary>
        ''' Only expansion-indicator elements are intercepted, and only before they draw; every
        ''' other element keeps default rendering.
        ''' </summary>
        Public Function GetPhasesToFilter(ByRef drawParams As UIElementDrawParams) As DrawPhase Implements IUIElementDrawFilter.GetPhasesToFilter
            If TypeOf drawParams.Element Is Infragistics.Win.UltraWinTree.ExpansionIndicatorUIElement Then
                Return DrawPhase.BeforeDrawElement
            Else
                Return DrawPhase.None

            End If
        End Function

        ''' <summary>
        ''' Chooses the expanded or collapsed bitmap from the owning node's state and scales it into
        ''' the indicator's rectangle.
        ''' </summary>
        Public Function DrawElement(ByVal drawPhase As Infragistics.Win.DrawPhase, ByRef drawParams As UIElementDrawParams) As Boolean Implements IUIElementDrawFilter.DrawElement
            Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode
            Dim img As Image
            node = CType(drawParams.Element.GetContext(GetType(Infragistics.Win.UltraWinTree.UltraTreeNode), True), Infragistics.Win.UltraWinTree.UltraTreeNode)
            img = Nothing
            If node.Expanded Then
                img = _expandedImg
            Else
                img = _unExpandedImg
            End If
            drawParams.DrawImage(img, drawParams.Element.Rect, True)



            ' True tells the tree that this element has been drawn, so the default indicator is
            ' not painted over the bitmap.
            Return True

        End Function
        ''' <summary>
        ''' Releases both bitmaps and clears the fields, so a second call finds Nothing and does
        ''' nothing.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _unExpandedImg IsNot Nothing Then
                _unExpandedImg.Dispose()
                _unExpandedImg = Nothing
            End If
            If _expandedImg IsNot Nothing Then
                _expandedImg.Dispose()
                _expandedImg = Nothing
            End If

        End Sub
    End Class
    ''' <summary>
    ''' Draw filter that repaints node text in the regular font style, in black, for nodes whose Tag
    ''' is Nothing.
    ''' </summary>
    Public Class TreeNodeDrawFilter
        Implements IUIElementDrawFilter, IDisposable
        Private _expandedImg As Image
        Private _unExpandedImg As Image
        Public Sub New()
            _expandedImg = My.Resources.node_expanded.ToBitmap()
            _unExpandedImg = My.Resources.node_collapsed.ToBitmap()

        End Sub

        ''' <summary>
        ''' Hooks node-text elements at the point before their child elements draw.
        ''' </summary>
        Public Function GetPhasesToFilter(ByRef drawParams As UIElementDrawParams) As DrawPhase Implements IUIElementDrawFilter.GetPhasesToFilter
            If TypeOf drawParams.Element Is Infragistics.Win.UltraWinTree.NodeTextUIElement Then
                Return DrawPhase.BeforeDrawChildElements
            Else
                Return DrawPhase.None

            End If
        End Function

        Public Function DrawElement(ByVal drawPhase As Infragistics.Win.DrawPhase, ByRef drawParams As UIElementDrawParams) As Boolean Implements IUIElementDrawFilter.DrawElement

            Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode
            node = CType(drawParams.Element.GetContext(GetType(Infragistics.Win.UltraWinTree.UltraTreeNode), True), Infragistics.Win.UltraWinTree.UltraTreeNode)

            If node IsNot Nothing Then

                ' Only untagged nodes are drawn here; for tagged nodes nothing is drawn by this
                ' filter.
                If node.Tag Is Nothing Then

                    ' The font keeps the tree's family and size but forces the regular style
                    ' looked up through I18n. Both the font and the brush are disposed after each
                    ' draw.
                    Using font As System.Drawing.Font = New Font(drawParams.Font.FontFamily, drawParams.Font.Size, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Point)
                    Using brush As New SolidBrush(Color.Black)
                        Dim rect As RectangleF = CType(drawParams.Element.RectInsideBorders, RectangleF)
                        drawParams.Graphics.DrawString(node.Text, font, brush, rect)
                    End Using
                    End Using
                End If
            End If


            Return True

        End Function
        ''' <summary>
        ''' Releases the two bitmaps created in the constructor, clearing each field so that repeat
        ''' calls are harmless.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If _unExpandedImg IsNot Nothing Then
                _unExpandedImg.Dispose()
                _unExpandedImg = Nothing
            End If
            If _expandedImg IsNot Nothing Then
                _expandedImg.Dispose()
                _expandedImg = Nothing
            End If

        End Sub
    End Class

    ''' <summary>
    ''' A grid column descriptor: an internal column key plus a visibility flag, shown to the user
    ''' through a localized label.
    ''' </summary>
    Public Class ETColumn
        Private _colName As String
        Private _visible As Boolean

        Public Sub New()
            _colName = ""
            _visible = True
        End Sub
        Public Overrides Function ToString() As String
            ' Len treats an unset name as length 0, so both Nothing and an empty name show the
            ' localized N/A text.
            If Len(_colName) > 0 Then
                Return getDisplayString(_colName)

            Else
                Return I18n.GetString("CTLC_NA_2149")
            End If

        End Function
        ''' <summary>
        ''' Read-only copy of ToString, for binding and display.
        ''' </summary>
        Public ReadOnly Property DisplayText() As String
            Get

                Return ToString()

            End Get
        End Property
        ''' <summary>
        ''' Hidden from property browsers so that only the localized label and Visible appear there.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public Property Column() As String
            Get
                Return _colName
            End Get
            Set(ByVal Value As String)
                _colName = Value
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property
        Private Function getDisplayString(ByVal inString As String) As String
            ' Option Compare Text makes these Case matches case-insensitive, so "name" also maps.
            ' Keys with no match come back as the raw key.
            Select Case inString
                Case "Name"
                    Return I18n.GetString("FRMC_NAME_294")

                Case "Program"
                    Return I18n.GetString("CTLA_PROGRAM_1213")
                Case "Deficit"
                    Return I18n.GetString("IMMS_DEFICIT_2235")
                Case "Cycle"
                    Return I18n.GetString("CTLE_CYCLE_2090")
                Case "Soak"
                    Return I18n.GetString("CTLE_SOAK_2091")
                Case "Maturity"
                    Return I18n.GetString("CTLE_MATURIT_2092")
                Case "Soil"
                    Return I18n.GetString("CTLE_SOIL_2093")
                Case "Sun"
                    Return I18n.GetString("FORM_SUN_81")
                Case "Precip"
                    Return I18n.GetString("CTLE_PRECIP_2094")
                Case "Efficiency"
                    Return I18n.GetString("CTLE_EFFICIE_2097")
                Case "Pct"
                    Return I18n.GetString("CTLE_ETPCT_1463")
                Case "CycleSoakMode"
                    Return I18n.GetString("CTLE_CYCLESO_1464")
                Case "PlantType"
                    Return I18n.GetString("CTLP_PLANTTY_1570")
                Case "SlopePct"
                    Return I18n.GetString("CTLE_SLOPE_1465")
                Case "SprinklerType"
                    Return I18n.GetString("CTLE_SPRINKL_1466")
                Case Else
                    Return inString
            End Select
        End Function
    End Class
    ''' <summary>
    ''' Named option whose Apply flag starts as True; Name stays Nothing until assigned.
    ''' </summary>
    Public Class ETManIrrDeficitOption

        Private _name As String
        Private _apply As Boolean

        Public Sub New()
            _apply = True
        End Sub
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property
        Public Property Apply() As Boolean
            Get
                Return _apply
            End Get
            Set(ByVal Value As Boolean)
                _apply = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Typed list of ETColumn descriptors that holds a set of column visibility settings.
    ''' </summary>
    Public Class ETSettingsColumnVisibility
        Inherits System.Collections.Generic.List(Of ETColumn)

    End Class

End Module
