' Runs a timed shooting game on one form, driven by a timer whose interval the code sets to 1000,
' 500 or 100 ms as Status moves from Title through Starting, Play, GameSet and Result to
' ResultStop. Five target circles each hold a four-cornered mouth whose corners sit at the angles
' in Bone. The player locks a target by hovering over it and fires with a left click. Each shot
' scores the target radius minus its distance from the point GetLineCrossPoint gives for the
' mouth's two diagonals. The tick and mouse handlers change the shared fields and call Refresh,
' and the paint handler redraws from those fields using the named text pages in myPml. The centre
' target opens only after all four corner targets are shot, and shooting it ends the game early.
Imports System.Drawing.Drawing2D
Imports Uvula.GarneNix
Imports Uvula.GarneNix.MathematicsEx.MathMethodPack
Imports Uvula.GarneNix.GraphicEx.GraphicMethodPack
Imports Uvula.GarneNix.ReceptacleEx


Public Class Form1

#Region "定数"
    ''' <summary>
    ''' Once SwingAngle passes plus or minus 15, the tick handler pulls SwingSwitch back by 0.5 per
    ''' tick, so the title overshoots slightly before reversing.
    ''' </summary>
    Private Const SWING_LIMIT As Byte = 15
    Private Const TARGET_COUNTE As Byte = 5
    ''' <summary>
    ''' This is both the number of corners per mouth and of corner targets, and the index of the
    ''' centre target in TargetMouth, so changing it changes all of these.
    ''' </summary>
    Private Const MOUTH_CORNER As Byte = 4
    ''' <summary>
    ''' Degrees added to each corner of the centre mouth per play tick, which is 5 degrees a second
    ''' at the 1000 ms interval.
    ''' </summary>
    Private Const ROLL_ANGLE As Byte = 5
    ''' <summary>
    ''' Seconds of play: CountDown starts here, and what is left is worth 5 points a second at the
    ''' end.
    ''' </summary>
    Private Const TIME_LIMIT As Byte = 15
#End Region

#Region "変数"
    ''' <summary>
    ''' Named text pages drawn by the scripts passed to Run. Their Text, colour or position is
    ''' changed just before each Run that prints them.
    ''' </summary>
    Private myPml As New PML.Notebook
    Private myRnd As New Random
    ''' <summary>
    ''' Stays Stop until the form is shown, so nothing is drawn before the timer starts.
    ''' </summary>
    Private Status As StatusFlag = StatusFlag.Stop
    Private ScreenCenter As Point
    ''' <summary>
    ''' Per-tick change of SwingAngle. Stepping it by 0.5 at the ends makes the title ease into each
    ''' turn.
    ''' </summary>
    Private SwingSwitch As Single = 1.0F
    Private SwingAngle As Single = 0.0F
    ''' <summary>
    ''' Counts 4 down to 1 while Starting, then holds the seconds left in Play. A missed click also
    ''' takes one off.
    ''' </summary>
    Private CountDown As Byte
    ''' <summary>
    ''' Indices 0 to 3 are the corner targets. Index 4 is the centre one, which counts only once
    ''' Boss is nonzero.
    ''' </summary>
    Private TargetMouth(TARGET_COUNTE - 1) As Target
    ''' <summary>
    ''' During play this is the target under the cursor, or the search limit (4 before the boss, 5
    ''' after) when there is none. During the result it is the target being scored, which DrawMouth
    ''' rings in red.
    ''' </summary>
    Private Lockon As Byte
    Private Penalty As Boolean
    ''' <summary>
    ''' Stays 0 until all four corners are shot. The paint handler then counts it up to 6, showing
    ''' the boss message at 1, 3, 4 and 5, and any nonzero value opens the centre target to locking,
    ''' drawing and scoring.
    ''' </summary>
    Private Boss As Byte
    ''' <summary>
    ''' Steps the GameSet text from 0 to 3, then counts the result sequence at four steps per
    ''' target.
    ''' </summary>
    Private EndingCounter As Byte
    Private Score As New ReachInteger(0)
    ''' <summary>
    ''' Column 0 holds each target's points. Column 1 holds the distance from the shot to the
    ''' crossing point, or -1 when the target was not shot.
    ''' </summary>
    Private SubScore(TARGET_COUNTE - 1, 1) As Integer
    ''' <summary>
    ''' Once a running total reports a new maximum, this stays true until the next game starts.
    ''' </summary>
    Private NewRecord As Boolean
    ''' <summary>
    ''' Flipped on every tick after the result stops, which swaps the new-record colours and tilt.
    ''' </summary>
    Private FlashSwitch As Boolean
    Private SoundSwitch As Boolean = True
#End Region

#Region "定義"
    ''' <summary>
    ''' One target circle: Bone holds the corner angles in degrees, and Mouth holds the corner
    ''' points rebuilt from them at each draw. Shoot is the click point, or the crossing point for
    ''' an unshot target once scored.
    ''' </summary>
    Private Structure Target
        Public Center As Point
        Public Radius As Integer
        Public Mouth() As Point
        Public Bone() As Integer
        Public RollFlag As Boolean
        Public Shoot As Point
        Public Shot As Boolean
    End Structure

    ''' <summary>
    ''' Quit matches no case in the tick or paint handlers, so nothing is updated or drawn while the
    ''' form closes.
    ''' </summary>
    Private Enum StatusFlag As Byte
        [Stop] = 0
        Title
        Starting
        Play
        GameSet
        Result
        ResultStop
        Quit
    End Enum

    Private Enum SoundNo As Byte
        CountDoun = 0
        Start
        Shoot
        MissShot
        Alarm
        Line
        Point
        NewRecord
    End Enum
