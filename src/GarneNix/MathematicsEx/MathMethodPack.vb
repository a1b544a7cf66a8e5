' Shared geometry and arithmetic helpers built on System.Drawing points. They orbit or rotate a
' point by an angle in degrees, measure distances from a point to another point, a line or a
' segment, intersect lines and segments, and find the angle of a point around a center.
' GetSegmentCrossPoint builds on GetLineCrossPoint and refines its status, and both return the
' nested CrossPoint structure tagged with a ResultStatus value. A few boolean, swap, GCD and LCM
' helpers sit alongside. All methods are Shared and no fields are kept, so calls are independent
' of order.
Imports System.Drawing

Namespace GarneNix.MathematicsEx
    Public Class MathMethodPack

#Region "Circle Motion Methods"

        ''' <summary>
        ''' 座標を中心とした円運動を行うメソッド
        ''' </summary>
        ''' <param name="Center">円の中心（座標）</param>
        ''' <param name="Radius">円の半径（座標の数）</param>
        ''' <param name="Angle">動く角度（度数法）</param>
        Public Shared Function CircleMotion(ByVal Center As Point,
                                            ByVal Radius As Single,
                                            ByVal Angle As Double) As Point
            CircleMotion = New Point()

            ' Converts degrees to radians and places the point Radius away from Center along that
            ' angle; CType to Integer rounds to the nearest whole coordinate, so Center (0,0),
            ' Radius 10, Angle 90 yields (0,10) even though the cosine term is a tiny nonzero
            ' value.
            Dim sAngle As Double = Angle / 180 * Math.PI
            CircleMotion.X = CType(Center.X + Radius * Math.Cos(sAngle), Integer)
            CircleMotion.Y = CType(Center.Y + Radius * Math.Sin(sAngle), Integer)
            Return CircleMotion
        End Function
        Public Shared Function CircleMotion(ByVal Center As PointF,
                                            ByVal Radius As Single,
                                            ByVal Angle As Double) As PointF
            CircleMotion = New PointF()

            ' Same calculation as the Point overload, but the result keeps its fractions instead
            ' of being rounded.
            Dim sAngle As Double = Angle / 180 * Math.PI
            CircleMotion.X = CType(Center.X + Radius * Math.Cos(sAngle), Single)
            CircleMotion.Y = CType(Center.Y + Radius * Math.Sin(sAngle), Single)
            Return CircleMotion
        End Function
        ''' <summary>
        ''' 座標を中心とした転がり運動を行うメソッド
        ''' </summary>
        ''' <param name="Center">中心点となる座標（始点）</param>
        ''' <param name="RollingPoint">移動点となる座標（終点）</param>
        ''' <param name="Angle">移動点が中心点に対して移動する角度（度数法）</param>
        Public Shared Function RollMotion(ByVal Center As Point,
                                          ByVal RollingPoint As Point,
                                          ByVal Angle As Single) As PointF
            RollMotion = New PointF()

            ' Rotates RollingPoint about Center: the offset from Center is turned by the 2D
            ' rotation formula and Center is added back, so Center (0,0), RollingPoint (10,0) and
            ' Angle 90 give about (0,10); the angle is held in Single, so results carry Single
            ' precision.
            Dim sAngle As Single = Angle / 180 * Math.PI
            With RollMotion
                .X = (RollingPoint.X - Center.X) * Math.Cos(sAngle) -
                     (RollingPoint.Y - Center.Y) * Math.Sin(sAngle) + Center.X
                .Y = (RollingPoint.X - Center.X) * Math.Sin(sAngle) +
                     (RollingPoint.Y - Center.Y) * Math.Cos(sAngle) + Center.Y
            End With
            Return RollMotion
        End Function

#End Region

