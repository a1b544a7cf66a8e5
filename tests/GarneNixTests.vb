Imports Uvula.GarneNix.MathematicsEx.MathMethodPack
Imports Uvula.GarneNix.ReceptacleEx

Public Class GarneNixTests

#Region "MathMethodPack"
    <Fact>
    Public Sub CircleMotion_AndRollMotion_TurnClockwiseOnScreen()
        ' Angle 0 points right and, with screen y growing downward, 90 degrees from (10,10) at
        ' radius 5 lands below it at (10,15), while 180 lands left at (5,10).
        Assert.Equal(New Point(10, 15), CircleMotion(New Point(10, 10), 5, 90))
        Assert.Equal(New Point(5, 10), CircleMotion(New Point(10, 10), 5, 180))
        ' At 45 degrees each axis gets 2 × cos 45° = √2, which is not a whole number, so PointF is
        ' used and the check holds to 4 decimal places.
        Dim Turned As PointF = CircleMotion(New PointF(0, 0), 2, 45)
        Assert.Equal(Math.Sqrt(2), CDbl(Turned.X), 4)
        Assert.Equal(Math.Sqrt(2), CDbl(Turned.Y), 4)

        ' RollMotion turns the moving point about the centre, so zero degrees leaves it in place.
        Dim Rolled As PointF = RollMotion(New Point(10, 10), New Point(15, 10), 90)
        ' A quarter turn about (10,10) carries (15,10), to the right of the centre, to (10,15)
        ' below it, the same clockwise sense as CircleMotion.
        Assert.Equal(10.0, CDbl(Rolled.X), 4)
        Assert.Equal(15.0, CDbl(Rolled.Y), 4)
        Assert.Equal(New PointF(15, 10), RollMotion(New Point(10, 10), New Point(15, 10), 0))
    End Sub

    <Fact>
    Public Sub Distances_ToALine_AndToASegmentBothErrorModeWays()
        ' The line through (0,0) and (10,0) is the x axis, so the distance from (3,4) is its y
        ' value, 4.
        Assert.Equal(4.0, CDbl(GetDistance_P2L(3, 4, 0, 0, 10, 0)), 4)
        ' (0,0) to (3,4) is the 3-4-5 right triangle.
        Assert.Equal(5.0, GetDistance_P2P(New Point(0, 0), New Point(3, 4)))

        ' The foot (0.5,0.5) lies inside the segment and is not rounded.
        Assert.Equal(Math.Sqrt(0.5), GetDistance_P2LL(0, 1, 0, 0, 10, 10), 4)

        ' Passed False, a foot past the end is clamped to it and the flag comes back True.
        Dim ErrorMode As Boolean = False
        ' (15,3) drops onto the x axis at (15,0), 5 past the end (10,0), so the distance is
        ' measured to that end: √(5² + 3²) = √34.
        Assert.Equal(Math.Sqrt(34), GetDistance_P2LL(15, 3, 0, 0, 10, 0, ErrorMode), 4)
        Assert.True(ErrorMode)
        ' Passed True, a foot outside gives -1, and one inside clears the flag.
        ErrorMode = True
        Assert.Equal(-1.0, GetDistance_P2LL(15, 3, 0, 0, 10, 0, ErrorMode))
        Assert.True(ErrorMode)
        ' (5,3) drops onto (5,0), inside the segment, so the result is the plain height 3.
        Assert.Equal(3.0, GetDistance_P2LL(5, 3, 0, 0, 10, 0, ErrorMode), 4)
        Assert.False(ErrorMode)
    End Sub

    <Fact>
    Public Sub GetLineCrossPoint_CrossingVerticalAndParallelLines()
        ' The two diagonals of the square from (0,0) to (4,4) cross at its centre (2,2).
        Dim Cross As CrossPoint = GetLineCrossPoint(New Point(0, 0), New Point(4, 4), New Point(0, 4), New Point(4, 0))
        Assert.Equal(ResultStatus.Cross, Cross.Status)
        Assert.Equal(New PointF(2, 2), Cross.Point)
        ' Either line may be the vertical one.
        Assert.Equal(New PointF(1, 1), GetLineCrossPoint(New Point(1, 0), New Point(1, 10), New Point(0, 0), New Point(10, 10)).Point)
        Assert.Equal(New PointF(1, 1), GetLineCrossPoint(New Point(0, 0), New Point(10, 10), New Point(1, 0), New Point(1, 10)).Point)
        ' Equal slopes for the two horizontal lines and no slope for the two vertical ones both
        ' report Parallel.
        Assert.Equal(ResultStatus.Parallel, GetLineCrossPoint(New Point(0, 0), New Point(10, 0), New Point(0, 5), New Point(10, 5)).Status)
        Assert.Equal(ResultStatus.Parallel, GetLineCrossPoint(New Point(1, 0), New Point(1, 9), New Point(4, 0), New Point(4, 9)).Status)
    End Sub

    <Fact>
    Public Sub GetSegmentCrossPoint_TellsOnFromOffTheSegments()
        ' These are the same diagonals as above, crossing at (2,2) inside both segments.
        Assert.Equal(ResultStatus.CrossOn, GetSegmentCrossPoint(New Point(0, 0), New Point(4, 4), New Point(0, 4), New Point(4, 0)).Status)
        ' An end point counts as on the segment.
        Assert.Equal(ResultStatus.CrossOn, GetSegmentCrossPoint(New Point(0, 0), New Point(2, 2), New Point(0, 4), New Point(4, 0)).Status)
        ' The segment from (0,0) to (1,1) stops short of (2,2), so the lines still cross, but off
        ' the segment: CrossOff, not Parallel.
        Assert.Equal(ResultStatus.CrossOff, GetSegmentCrossPoint(New Point(0, 0), New Point(1, 1), New Point(0, 4), New Point(4, 0)).Status)
        Assert.Equal(ResultStatus.Parallel, GetSegmentCrossPoint(New Point(0, 0), New Point(4, 0), New Point(0, 1), New Point(4, 1)).Status)
    End Sub

    <Fact>
    Public Sub GetAngle_CoversEachQuadrantWithYDownward()
        Dim Center As New Point(10, 10)
        ' Right of the centre and below it is 45 degrees, so angles grow clockwise on screen
        ' through 135, 225 and 315.
        Assert.Equal(45.0, GetAngle(Center, New Point(11, 11)), 4)
        Assert.Equal(135.0, GetAngle(Center, New Point(9, 11)), 4)
        Assert.Equal(225.0, GetAngle(Center, New Point(9, 9)), 4)
        Assert.Equal(315.0, GetAngle(Center, New Point(11, 9)), 4)
        Assert.Equal(180.0, GetAngle(Center, New Point(5, 10)), 4)
        Assert.Equal(270.0, GetAngle(Center, New Point(10, 5)), 4)
        ' Passed True, GetAngle gives radians: straight below the centre is 90 degrees, π/2.
        Assert.Equal(Math.PI / 2, GetAngle(Center, New Point(10, 15), True), 4)
        Assert.Equal(Math.PI, ConvertRadian(180, True), 4)
    End Sub

    <Fact>
    Public Sub Logic_ImpEqvSwapGcdAndLcm()
        ' Imp is False only for True implying False; Eqv is True only when both sides agree.
        Assert.Equal({True, True, False, True}, {Imp(False, False), Imp(False, True), Imp(True, False), Imp(True, True)})
        Assert.Equal({True, False, False, True}, {Eqv(False, False), Eqv(False, True), Eqv(True, False), Eqv(True, True)})
        Dim A As Object = 1, B As Object = "2"
        ' The values are exchanged even though the two variables hold different types.
        Swap(A, B)
        Assert.Equal({"2", 1}, {A, B})
        ' 6 is the largest number dividing both 12 and 18, and a number paired with itself gives
        ' itself.
        Assert.Equal(6, CInt(GCD(12, 18)))
        Assert.Equal(7, CInt(GCD(7, 7)))
        ' 12 is the smallest number that both 4 and 6 divide.
        Assert.Equal(12, CInt(LCM(4, 6)))
    End Sub