#End Region

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf Form1_Load
    End Sub

#Region "イベントプロシージャ"
    ' 読み込み
    Private Sub Form1_Load(sender As Object, e As System.EventArgs)
        ' The corner targets sit 200 pixels diagonally from the centre with radii up to 110, so
        ' the field needs 310 pixels on each side of it.
        Me.ClientSize = New Size(640, 640)
        ScreenCenter = New Point(picScreen.Width \ 2, picScreen.Height \ 2)

        ' Pages printed at a translated origin or centred on a point get this format; SubScore
        ' hangs below its point, so it has one of its own.
        Dim Centering As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        Dim BigFont As New Font("ＭＳ ゴシック", 48, FontStyle.Bold)
        Dim MiddleFont As New Font("ＭＳ ゴシック", 16, FontStyle.Bold)
        Dim SmallFont As New Font("ＭＳ ゴシック", 12)

        ' Pages created without Text get it filled in before printing. Title2, GameSet and
        ' NewRecord have no Locate and are placed by a TRANSLATE in their script.
        With myPml
            .Add("Title1", New PML.Page.SolidPage With {.Text = Text, .Font = MiddleFont, .ForeColor = Color.Pink, .Locate = New Point(16, 16)})
            .Add("Title2", New PML.Page.SolidPage With {.Text = Text, .Font = BigFont, .ForeColor = Color.HotPink, .Format = Centering})
            ' Set here and rebuilt only when leaving the result screen.
            .Add("HiScore", New PML.Page.SolidPage With {.Text = GetHiScoreString(), .Font = MiddleFont, .ForeColor = Color.Gold, .Locate = ScreenCenter + New Size(-100, 40)})
            .Add("Operation1", New PML.Page.SolidPage With {.Text = "左クリック：スタート" & vbCrLf & "右クリック：終了" & vbCrLf & "中クリック：音の入／切", .Font = SmallFont, .ForeColor = Color.White, .Locate = ScreenCenter + New Size(-100, 100)})
            .Add("Copyright", New PML.Page.SolidPage With {.Text = String.Format("Copyright (C) {0}  Ver.{1}", My.Application.Info.CompanyName, My.Application.Info.Version), .ForeColor = Color.Gray, .Locate = New Point(16, picScreen.Height - 24)})
            .Add("Sound", New PML.Page.SolidPage With {.Text = GetSoundString(), .Font = SmallFont, .ForeColor = Color.LightSkyBlue, .Locate = New Point(picScreen.Width - 56, 8)})
            .Add("CountDown", New PML.Page.SolidPage With {.Font = BigFont, .ForeColor = Color.White, .Locate = ScreenCenter, .Format = Centering})
            .Add("TimeLimit", New PML.Page.SolidPage With {.Font = MiddleFont, .Locate = New Point(8, 8)})
            .Add("Boss", New PML.Page.SolidPage With {.Text = "ボス出現！", .Font = MiddleFont, .ForeColor = Color.OrangeRed, .Locate = ScreenCenter + New Size(-48, -170)})
            .Add("GameSet", New PML.Page.SolidPage With {.Font = MiddleFont, .ForeColor = Color.Red, .Format = Centering})
            .Add("Result", New PML.Page.SolidPage With {.Text = "結果発表", .Font = MiddleFont, .ForeColor = Color.Pink, .Locate = New Point(8, 8)})
            .Add("TimeBonus", New PML.Page.SolidPage With {.Font = SmallFont, .ForeColor = Color.White, .Locate = ScreenCenter + New Size(-120, -300)})
            .Add("TotalScore", New PML.Page.SolidPage With {.Font = MiddleFont, .ForeColor = Color.Gold, .Locate = ScreenCenter + New Size(-120, -276)})
            .Add("Operation2", New PML.Page.SolidPage With {.Text = "左クリック：タイトルへ", .Font = SmallFont, .ForeColor = Color.White, .Locate = ScreenCenter + New Size(-90, 280)})
            .Add("SubScore", New PML.Page.SolidPage With {.ForeColor = Color.Lime, .Format = New StringFormat With {.Alignment = StringAlignment.Center}})
            .Add("NewRecord", New PML.Page.OutlinePage With {.Text = "新記録！", .Font = BigFont, .Width = 2, .Format = Centering})
        End With
    End Sub

    ' 起動
    Private Sub Form1_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' The timer starts only once the form is visible, so the first tick and paint find a
        ' laid-out picture box.
        Status = StatusFlag.Title
        tmrSystem.Enabled = True
    End Sub

    ' 終了
    Private Sub Form1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Status = StatusFlag.Quit
    End Sub

    ' Systemタイマー
    Private Sub tmrSystem_Tick(sender As System.Object, e As System.EventArgs) Handles tmrSystem.Tick
        Select Case Status
            Case StatusFlag.Title ' タイトル
                ' Example: the angle climbs by 1 to 16, then SwingSwitch goes 0.5, 0, -0.5, -1
                ' while the angle goes 16.5, 16.5, 16, 15, after which it falls by 1 a tick toward
                ' -16.
                If SwingAngle < -SWING_LIMIT Then
                    SwingSwitch += 0.5
                ElseIf SwingAngle > SWING_LIMIT Then
                    SwingSwitch -= 0.5
                End If
                SwingAngle += SwingSwitch

            ' After the click sets CountDown to 4, ticks take it to 3, 2 and 1 with a beep each,
            ' and the fourth tick starts the game.
            Case StatusFlag.Starting ' ゲームスタート待ち
                If CountDown > 1 Then
                    CountDown -= 1
                    Sound(SoundNo.CountDoun)
                Else
                    ' GameInitialize sets Status to Play, so the Play block below runs in this
                    ' same tick and the clock first shows 14.
                    GameInitialize()
                    Sound(SoundNo.Start)
                End If

            Case StatusFlag.GameSet
                ' Four ticks at 1000 ms animate the end text before scoring starts.
                If EndingCounter = 3 Then
                    Status = StatusFlag.Result
                    ScoreCompute()
                    ' No target is ringed until the first result tick sets Lockon from
                    ' EndingCounter.
                    Lockon = TARGET_COUNTE
                    EndingCounter = 0
                    tmrSystem.Interval = 500
                Else
                    EndingCounter += 1
                End If

            ' Each target takes four steps. At 4I and 4I+1 a line sound plays and DrawUvula adds
            ' one diagonal each. At 4I+2 the points are added with another sound and the label
            ' appears. 4I+3 is silent.
            Case StatusFlag.Result
                Select Case EndingCounter
                    Case 2, 6, 10, 14, 18
                        ' (EndingCounter - 2) \ 4 maps 2, 6, 10, 14 and 18 to targets 0 to 4, for
                        ' example 10 gives target 2.
                        Score.Value += SubScore((EndingCounter - 2) \ 4, 0)
                        ' The Or keeps the flag set for the rest of the result once any addition
                        ' reached a new maximum.
                        NewRecord = NewRecord Or (Score.GetRenewalFlag = ReachInteger.RenewalMask.Max)
                End Select

                Select Case EndingCounter Mod 4
                    Case 0, 1
                        Sound(SoundNo.Line)
                    Case 2
                        Sound(SoundNo.Point)
                End Select

                EndingCounter += 1
                Lockon = EndingCounter \ 4

                ' CInt(True) is -1, so the sequence stops at 16 (four targets) while Boss is 0,
                ' and at 20 once the centre target was opened.
                If EndingCounter = (20 + 4 * CInt(Boss = 0)) Then
                    Status = StatusFlag.ResultStop
                    If NewRecord Then
                        Sound(SoundNo.NewRecord)
                        FlashSwitch = False
                    End If
                End If

            Case StatusFlag.ResultStop
                FlashSwitch = Not FlashSwitch

        End Select

        If Status = StatusFlag.Play Then
            ' A count that has just reached 0 is handled on the following tick, which calls
            ' GameSet, so the clock shows 0 for one second.
            If CountDown > 0 Then
                CountDown -= 1

                ' Only the centre mouth turns. The corner mouths keep their angles.
                With TargetMouth(MOUTH_CORNER)
                    For I As Byte = 0 To MOUTH_CORNER - 1
                        .Bone(I) = (.Bone(I) + ROLL_ANGLE) Mod 360
                    Next
                End With

                ' Beeps when the count has just become 9, or any value from 4 to 0. Excluding 14
                ' keeps the alarm off the tick that plays the start sound.
                If ((CountDown Mod 5 = 4) OrElse (CountDown < 5)) AndAlso (CountDown < 14) Then
                    Sound(SoundNo.Alarm)
                End If

            Else
                GameSet()
            End If

        End If

        picScreen.Refresh()
    End Sub

    ' マウスクリック
    Private Sub picScreen_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picScreen.MouseDown
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Select Case Status
                    Case StatusFlag.Title
                        Status = StatusFlag.Starting
                        CountDown = 4
                        ' The immediate Refresh clears the title, and the 1000 ms interval paces
                        ' the count at one per second.
                        picScreen.Refresh()
                        tmrSystem.Interval = 1000

                    Case StatusFlag.Play
                        ' CShort(True) is -1, so only indices 0 to 3 can be shot before the boss,
                        ' and 0 to 4 after. A Lockon at or above the limit means the click missed
                        ' every circle.
                        If Lockon < (TARGET_COUNTE + CShort(Boss = 0)) Then
                            With TargetMouth(Lockon)
                                ' Shooting a target again replaces its earlier point.
                                .Shoot = e.Location
                                .Shot = True
                            End With
                            Sound(SoundNo.Shoot)
                            ' Hitting the centre ends the game at once, and the time left is kept
                            ' for the bonus.
                            If TargetMouth(MOUTH_CORNER).Shot Then
                                GameSet()
                            Else
                                ' Boss appears only when every corner target has Shot set.
                                ' Shooting a corner again after that sets Boss back to 1, which
                                ' restarts its message.
                                Dim Flag As Boolean = TargetMouth(0).Shot
                                For I As Byte = 1 To MOUTH_CORNER - 1
                                    Flag = Flag And TargetMouth(I).Shot
                                Next
                                If Flag Then
                                    Boss = 1
                                End If
                            End If
                            picScreen.Refresh()
                        ElseIf CountDown > 0 Then
                            CountDown -= 1
                            ' Refresh paints synchronously, so only this paint sees Penalty true
                            ' and shows the time in red.
                            Penalty = True
                            picScreen.Refresh()
                            Penalty = False
                            Sound(SoundNo.MissShot)
                        End If

                    Case StatusFlag.ResultStop
                        Status = StatusFlag.Title
                        ' Score's high value may have risen during the result, so the title text
                        ' is rebuilt.
                        DirectCast(myPml("HiScore"), PML.Page.SolidPage).Text = GetHiScoreString()
                        tmrSystem.Interval = 100

                End Select

            Case Windows.Forms.MouseButtons.Right
                Select Case Status
                    Case StatusFlag.Title
                        If MessageBox.Show("終わっちゃうの？", Text, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            Me.Close()
                        End If

                    Case StatusFlag.Play
                        ' Abandons the game without scoring and returns to the title's 100 ms
                        ' pace.
                        Status = StatusFlag.Title
                        tmrSystem.Interval = 100

                End Select

            Case Windows.Forms.MouseButtons.Middle
                SoundSwitch = Not SoundSwitch
                DirectCast(myPml("Sound"), PML.Page.SolidPage).Text = GetSoundString()
                picScreen.Refresh()

        End Select
    End Sub

    Private Sub picScreen_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picScreen.MouseMove
        Select Case Status
            Case StatusFlag.Play
                ' Searches for the first target whose circle contains the cursor, rim included.
                ' With no hit, the loop leaves Lockon equal to the limit, which the click handler
                ' treats as a miss.
                Dim LastLockon As Byte = Lockon
                Lockon = 0
                Do While Lockon <> (TARGET_COUNTE + CShort(Boss = 0))
                    With TargetMouth(Lockon)
                        If GetDistance_P2P(.Center.X, .Center.Y, e.X, e.Y) <= .Radius Then
                            Exit Do
                        End If
                    End With
                    Lockon += 1
                Loop
                ' Repaints only when the lock changes, so ordinary mouse moves draw nothing.
                If Lockon <> LastLockon Then picScreen.Refresh()
        End Select
    End Sub

    Private Sub picScreen_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles picScreen.Paint
        Select Case Status
            Case StatusFlag.Title ' タイトル
                ' The fixed pages print first. The script then moves the origin 64 pixels above
                ' centre and rotates by SwingAngle before printing Title2, so only the big title
                ' swings.
                myPml.Run(e.Graphics, String.Format("PRINT=Title1,HiScore,Operation1,Copyright,Sound: TRANSLATE={0},{1}:ROTATE={2}: PRINT=Title2:", (ScreenCenter.X).ToString, (ScreenCenter.Y - 64).ToString, SwingAngle))

            Case StatusFlag.Starting ' ゲームスタート待ち
                ' While CountDown is still 4, nothing is drawn, so the first second is blank.
                If CountDown < 4 Then
                    DirectCast(myPml("CountDown"), PML.Page.SolidPage).Text = String.Format("= {0} =", CountDown)
                    myPml.Run(e.Graphics, "PRINT=CountDown,Sound:")
                End If

            Case StatusFlag.Play, StatusFlag.GameSet ' ゲームプレイ
                Dim Scale As Byte

                ' Mouths are drawn before the crosses, so the shots stay on top.
                DrawMouth(e.Graphics)
                DrawShoot(e.Graphics)

                With DirectCast(myPml("TimeLimit"), PML.Page.SolidPage)
                    .Text = String.Format("残り{0,2}秒", CountDown)
                    .ForeColor = IIf(Penalty, Color.Red, Color.White)
                End With

                myPml.Run(e.Graphics, "PRINT=TimeLimit,Sound:")


                ' Boss advances once per paint, not per tick, so how long the message blinks
                ' depends on how often the screen is redrawn.
                If Boss > 0 AndAlso Boss < (TARGET_COUNTE + 1) Then
                    Select Case Boss
                        Case 1, 3, 4, 5
                            myPml.Run(e.Graphics, "PRINT=Boss:")
                    End Select
                    Boss += 1
                End If

                If Status = StatusFlag.GameSet Then
                    Scale = 1

                    With DirectCast(myPml("GameSet"), PML.Page.SolidPage)
                        ' At step 3 the text keeps its step-2 value and is drawn four times
                        ' larger.
                        Select Case EndingCounter
                            Case 0
                                .Text = ""
                            Case 1
                                .Text = "終"
                            Case 2
                                .Text = "終了"
                            Case 3
                                Scale = 4
                        End Select

                    End With

                    myPml.Run(e.Graphics, String.Format("TRANSLATE={0},{1}: SCALE={2}: PRINT=GameSet:", (ScreenCenter.X).ToString, (ScreenCenter.Y).ToString, Scale.ToString))

                End If


            Case StatusFlag.Result, StatusFlag.ResultStop
                Dim Str As String

                myPml.Run(e.Graphics, "PRINT=Result,Sound:")

                DrawMouth(e.Graphics)
                DrawUvula(e.Graphics)
                DrawShoot(e.Graphics)

                ' The prompt to return to the title appears only once the sequence has stopped.
                Str = "PRINT=TimeBonus,TotalScore" & IIf(Status = StatusFlag.ResultStop, ",Operation2", "") & ":"

                DirectCast(myPml("TotalScore"), PML.Page.SolidPage).Text = String.Format("合計{0}点", Score.Value)

                If NewRecord Then
                    With DirectCast(myPml("NewRecord"), PML.Page.OutlinePage)
                        .ForeColor = IIf(FlashSwitch, Color.Gold, Color.LightYellow)
                        .SubColor = IIf(FlashSwitch, Color.LightYellow, Color.Gold)
                    End With
                    ' The new-record text stays level while points are still being added, then
                    ' tilts between 5 and -5 degrees in step with FlashSwitch.
                    Str &= String.Format("TRANSLATE={0},{1}: ROTATE={2}: PRINT=NewRecord:", (ScreenCenter.X), 136, IIf(Status = StatusFlag.Result, "0", IIf(FlashSwitch, "5", "-5")))
                End If

                myPml.Run(e.Graphics, Str)

        End Select
    End Sub
#End Region

#Region "処理"
    ' ゲームの初期化
    Private Sub GameInitialize()
        ' Targets 0 to 3 sit 200 pixels off centre on both axes (top-left, top-right, bottom-left,
        ' bottom-right) with radii 50, 70, 90 and 110. Target 4 is central with radius 130. Choose
        ' is 1-based, hence 1 + I.
        For I As Integer = 0 To TARGET_COUNTE - 1
            With TargetMouth(I)
                .Center = ScreenCenter + New Point(Choose(1 + I, -200, 200, -200, 200, 0), Choose(1 + I, -200, -200, 200, 200, 0))
                .Radius = Choose(1 + I, 50, 70, 90, 110, 130)
                If (.Bone Is Nothing) Then
                    ' Bone is allocated once and reused by later games.
                    ReDim .Bone(3)
                End If
                For J As Integer = 0 To .Bone.Length - 1
                    ' Corner J lies at 90·J plus 0 to 70 degrees in steps of 10, for example J = 2
                    ' with a draw of 3 gives 210. This keeps the four corners in order around the
                    ' circle.
                    .Bone(J) = 90 * J + myRnd.Next(8) * 10
                Next
                .RollFlag = (I = MOUTH_CORNER)
                .Shot = False
            End With
        Next

        CountDown = TIME_LIMIT
        ' No target is locked until the mouse next moves.
        Lockon = TARGET_COUNTE
        Penalty = False
        Boss = 0
        NewRecord = False
        Status = StatusFlag.Play
    End Sub

    ' ゲームセット？
    Public Sub GameSet()
        ' Resets both the end-text counter and the running total before the result rebuilds it.
        EndingCounter = 0
        Score.Value = 0
        Status = StatusFlag.GameSet
    End Sub

    ' 口描画
    Private Sub DrawMouth(ByVal Grp As Graphics)
        ' CInt(True) is -1, so the centre target (index 4) is drawn only once Boss is nonzero.
        For I As Integer = 0 To MOUTH_CORNER + CInt(Boss = 0)
            With TargetMouth(I)
                If (Lockon = I) Then
                    Grp.DrawEllipse(Pens.Red, convCircle(.Center, .Radius, 1))
                End If
                If (.Mouth Is Nothing) Then
                    ReDim .Mouth(3)
                End If
                For J As Byte = 0 To MOUTH_CORNER - 1
                    ' Corners are rebuilt from Bone at every paint, and ScoreCompute reads the
                    ' points left by the last paint.
                    .Mouth(J) = CircleMotion(.Center, .Radius, .Bone(J))
                Next
                Grp.DrawPolygon(Pens.White, .Mouth)
            End With
        Next
    End Sub

    ' 発砲描画
    Private Sub DrawShoot(ByVal Grp As Graphics)
        With Grp
            For I As Integer = 0 To TARGET_COUNTE - 1
                ' Only shot targets get a cross, even after ScoreCompute gives unshot ones a Shoot
                ' point.
                If (TargetMouth(I).Shot) Then
                    ' Each cross is two 16-pixel lines through the shot point. Subtracting a
                    ' negative Size moves the point down or right.
                    .DrawLine(Pens.Yellow, TargetMouth(I).Shoot - New Size(0, -8), TargetMouth(I).Shoot - New Size(0, 8))
                    .DrawLine(Pens.Yellow, TargetMouth(I).Shoot - New Size(-8, 0), TargetMouth(I).Shoot - New Size(8, 0))
                End If
            Next
        End With
    End Sub

    ' 口蓋垂描画
    Private Sub DrawUvula(ByVal Grp As Graphics)
        ' A half-transparent green line whose end, at the label, gets a round anchor.
        Dim Pen As Pen = New Pen(Color.FromArgb(128, Color.Lime))
        Dim Point As Point

        Pen.EndCap = LineCap.RoundAnchor

        For I As Byte = 0 To TARGET_COUNTE - 1
            With TargetMouth(I)
                If (EndingCounter >= (I * 4 + 1)) Then
                    Grp.DrawLine(Pens.Pink, .Mouth(0), .Mouth(2))
                End If
                If (EndingCounter >= (I * 4 + 2)) Then
                    Grp.DrawLine(Pens.Pink, .Mouth(1), .Mouth(3))
                End If
                If (EndingCounter >= (I * 4 + 3)) Then
                    Point = .Center
                    ' Labels for the two bottom corner targets go above their circles and the rest
                    ' go below, which keeps every label inside the picture.
                    Select Case I
                        Case 2, 3
                            Point += New Size(0, -.Radius - 16)
                        Case Else
                            Point += New Size(0, .Radius + 4)
                    End Select

                    ' The pointer starts at the shot, or at the crossing point for an unshot
                    ' target.
                    Grp.DrawLine(Pen, .Shoot, Point)

                    With DirectCast(myPml("SubScore"), PML.Page.SolidPage)
                        ' A distance of -1 marks an unshot target and shows 無打 in its place.
                        .Text = String.Format("{0}点({1})", SubScore(I, 0), IIf(SubScore(I, 1) < 0, "無打", CStr(SubScore(I, 1))))
                        .Locate = Point
                    End With

                    myPml.Run(Grp, "PRINT=SubScore:")

                End If
            End With
        Next

        Pen.Dispose()
    End Sub

    ' ポイント計算
    Private Sub ScoreCompute()
        ' Time bonus: for example, 6 seconds left gives 30 points.
        Score.Value = CountDown * 5
        DirectCast(myPml("TimeBonus"), PML.Page.SolidPage).Text = String.Format("残り{0}秒 × 5点 ＝ {1}点", CountDown, Score.Value)

        ' CInt(True) is -1, so without the boss only the four corner targets are scored, and row 4
        ' of SubScore is not touched.
        For I As Integer = 0 To TARGET_COUNTE - 1 + CInt(Boss = 0)
            With TargetMouth(I)
                ' The two lines passed are the diagonals from corner 0 to 2 and from corner 1 to
                ' 3. The result is rounded to whole pixels.
                Dim ApexPoint As Point = Point.Round(GetLineCrossPoint(.Mouth(0), .Mouth(2), .Mouth(1), .Mouth(3)).Point)
                If (.Shot) Then
                    SubScore(I, 1) = CInt(GetDistance_P2P(ApexPoint, .Shoot))
                    ' On a radius-90 target, a shot 25 pixels from the crossing point scores 65.
                    ' Both points lie within the circle, so a far shot can score as low as minus
                    ' the radius.
                    SubScore(I, 0) = .Radius - SubScore(I, 1)
                Else
                    SubScore(I, 1) = -1
                    SubScore(I, 0) = 0
                    ' Gives DrawUvula a starting point for the pointer of a target that was never
                    ' shot.
                    .Shoot = ApexPoint
                End If
            End With
        Next
    End Sub

    Private Sub Sound(ByVal Index As SoundNo)
        ' With sound switched off, every effect is skipped but the game runs the same.
        If Not SoundSwitch Then Exit Sub
        Select Case Index
            Case SoundNo.CountDoun
                ' Background play returns at once, so the timer handler is not held up.
                My.Computer.Audio.Play(My.Resources.pu, AudioPlayMode.Background)
            Case SoundNo.Start
                My.Computer.Audio.Play(My.Resources.po_n, AudioPlayMode.Background)
            Case SoundNo.Shoot
                My.Computer.Audio.Play(My.Resources.tama1, AudioPlayMode.Background)
            Case SoundNo.MissShot
                My.Computer.Audio.Play(My.Resources.tama2, AudioPlayMode.Background)
            Case SoundNo.Alarm
                My.Computer.Audio.Play(My.Resources.pi, AudioPlayMode.Background)
            Case SoundNo.Line
                My.Computer.Audio.Play(My.Resources.reflect, AudioPlayMode.Background)
            Case SoundNo.Point
                My.Computer.Audio.Play(My.Resources.se05, AudioPlayMode.Background)
            Case SoundNo.NewRecord
                My.Computer.Audio.Play(My.Resources.decide18, AudioPlayMode.Background)
        End Select
    End Sub

    Private Function GetSoundString() As String
        ' Label for the sound toggle, printed at the top right on each screen that lists Sound.
        GetSoundString = "♪" & IIf(SoundSwitch, "入", "切")
    End Function

    Private Function GetHiScoreString() As String
        ' Shows Score's recorded high.
        GetHiScoreString = String.Format("最高得点：{0}点", Score.GetHigh)
    End Function
#End Region

End Class