#Region "Line Methods"

        ''' <summary>
        ''' 座標から直線へ垂線を下ろした時の距離（長さ）を求めるメソッド
        ''' </summary>
        Public Shared Function GetDistance_P2L(ByVal PointX As Integer, ByVal PointY As Integer, ByVal LineX1 As Integer, ByVal LineY1 As Integer, ByVal LineX2 As Integer, ByVal LineY2 As Integer) As Single

            ' At, Bt and Ct are the coefficients of Ax + By + C = 0 through both points, and the
            ' distance is |Ax + By + C| / sqrt(A² + B²); for line (0,0)-(10,0) and point (15,3)
            ' this is 30 / 10 = 3, even though the point lies past x = 10, because the line is
            ' unbounded.
            Dim At As Single = LineY1 - LineY2
            Dim Bt As Single = LineX2 - LineX1
            Dim Ct As Single = LineX1 * LineY2 - LineX2 * LineY1
            Return Math.Abs(At * PointX + Bt * PointY + Ct) _
                / Math.Sqrt(Math.Pow(At, 2) + Math.Pow(Bt, 2))

        End Function

        ''' <summary>
        ''' 座標から線分へ垂線を下ろした時の距離（長さ）を求めるメソッド
        ''' </summary>
        Public Shared Function GetDistance_P2LL(ByVal PointX As Integer, ByVal PointY As Integer,
                                                ByVal LineX1 As Integer, ByVal LineY1 As Integer,
                                                ByVal LineX2 As Integer, ByVal LineY2 As Integer,
                                                Optional ByRef ErrorMode As Boolean = False) As Double

            Dim Bunbo As Single
            Dim Bunshi As Single
            Dim ht As Single = LineX2 - LineX1
            Dim vt As Single = LineY2 - LineY1

            ' medium variables
            Bunbo = Math.Pow(ht, 2) + Math.Pow(vt, 2)
            ' Bunbo is the squared segment length and Bunshi the dot product of the segment
            ' direction with the vector from the point to (LineX1, LineY1), so their negated ratio
            ' is the projection used below.
            Bunshi = ht * (LineX1 - PointX) + vt * (LineY1 - PointY)

            ' Ratio is where the perpendicular foot lies along the segment, 0 at (LineX1,LineY1)
            ' and 1 at (LineX2,LineY2); e.g. segment (0,0)-(10,0) and point (15,3) give 150 / 100
            ' = 1.5.
            Dim Ratio As Single = -Bunshi / Bunbo

            ' ErrorMode is read and written: passed in True, a foot outside the segment returns -1
            ' and a foot inside resets the flag to False; passed in False, the foot is clamped to
            ' the nearer endpoint and the flag comes back True only when clamping happened.
            If ErrorMode = True Then
                If Ratio < 0 Or Ratio > 1 Then Return -1 ' Error Mode
                ErrorMode = False
            Else
                If Ratio < 0 Then
                    Ratio = 0
                    ErrorMode = True
                ElseIf Ratio > 1 Then
                    Ratio = 1
                    ErrorMode = True
                End If
            End If

            ' The foot, or clamped endpoint, lies Ratio of the way from the first endpoint to the
            ' second.
            Dim CrossPointX As Single = LineX1 + ht * Ratio
            Dim CrossPointY As Single = LineY1 + vt * Ratio


            ' The distance is taken from the unrounded foot; the example above clamps to (10,0)
            ' and returns sqrt(34) ≈ 5.83.
            Return Math.Sqrt(Math.Pow(CrossPointX - PointX, 2) + Math.Pow(CrossPointY - PointY, 2))

        End Function

        ''' <summary>
        ''' 点と点の距離を求めます。
        ''' </summary>
        Public Shared Function GetDistance_P2P(ByVal Point1X As Integer, ByVal Point1Y As Integer, ByVal Point2X As Integer, ByVal Point2Y As Integer) As Double
            Return Math.Sqrt(Math.Pow(Point2X - Point1X, 2) + Math.Pow(Point2Y - Point1Y, 2))
        End Function
        ''' <summary>
        ''' Unpacks the two points into the coordinate overload.
        ''' </summary>
        Public Shared Function GetDistance_P2P(ByVal Point1 As Point, ByVal Point2 As Point) As Double
            Return GetDistance_P2P(Point1.X, Point1.Y, Point2.X, Point2.Y)
        End Function

        ''' <summary>
        ''' 直線と直線の交点の座標を求めます。
        ''' </summary>
        Public Shared Function GetLineCrossPoint(ByVal L1P1 As Point,
                                                 ByVal L1P2 As Point,
                                                 ByVal L2P1 As Point,
                                                 ByVal L2P2 As Point) As CrossPoint
            GetLineCrossPoint = New CrossPoint()

            ' A vertical line makes this division give infinity, or NaN when its two points
            ' coincide, which is why the branches below test X coordinates rather than relying on
            ' the slopes.
            Dim k1 As Single = (L1P2.Y - L1P1.Y) / (L1P2.X - L1P1.X)
            Dim k2 As Single = (L2P2.Y - L2P1.Y) / (L2P2.X - L2P1.X)

            ' 傾きが等しい場合
            If k1 = k2 OrElse L1P2.X = L1P1.X AndAlso L2P2.X = L2P1.X Then
                ' Equal slopes or two vertical lines are reported as Parallel with Point.Empty, so
                ' coincident lines also count as Parallel.
                Return New CrossPoint() With {.Point = Point.Empty, .Status = ResultStatus.Parallel}

            Else

                Dim b1, b2 As Single
                Dim Cross As New PointF()

                ' Both lines sloped: each is y = kx + b, and X solves k1·x + b1 = k2·x + b2; for
                ' (0,0)-(1,1) and (0,2)-(2,0), X is (2 - 0) / (1 + 1) = 1 and Y is 1.
                If L1P1.X <> L1P2.X AndAlso L2P1.X <> L2P2.X Then

                    b1 = -k1 * L1P1.X + L1P1.Y
                    b2 = -k2 * L2P1.X + L2P1.Y

                    Cross.X = (b2 - b1) / (k1 - k2)
                    Cross.Y = k1 * Cross.X + b1

                ElseIf L1P1.X = L1P2.X AndAlso L2P1.X <> L2P2.X Then
                    ' First line vertical, so the crossing takes its X and gets Y from the second
                    ' line's equation.
                    b2 = -k2 * L2P1.X + L2P1.Y
                    Cross.X = L1P1.X
                    Cross.Y = k2 * Cross.X + b2

                ElseIf L1P1.X <> L1P2.X AndAlso L2P1.X = L2P2.X Then
                    ' Second line vertical: mirror of the previous case.
                    b1 = -k1 * L1P1.X + L1P1.Y
                    Cross.X = L2P1.X
                    Cross.Y = k1 * Cross.X + b1

                End If

                Return New CrossPoint() With {.Point = Cross, .Status = ResultStatus.Cross}

            End If

        End Function

        ''' <summary>
        ''' 線分と線分の交差する座標を求めます。
        ''' </summary>
        Public Shared Function GetSegmentCrossPoint(ByVal L1P1 As Point,
                                                    ByVal L1P2 As Point,
                                                    ByVal L2P1 As Point,
                                                    ByVal L2P2 As Point) As CrossPoint

            Dim Reply As CrossPoint = GetLineCrossPoint(L1P1, L1P2, L2P1, L2P2)
            ' Only the containment test uses the rounded point; Reply.Point keeps the unrounded
            ' crossing, and a Parallel status passes through unchanged.
            Dim ApexPoint As Point = Point.Round(Reply.Point)
            If Reply.Status = ResultStatus.Cross Then
                ' Each box is one unit larger than the span because Rectangle.Contains excludes
                ' its right and bottom edges; segment (0,0)-(10,0) gives an 11 by 1 box that
                ' includes both endpoints.
                Dim Range1 As New Rectangle(New Point(Math.Min(L1P1.X, L1P2.X),
                                                      Math.Min(L1P1.Y, L1P2.Y)),
                                            New Size(1 + Math.Abs(L1P2.X - L1P1.X),
                                                     1 + Math.Abs(L1P2.Y - L1P1.Y)))
                Dim Range2 As New Rectangle(New Point(Math.Min(L2P1.X, L2P2.X),
                                                      Math.Min(L2P1.Y, L2P2.Y)),
                                            New Size(1 + Math.Abs(L2P2.X - L2P1.X),
                                                     1 + Math.Abs(L2P2.Y - L2P1.Y)))
                ' CrossOn means the rounded point lies inside both boxes; CrossOff means the lines
                ' meet outside at least one segment.
                If Range1.Contains(ApexPoint) AndAlso Range2.Contains(ApexPoint) Then
                    Reply.Status = ResultStatus.CrossOn
                Else
                    Reply.Status = ResultStatus.CrossOff
                End If
            End If
            Return Reply

        End Function

        ''' <summary>
        ''' 中心点と任意点を結んだときにできる線と、補助線（X軸に平行な線）がなす内角を求めます。
        ''' </summary>
        ''' <param name="Center">中心点</param>
        ''' <param name="Locate">任意点</param>
        ''' <param name="Radian">返り値を[ラジアン/真]にする。既定値[ディグリー(度数法)/偽]</param>
        Public Shared Function GetAngle(ByVal Center As Point,
                                        ByVal Locate As Point,
                                        Optional ByVal Radian As Boolean = False) As Double

            ' The angle is measured from the positive X axis turning toward positive Y and ends in
            ' the range 0 to under 2π.
            Dim LeveledPoint As Point = Locate - Center
            Dim RawRadian As Double

            ' With X of 0 the angle starts at π/2 and becomes 3π/2 when Y is negative; an offset
            ' of (0,0) gives 90 degrees.
            If LeveledPoint.X = 0 Then
                RawRadian = Math.PI / 2
            Else
                ' Atan gives -π/2 to π/2, moved into 0 to π here; the next step adds π for
                ' negative Y or the negative X axis, so offset (-1,-1) gives π/4 + π, that is 225
                ' degrees.
                RawRadian = Math.Atan(LeveledPoint.Y / LeveledPoint.X)
                If RawRadian < 0 Then RawRadian += Math.PI
            End If

            If LeveledPoint.Y < 0 Or (LeveledPoint.Y = 0 And LeveledPoint.X < 0) Then
                RawRadian += Math.PI
            End If

            If Radian = True Then
                GetAngle = RawRadian
            Else
                GetAngle = ConvertRadian(RawRadian, False)
            End If

        End Function

        ''' <summary>
        ''' Switch True turns degrees into radians and False radians into degrees; 180 with True
        ''' gives Math.PI, and Math.PI with False gives 180.
        ''' </summary>
        Public Shared Function ConvertRadian(ByVal Angle As Double, ByVal Switch As Boolean) As Double
            If Switch Then
                Return Angle / 180 * Math.PI
            Else
                Return Angle / Math.PI * 180
            End If
        End Function

        ''' <summary>
        ''' Logical implication: False only when P is True and Q is False.
        ''' </summary>
        Public Shared Function Imp(ByVal P As Boolean,
                                   ByVal Q As Boolean) As Boolean
            Return Not P Or Q
        End Function

        ''' <summary>
        ''' Equivalence: True when P and Q hold the same value.
        ''' </summary>
        Public Shared Function Eqv(ByVal P As Boolean,
                                   ByVal Q As Boolean) As Boolean
            Return Not (P Xor Q)
        End Function

