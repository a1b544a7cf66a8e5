<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the real Form1 through its own handlers, as picScreen and tmrSystem raise them; the
''' handlers' Refresh paints picScreen as the game runs.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly Game As New Form1
    Private ReadOnly TimerStarted As Boolean

#Region "操作"
    Public Sub New()
        Game.Show()
        ' Shown comes from the message loop after Load, and starts tmrSystem; the test then ticks
        ' it by hand.
        Application.DoEvents()
        TimerStarted = Timer.Enabled
        Timer.Enabled = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Game.Dispose()
    End Sub

    Private Function Member(ByVal Name As String) As Object
        Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim Info As FieldInfo = GetType(Form1).GetField(Name, Flags)
        If Info Is Nothing Then Return GetType(Form1).GetProperty(Name, Flags).GetValue(Game)
        Return Info.GetValue(Game)
    End Function

    Private ReadOnly Property Timer As Timer
        Get
            Return Member("tmrSystem")
        End Get
    End Property

    Private ReadOnly Property Status As String
        Get
            Return Member("Status").ToString
        End Get
    End Property

    Private Function Page(ByVal Name As String) As Object
        Return DirectCast(Member("myPml"), PML.Notebook)(Name)
    End Function

    Private Function Target(ByVal Index As Integer, ByVal Name As String) As Object
        Dim Item As Object = DirectCast(Member("TargetMouth"), Array).GetValue(Index)
        Return Item.GetType.GetField(Name).GetValue(Item)
    End Function

    Private Sub Handler(ByVal Name As String, ByVal e As EventArgs)
        GetType(Form1).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Game, {Nothing, e})
    End Sub

    Private Sub Tick(Optional ByVal Count As Integer = 1)
        For I As Integer = 1 To Count
            Handler("tmrSystem_Tick", EventArgs.Empty)
        Next
    End Sub

    Private Sub Click(ByVal Button As MouseButtons, Optional ByVal X As Integer = 0, Optional ByVal Y As Integer = 0)
        Handler("picScreen_MouseMove", New MouseEventArgs(MouseButtons.None, 0, X, Y, 0))
        Handler("picScreen_MouseDown", New MouseEventArgs(Button, 1, X, Y, 0))
    End Sub

    ''' <summary>
    ''' Starts play and sets every target's corners square to it (0, 90, 180 and 270 degrees),
    ''' so that its diagonals cross at its centre.
    ''' </summary>
    Private Sub StartPlay()
        Click(MouseButtons.Left, 320, 320)
        Tick(4)
        For I As Integer = 0 To 4
            Dim Bone() As Integer = Target(I, "Bone")
            For J As Integer = 0 To 3
                Bone(J) = 90 * J
            Next
        Next
    End Sub

    ''' <summary>
    ''' Plays out a round with one shot 5 pixels from target 0's crossing, worth 45 points: 15
    ''' seconds, the 4 ticks of the game set and the 16 steps of the tally.
    ''' </summary>
    Private Sub PlayOneShotRound()
        StartPlay()
        Click(MouseButtons.Left, 125, 120)
        Tick(35)
    End Sub

    Private Sub ShootAll()
        For I As Integer = 0 To 4
            Click(MouseButtons.Left, Centers(I).X, Centers(I).Y)
        Next
    End Sub

    ' Targets 0 to 3 sit at (120,120), (520,120), (120,520) and (520,520), the centre one at (320,320).
    Private ReadOnly Centers() As Point = {New Point(120, 120), New Point(520, 120), New Point(120, 520), New Point(520, 520), New Point(320, 320)}
#End Region

#Region "遊び方"
    <Fact>
    Public Sub Start_OpensOnTheSwingingTitle()
        Assert.Equal("Title", Status)
        Assert.True(TimerStarted)
        Assert.True(Game.ClientSize.Width >= 620 AndAlso Game.ClientSize.Height >= 620)
        Assert.Equal(New Point(320, 320), Member("ScreenCenter"))
        For Each Name As String In {"Title1", "Title2", "HiScore", "Operation1", "Copyright", "Sound", "CountDown", "TimeLimit", "Boss", "GameSet", "Result", "TimeBonus", "TotalScore", "Operation2", "SubScore"}
            Assert.IsType(Of PML.Page.SolidPage)(Page(Name))
        Next
        Assert.IsType(Of PML.Page.OutlinePage)(Page("NewRecord"))
        Assert.Equal("口蓋垂", Page("Title2").Text)
        Assert.Equal("最高得点：0点", Page("HiScore").Text)
        Assert.Equal("♪入", Page("Sound").Text)
        Tick()
        Assert.Equal(1.0F, Member("SwingAngle"))
    End Sub

    <Fact>
    Public Sub LeftClickOnTitle_CountsThreeTwoOneThenPlays()
        Click(MouseButtons.Left, 320, 320)
        Assert.Equal("Starting", Status)
        Assert.Equal(1000, Timer.Interval)
        For Each Shown As String In {"= 3 =", "= 2 =", "= 1 ="}
            Tick()
            Assert.Equal(Shown, Page("CountDown").Text)
        Next
        Tick()
        Assert.Equal("Play", Status)
        ' The tick that starts play takes off the first of the 15 seconds.
        Assert.Equal("残り14秒", Page("TimeLimit").Text)
        Assert.Equal(0, CInt(Member("Boss")))
    End Sub

    <Fact>
    Public Sub Shooting_MarksTheTargetAndAMissCostsASecondDrawnRed()
        StartPlay()
        Click(MouseButtons.Left, 123, 124)
        Assert.Equal(0, CInt(Member("Lockon")))
        Assert.True(Target(0, "Shot"))
        Assert.Equal(New Point(123, 124), Target(0, "Shoot"))

        ' The hidden centre target is no target yet: a click there is a miss.
        Click(MouseButtons.Left, 320, 320)
        Assert.Equal(4, CInt(Member("Lockon")))
        Assert.False(Target(4, "Shot"))
        Assert.Equal(13, CInt(Member("CountDown")))
        Assert.Equal(Color.Red, Page("TimeLimit").ForeColor)
        Tick()
        Assert.Equal(Color.White, Page("TimeLimit").ForeColor)
    End Sub

    <Fact>
    Public Sub FourCorners_RevealTheCentreTarget_WhichTurnsAndEndsTheRound()
        StartPlay()
        For I As Integer = 0 To 2
            Click(MouseButtons.Left, Centers(I).X, Centers(I).Y)
        Next
        Assert.Equal(0, CInt(Member("Boss")))
        Click(MouseButtons.Left, Centers(3).X, Centers(3).Y)
        Assert.InRange(CInt(Member("Boss")), 1, 6)
        Tick()
        Assert.Equal(5, DirectCast(Target(4, "Bone"), Integer())(0))
        Tick(5)
        Assert.Equal(6, CInt(Member("Boss")))
        Click(MouseButtons.Left, 330, 320)
        Assert.True(Target(4, "Shot"))
        Assert.Equal("GameSet", Status)
    End Sub

    <Fact>
    Public Sub TimeLimit_EndsTheRoundAtZero()
        StartPlay()
        Tick(14)
        Assert.Equal("Play", Status)
        Assert.Equal("残り 0秒", Page("TimeLimit").Text)
        Tick()
        Assert.Equal("GameSet", Status)
    End Sub

    <Fact>
    Public Sub GameSet_ShowsTheEndThenTalliesToANewRecord()
        StartPlay()
        ShootAll()
        For Each Shown As String In {"終", "終了"}
            Tick()
            Assert.Equal(Shown, Page("GameSet").Text)
        Next
        Tick(2)
        Assert.Equal("Result", Status)
        Assert.Equal(500, Timer.Interval)
        Assert.Equal("残り14秒 × 5点 ＝ 70点", Page("TimeBonus").Text)
        ' With the centre target the tally ends after 20 steps.
        Tick(19)
        Assert.Equal("Result", Status)
        Tick()
        Assert.Equal("ResultStop", Status)
        ' Every shot hit its crossing: each target gives its whole radius.
        Assert.Equal("合計520点", Page("TotalScore").Text)
        Assert.Equal("130点(0)", Page("SubScore").Text)
        Assert.True(Member("NewRecord"))
        Dim Flash As Boolean = Member("FlashSwitch")
        Tick()
        Assert.NotEqual(Flash, Member("FlashSwitch"))
    End Sub

    <Fact>
    Public Sub LeftClickAfterTheTally_ReturnsToTheTitleWithTheHighScore()
        PlayOneShotRound()
        Click(MouseButtons.Left, 320, 320)
        Assert.Equal("Title", Status)
        Assert.Equal(100, Timer.Interval)
        Assert.Equal("最高得点：45点", Page("HiScore").Text)

        ' A lower total is no new record and leaves the high score.
        StartPlay()
        Tick(35)
        Assert.False(Member("NewRecord"))
        Click(MouseButtons.Left, 320, 320)
        Assert.Equal("最高得点：45点", Page("HiScore").Text)
    End Sub

    <Fact>
    Public Sub RightClickInPlay_AbortsToTheTitle()
        StartPlay()
        Click(MouseButtons.Right, 320, 320)
        Assert.Equal("Title", Status)
        Assert.Equal(100, Timer.Interval)
    End Sub

    <Fact>
    Public Sub Quit_ClosesTheWindow()
        ' A right click on the title asks with a modal box; its Yes closes the form like this.
        Game.Close()
        Assert.Equal("Quit", Status)
        Assert.True(Game.IsDisposed)
    End Sub

    <Fact>
    Public Sub MiddleClick_SwitchesTheSoundInAnyState()
        Click(MouseButtons.Middle)
        Assert.Equal("♪切", Page("Sound").Text)
        Assert.False(Member("SoundSwitch"))
        StartPlay()
        Click(MouseButtons.Middle)
        Assert.Equal("♪入", Page("Sound").Text)
        Assert.True(Member("SoundSwitch"))
    End Sub
#End Region

#Region "規則"
    <Fact>
    Public Sub Tally_ScoresTheDistanceFromTheCrossing_AndNothingForAnUnshotTarget()
        StartPlay()
        Click(MouseButtons.Left, 123, 124)
        Tick(19)
        Assert.Equal("残り0秒 × 5点 ＝ 0点", Page("TimeBonus").Text)
        Dim SubScore(,) As Integer = Member("SubScore")
        Assert.Equal({45, 5}, {SubScore(0, 0), SubScore(0, 1)})
        Assert.Equal({0, -1}, {SubScore(1, 0), SubScore(1, 1)})
        ' An unshot target's line starts at its crossing.
        Assert.Equal(Centers(1), Target(1, "Shoot"))
        ' Without the centre target the tally ends after 16 steps.
        Tick(15)
        Assert.Equal("Result", Status)
        Tick()
        Assert.Equal("ResultStop", Status)
        Assert.Equal("0点(無打)", Page("SubScore").Text)
        Assert.Equal("合計45点", Page("TotalScore").Text)
    End Sub
#End Region

End Class
