Imports Uvula.PML
Imports Uvula.PML.Page

''' <summary>
''' Notebook.Run on the Graphics of a black Bitmap, read back by the pixels it leaves.
''' </summary>
Public Class PmlTests

    ''' <summary>
    ''' A large font, so each drawn "H" leaves a clear block of pixels for Ink to find.
    ''' </summary>
    Private ReadOnly BigFont As New Font(FontFamily.GenericSansSerif, 36)

    ''' <summary>
    ''' Every draw gets a fresh 200 x 100 black bitmap, so Ink sees only what that one Run painted.
    ''' </summary>
    Private Function Canvas() As Bitmap
        Dim Bmp As New Bitmap(200, 100)
        Graphics.FromImage(Bmp).Clear(Color.Black)
        Return Bmp
    End Function

    ''' <summary>
    ''' The bounds of every pixel that is not black, or an empty Rectangle for none.
    ''' </summary>
    Private Function Ink(ByVal Bmp As Bitmap, Optional ByVal Left As Integer = 0, Optional ByVal Right As Integer = 200) As Rectangle
        ' Scans columns Left to Right - 1 of every row, which lets a test ask about one half of
        ' the canvas alone.
        Ink = Rectangle.Empty
        For Y As Integer = 0 To Bmp.Height - 1
            For X As Integer = Left To Right - 1
                If Bmp.GetPixel(X, Y).ToArgb <> Color.Black.ToArgb Then
                    ' The first lit pixel starts the rectangle; each later one grows it through
                    ' Union.
                    Ink = IIf(Ink.IsEmpty, New Rectangle(X, Y, 1, 1), Rectangle.Union(Ink, New Rectangle(X, Y, 1, 1)))
                End If
            Next
        Next
    End Function

    ''' <summary>
    ''' Both pages draw the same white "H", A at the origin and B moved to x 100, so each half of
    ''' the canvas shows one page.
    ''' </summary>
    Private Function Book() As Notebook
        Book = New Notebook
        Book.Add("A", New SolidPage With {.Text = "H", .Font = BigFont, .ForeColor = Color.White})
        Book.Add("B", New SolidPage With {.Text = "H", .Font = BigFont, .ForeColor = Color.White, .Locate = New Point(100, 0)})
    End Function

    <Fact>
    Public Sub Print_DrawsTheNamedPages_OrEveryPageForAnEmptyOperand()
        ' Each macro is paired with whether B should print too: a name list prints only A,
        ' whatever the unknown name, the "?" short form, the case, the spaces or the trailing
        ' colon; PRINT or ? with no names prints every page.
        For Each Run As (Macro As String, All As Boolean) In {("PRINT=A,Nope", False), ("?=A", False), ("print = A :", False), ("PRINT=", True), ("PRINT", True), ("?", True)}
            Dim Bmp As Bitmap = Canvas()
            ' Book builds a new notebook on each call, so no run affects the next.
            Book.Run(Graphics.FromImage(Bmp), Run.Macro)
            Assert.False(Ink(Bmp, 0, 100).IsEmpty, Run.Macro)
            Assert.Equal(Run.All, Not Ink(Bmp, 100, 200).IsEmpty)
        Next
    End Sub

    <Fact>
    Public Sub Transforms_ApplyToTheGraphics_AndResetClearsThem()
        ' One Graphics serves every Run, so each check sees what all earlier runs left on it.
        Dim Grp As Graphics = Graphics.FromImage(Canvas())
        ' Grp.Transform returns the combined matrix, and Map pushes one point through it.
        Dim Map = Function(P As PointF) As PointF
                      Dim Points() As PointF = {P}
                      Grp.Transform.TransformPoints(Points)
                      Return Points(0)
                  End Function

        ' S=2 gives only the x factor, so (1,3) is scaled to (2,3) and then moved by (10,0) to
        ' (12,3).
        Book.Run(Grp, "T=10,0:S=2")
        Assert.Equal(New PointF(12, 3), Map(New PointF(1, 3)))
        ' RS clears the earlier pair; (1,2) is scaled by (2,3) to (2,6) and then moved by (0,5) to
        ' (2,11).
        Book.Run(Grp, "RS:TRANSLATE=0,5:SCALE=2,3")
        Assert.Equal(New PointF(2, 11), Map(New PointF(1, 2)))
        ' With y downward, a 90-degree turn carries (1,0) to (0,1).
        Book.Run(Grp, "RESET:ROTATE=90")
        Dim Turned As PointF = Map(New PointF(1, 0))
        Assert.Equal(0.0, CDbl(Turned.X), 4)
        Assert.Equal(1.0, CDbl(Turned.Y), 4)
        ' After RS, the statements behind REM and ' and the unknown NOPE change nothing, so the
        ' matrix stays at identity.
        Book.Run(Grp, "RS:REM=T=50,50:'=S=9:NOPE=1")
        Assert.True(Grp.Transform.IsIdentity)

        Book.Run(Grp, "ANTIALIAS=ON")
        Assert.Equal(Drawing.Text.TextRenderingHint.AntiAlias, Grp.TextRenderingHint)
        ' Written as A=on, the command leaves this same Graphics at SystemDefault, so only the
        ' spelling above turned antialiasing on.
        Book.Run(Grp, "A=on")
        Assert.Equal(Drawing.Text.TextRenderingHint.SystemDefault, Grp.TextRenderingHint)
    End Sub

    <Fact>
    Public Sub EveryKindOfPage_Draws_AndAnOutlineIsAsLargeAsSolidText()
        Dim Pages As New Notebook
        Pages.Add("Solid", New SolidPage With {.Text = "H", .Font = BigFont, .ForeColor = Color.White})
        Pages.Add("Gradation", New GradationPage With {.Text = "H", .Font = BigFont, .ForeColor = Color.White, .SubColor = Color.Red, .EndPoint = New Point(0, 60)})
        Pages.Add("Outline", New OutlinePage With {.Text = "H", .Font = BigFont, .ForeColor = Color.White, .SubColor = Color.White})
        Pages.Add("Extent", New ExtentPage With {.Text = "H", .Font = BigFont, .ForeColor = Color.White, .Extent = New Rectangle(0, 0, 100, 100)})
        Dim Sizes As New Dictionary(Of String, Rectangle)
        ' Each page kind is printed alone on its own canvas, and its ink bounds are kept for the
        ' size check.
        For Each Name As String In {"Solid", "Gradation", "Outline", "Extent"}
            Dim Bmp As Bitmap = Canvas()
            Pages.Run(Graphics.FromImage(Bmp), "PRINT=" & Name)
            Sizes(Name) = Ink(Bmp)
            Assert.False(Sizes(Name).IsEmpty, Name)
        Next
        ' The outline's pen adds a pixel or so around the glyph.
        Assert.InRange(Sizes("Outline").Height, Sizes("Solid").Height - 3, Sizes("Solid").Height + 3)
    End Sub

    <Fact>
    Public Sub Delete_AndTheIndexer_ChangeWhatPrints()
        Dim Pages As Notebook = Book()
        ' Deleting a name that is not there does nothing, and a deleted name reads back as
        ' Nothing.
        Pages.Delete("A")
        Pages.Delete("Nope")
        Assert.Null(Pages("A"))
        ' The indexer replaces B with a page at the origin, so PRINT=A,B now leaves the right half
        ' black.
        Pages("B") = New SolidPage With {.Text = "H", .Font = BigFont, .ForeColor = Color.White}
        Dim Bmp As Bitmap = Canvas()
        Pages.Run(Graphics.FromImage(Bmp), "PRINT=A,B")
        Assert.False(Ink(Bmp, 0, 100).IsEmpty)
        Assert.True(Ink(Bmp, 100, 200).IsEmpty)
        ' Add with a name still in use throws.
        Assert.Throws(Of ArgumentException)(Sub() Pages.Add("B", New ExtentPage))
    End Sub

    <Fact>
    Public Sub Clone_GivesThePageItsOwnFontAndFormat()
        Dim Source As New SolidPage With {.Text = "H", .ForeColor = Color.Red, .Locate = New Point(3, 4)}
        Dim Copy As SolidPage = Source.Clone
        ' Clone gives the copy its own Font and StringFormat; the fonts still compare equal, so
        ' only the instances differ.
        Assert.NotSame(Source.Font, Copy.Font)
        Assert.NotSame(Source.Format, Copy.Format)
        Assert.Equal(Source.Font, Copy.Font)
        Assert.Equal({"H", Color.Red, New Point(3, 4)}, {Copy.Text, Copy.ForeColor, Copy.Locate})
        ' Changing the copy's alignment leaves the source's Format at Near.
        Copy.Format.Alignment = StringAlignment.Far
        Assert.Equal(StringAlignment.Near, Source.Format.Alignment)
        ' The other three page kinds also clone their Font or Format into new instances.
        Assert.NotSame(New OutlinePage().Font, New OutlinePage().Clone.Font)
        Assert.NotSame(New GradationPage().Format, New GradationPage().Clone.Format)
        Assert.NotSame(New ExtentPage().Font, New ExtentPage().Clone.Font)
    End Sub

End Class