#End Region

        ''' <summary>
        ''' Point holds the crossing, or Point.Empty when Status is Parallel.
        ''' </summary>
        Public Structure CrossPoint
            Public Point As PointF
            Public Status As ResultStatus
        End Structure
        ''' <summary>
        ''' Parallel and Cross come from GetLineCrossPoint; GetSegmentCrossPoint replaces Cross with
        ''' CrossOn or CrossOff.
        ''' </summary>
        Public Enum ResultStatus
            Parallel
            Cross
            CrossOn
            CrossOff
        End Enum

#Region "FileData Methods"

        Public Shared Sub Swap(ByRef Value1 As Object, ByRef Value2 As Object)
            Dim Work As Object = Value1
            Value1 = Value2
            Value2 = Work
        End Sub

#End Region

#Region "Euclidean Algorithm"

        ''' <summary>
        ''' 2個のデータの最大公約数を求めます。
        ''' </summary>
        Public Shared Function GCD(ByVal Value1 As Integer, ByVal Value2 As Integer)
            ' Subtraction form of the Euclidean algorithm: 12 and 18 step through (12,6) and (6,6)
            ' and return 6; it relies on both values being positive, since the loop stops only
            ' once they become equal.
            Do While Value1 <> Value2
                If Value1 > Value2 Then
                    Value1 = Value1 - Value2
                Else
                    Value2 = Value2 - Value1
                End If
            Loop
            Return Value1
        End Function

        ''' <summary>
        ''' 2個のデータの最小公倍数を求めます。
        ''' </summary>
        Public Shared Function LCM(ByVal Value1 As Integer, ByVal Value2 As Integer)
            ' Uses a·b = GCD·LCM, so 4 and 6 give 24 / 2 = 12.
            Return (Value1 * Value2) / GCD(Value1, Value2)
        End Function

#End Region

    End Class
End Namespace
