Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Text
Imports Uvula.PML.Page

Namespace PML

''' <summary>
''' PML Notebook
''' </summary>
Public Class Notebook
    Dim myEngin As DrawEngin = New DrawEngin
    ''' <summary>
    ''' Keyed by page name with the default case-sensitive comparer, so "Title" and "TITLE" are
    ''' different pages, even though script operators are matched without regard to case.
    ''' </summary>
    Dim _Pages As Hashtable = New Hashtable

    ''' <summary>
    ''' Accessor
    ''' </summary>
    Default Public Property Pages(ByVal Key As String)
        Get
            ' A missing key returns Nothing rather than throwing.
            Return _Pages.Item(Key)
        End Get
        Set(ByVal value)
            ' Adds or replaces, unlike Add, which throws ArgumentException when the key already
            ' exists.
            _Pages.Item(Key) = value
        End Set
    End Property

    ''' <summary>
    ''' Add Page
    ''' </summary>
    ''' <param name="Key">Page Name</param>
    ''' <param name="PageItem">Page Class instance</param>
    Public Sub Add(ByVal Key As String, ByVal PageItem As SolidPage)
        _Pages.Add(Key, PageItem)
    End Sub

    ''' <summary>
    ''' Add Page
    ''' </summary>
    ''' <param name="Key">Page Name</param>
    ''' <param name="PageItem">Page Class instance</param>
    Public Sub Add(ByVal Key As String, ByVal PageItem As GradationPage)
        _Pages.Add(Key, PageItem)
    End Sub

    ''' <summary>
    ''' Add Page
    ''' </summary>
    ''' <param name="Key">Page Name</param>
    ''' <param name="PageItem">Page Class instance</param>
    Public Sub Add(ByVal Key As String, ByVal PageItem As OutlinePage)
        _Pages.Add(Key, PageItem)
    End Sub

    ''' <summary>
    ''' Add Page
    ''' </summary>
    ''' <param name="Key">Page Name</param>
    ''' <param name="PageItem">Page Class instance</param>
    Public Sub Add(ByVal Key As String, ByVal PageItem As ExtentPage)
        _Pages.Add(Key, PageItem)
    End Sub

    ''' <summary>
    ''' Delete Page
    ''' </summary>
    ''' <param name="Key">Page Name</param>
    Public Sub Delete(ByVal Key As String)
        ' Removing an absent key does nothing.
        _Pages.Remove(Key)
    End Sub

    ''' <summary>
    ''' Load and Execute Macro Source
    ''' </summary>
    ''' <param name="Target">Kind of Output Device</param>
    ''' <param name="Macro">PML Macro String</param>
    Public Sub Run(ByVal Target As Graphics, ByVal Macro As String)

        ' Each colon-separated segment is one command, so no operand or REM text can contain a
        ' colon. Empty segments, such as those from a trailing colon, and unknown operators match
        ' no case and are skipped.
        Dim Procedures() As String = Split(Macro, ":")
        Dim ProgramLine() As String
        Dim PageID() As String
        Dim i As String
        Dim P As String

        ' The appended "=" guarantees ProgramLine(1) exists: "PRINT" becomes "PRINT=" and splits
        ' into {"PRINT", ""}. Text after a second "=" is dropped.
        For Each Line As String In Procedures

            ' Add comparator symbol for unification of process 
            If InStr(Line, "=") = 0 Then Line = Line & "="

            ' Separate 'operator' and 'operand'
            ProgramLine = Split(Line, "=")

            ' Select Operator
            Select Case ProgramLine(0).Trim.ToUpper

                ' Print
                Case "PRINT", "?"
                    ' The operand is tested untrimmed, so "PRINT= " names the single page ""
                    ' instead of printing all.
                    If ProgramLine(1) = "" Then
                        ' An empty operand prints every page in Hashtable enumeration order, which
                        ' is not insertion order: pages a and b may give "a,b" or "b,a".
                        For Each i In _Pages.Keys
                            ProgramLine(1) &= IIf(ProgramLine(1) = "", "", ",") & i
                        Next
                    End If

                    ' No count is forced, so every name is kept; a repeated name prints twice, and
                    ' unknown names are skipped below.
                    PageID = Parameter_Decoder(ProgramLine(1))
                    For Each P In PageID
                        If _Pages.Item(P) Is Nothing Then Continue For
                        If TypeOf _Pages.Item(P) Is SolidPage Then
                            myEngin.DrawSolid(Target, _Pages.Item(P))
                        ElseIf TypeOf _Pages.Item(P) Is GradationPage Then
                            myEngin.DrawGradation(Target, _Pages.Item(P))
                        ElseIf TypeOf _Pages.Item(P) Is OutlinePage Then
                            myEngin.DrawOutline(Target, _Pages.Item(P))
                        ElseIf TypeOf _Pages.Item(P) Is ExtentPage Then
                            myEngin.DrawExtent(Target, _Pages.Item(P))
                        End If

                    Next

                    ' Text Antialias
                Case "ANTIALIAS", "A"
                    ' The switch is compared case-sensitively after trimming. Anything but "ON",
                    ' including "on" or nothing, selects SystemDefault.
                    Dim AntiAliasSwitch() As String = Parameter_Decoder(ProgramLine(1), 1)
                    Select Case AntiAliasSwitch(0)
                        Case "ON"
                            Target.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                        Case Else
                            Target.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                    End Select

                    ' Graphics Translate
                Case "TRANSLATE", "T"
                    Dim X As Single = 0
                    Dim Y As Single = 0
                    ' A single value such as "T=10" is padded with Nothing, which VB compares
                    ' equal to "", so Y keeps its 0. Non-numeric text makes CSng throw, which ends
                    ' Run with the earlier commands already applied to Target.
                    Dim TranslateValue() As String = Parameter_Decoder(ProgramLine(1), 2)
                    If TranslateValue(0) <> "" Then X = CSng(TranslateValue(0))
                    If TranslateValue(1) <> "" Then Y = CSng(TranslateValue(1))
                    ' Transforms accumulate and are prepended: "T=10,0:S=2" maps x to 2x+10, so a
                    ' point at x=1 lands at 12.
                    Target.TranslateTransform(X, Y)

                    ' Graphics Scale
                Case "SCALE", "S"
                    ' Defaults of 1 leave an omitted axis unscaled, so "S=2" doubles only X.
                    Dim XRate As Single = 1
                    Dim YRate As Single = 1
                    Dim ScaleValue() As String = Parameter_Decoder(ProgramLine(1), 2)
                    If ScaleValue(0) <> "" Then XRate = CSng(ScaleValue(0))
                    If ScaleValue(1) <> "" Then YRate = CSng(ScaleValue(1))
                    Target.ScaleTransform(XRate, YRate)

                    ' Graphics Rotate
                Case "ROTATE", "R"
                    Dim Angle As Single = 0
                    Dim RotateValue() As String = Parameter_Decoder(ProgramLine(1), 1)
                    If RotateValue(0) <> "" Then Angle = CSng(RotateValue(0))
                    ' Degrees, turning around the current origin; translate first to rotate about
                    ' another point.
                    Target.RotateTransform(Angle)

                    ' Reset Graphics Status
                Case "RESET", "RS"
                    ' Clears only the transform; the text rendering hint stays. Run never restores
                    ' Target, so its state outlives the call.
                    Target.ResetTransform()

                    ' Comment
                Case "REM"

                    ' Comment
                Case "'"

            End Select
        Next
    End Sub

    ''' <summary>
    ''' Parameter Decoder
    ''' </summary>
    ''' <param name="Source">Parameter List(CommaSeparated)</param>
    ''' <param name="Necessary">Number of necessary Parameter</param>
    ''' <returns>Parameter List(StringArray)</returns>
    Private Function Parameter_Decoder(ByVal Source As String, Optional ByVal Necessary As Integer = 0) As String()

        Dim InputPrm() As String = Split(Source, ",")

        For I As Integer = 0 To InputPrm.Length - 1
            If InputPrm(I) IsNot Nothing Then
                InputPrm(I) = InputPrm(I).Trim
            End If
        Next

        ' Default Parameter Set
        If Necessary > 0 AndAlso InputPrm.Length <> Necessary Then
            ' Pads with Nothing or truncates to Necessary: "5" with 2 gives {"5", Nothing}, and
            ' "1,2,3" gives {"1", "2"}.
            ReDim Preserve InputPrm(Necessary - 1)
        End If
        Return InputPrm

    End Function

End Class

''' <summary>
''' Draw Engine
''' </summary>
Public Class DrawEngin

    ''' <summary>
    ''' Output Page(Solid Font)
    ''' </summary>
    ''' <param name="Grp">Graphics Class instance(OutputDevice)</param>
    ''' <param name="PageItem">Source Page Data(Solid Font)</param>
    Public Sub DrawSolid(ByVal Grp As Graphics, ByVal PageItem As SolidPage)
        With PageItem
            Using Brush As SolidBrush = New SolidBrush(.ForeColor)
                Grp.DrawString(.Text, .Font, Brush, .Locate, .Format)
            End Using
        End With
    End Sub

    ''' <summary>
    ''' Output Page(Gradation Font)
    ''' </summary>
    ''' <param name="Grp">Graphics Class instance(OutputDevice)</param>
    ''' <param name="PageItem">Source Page Data(Gradation Font)</param>
    Public Sub DrawGradation(ByVal Grp As Graphics, ByVal PageItem As GradationPage)
        With PageItem
            ' The gradient runs from StartPoint to EndPoint in drawing coordinates, independent of
            ' Locate, and repeats beyond them. GDI+ rejects identical points, and both default to
            ' Point.Empty.
            Using Brush As LinearGradientBrush = New LinearGradientBrush(.StartPoint, .EndPoint, .ForeColor, .SubColor)
                Grp.DrawString(.Text, .Font, Brush, .Locate, .Format)
            End Using
        End With
    End Sub

    ''' <summary>
    ''' Output Page(Outline Font)
    ''' </summary>
    ''' <param name="Grp">Graphics Class instance(OutputDevice)</param>
    ''' <param name="PageItem">Source Page Data(Outline Font)</param>
    Public Sub DrawOutline(ByVal Grp As Graphics, ByVal PageItem As OutlinePage)
        With PageItem
            ' AddString takes the em size in world units, so the font's points are converted to
            ' pixels as DrawString does: a 9-point font outlines at 12 pixels at 96 dpi.
            Using gpt As GraphicsPath = New GraphicsPath
                gpt.AddString(.Text, .Font.FontFamily, .Font.Style, .Font.SizeInPoints * Grp.DpiY / 72, .Locate, .Format)
                ' Fill comes before stroke so the outline lies over the fill. The pen is centred
                ' on the path, so half of Width overlaps the glyph.
                Using Brush As SolidBrush = New SolidBrush(.ForeColor), Pen As Pen = New Pen(.SubColor, .Width)
                    Grp.FillPath(Brush, gpt)
                    Grp.DrawPath(Pen, gpt)
                End Using
            End Using
        End With
    End Sub

    ''' <summary>
    ''' Output Page(ExtentFont)
    ''' </summary>
    ''' <param name="Grp">Graphics Class instance(OutputDevice)</param>
    ''' <param name="PageItem">Source Page Data(ExtentFont)</param>
    Public Sub DrawExtent(ByVal Grp As Graphics, ByVal PageItem As ExtentPage)
        With PageItem
            Using Brush As SolidBrush = New SolidBrush(.ForeColor)
                Grp.DrawString(.Text, .Font, Brush, .Extent, .Format)
            End Using
        End With
    End Sub

End Class

End Namespace