#End Region

#Region "ReceptacleEx"
    <Fact>
    Public Sub ReachInteger_KeepsHighAndLowAndFlagsTheLatestRenewal()
        ' Starting at 0, High and Low both begin at 0, which is why setting 3 next changes
        ' neither.
        Dim Reach As New ReachInteger(0)
        ' Each run: the value set, then High, Low and the flags that follow.
        Dim Runs As Integer()() = {
            New Integer() {5, 5, 0, ReachInteger.RenewalMask.Max},
            New Integer() {3, 5, 0, ReachInteger.RenewalMask.Nothing},
            New Integer() {-2, 5, -2, ReachInteger.RenewalMask.Min},
            New Integer() {5, 5, -2, ReachInteger.RenewalMask.Nothing},
            New Integer() {9, 9, -2, ReachInteger.RenewalMask.Max}}
        ' The flag reflects only the latest set: setting 5 again only equals the high, so it
        ' reports Nothing, not Max.
        For Each Run As Integer() In Runs
            Reach.Value = Run(0)
            Assert.Equal(Run, {Reach.Value, Reach.GetHigh, Reach.GetLow, CInt(Reach.GetRenewalFlag)})
        Next
        ' Clear(7) puts Value, High and Low all at 7 and the flag at 0.
        Reach.Clear(7)
        Assert.Equal({7, 7, 7, 0}, {Reach.Value, Reach.GetHigh, Reach.GetLow, CInt(Reach.GetRenewalFlag)})
    End Sub

    <Fact>
    Public Sub Counter_WrapsBothWaysForAnyStep()
        Dim Count As New Counter With {.Maximum = 5}
        ' With Maximum 5 the count runs 0 to 4: 4 plus 1 wraps to 0, and 0 minus 1 wraps back to
        ' 4.
        Assert.Equal(4, Count.UpDown(4))
        Assert.Equal(0, Count.UpDown(1))
        Assert.Equal(4, Count.UpDown(-1))
        Count.Count = 0
        ' From 0, a step of -7 is 3 modulo 5, and 3 plus 12 is 15, which is 0 modulo 5.
        Assert.Equal(3, Count.UpDown(-7))
        Assert.Equal(0, Count.UpDown(12))
        ' Lowering Maximum to 3 brings a count of 8 back into range as 8 modulo 3, which is 2.
        Count.Count = 8
        Count.Maximum = 3
        Assert.Equal(2, Count.Count)
    End Sub
#End Region

End Class
