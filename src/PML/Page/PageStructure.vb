' Holds the page records that Notebook stores and DrawEngin renders: four classes, each a set of
' properties for one drawing style, all seeded from the shared fields of DefaultParameter. Each
' constructor reads those shared fields when the page is created, so changing a default affects
' only pages built afterwards. Font and StringFormat are reference types and are assigned as they
' are, so new pages share those objects with DefaultParameter and with each other until Clone
' gives a page its own copies.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Uvula.PML.Page.DefaultParameter

Namespace PML.Page

''' <summary>
''' The fields are Public Shared and not ReadOnly, so any code can change them for the whole
''' process; the page constructors read whatever values they hold at that moment.
''' </summary>
Public Class DefaultParameter
    Public Shared defText As String = "" 'no string(Empty String)
    Public Shared defFont As Font = New Font("ＭＳ ゴシック", 9) 'Default Font
    Public Shared defForeColor As Color = Color.Black     'fore (fill) color
    Public Shared defSubColor As Color = Color.White      'sub color (gradation end / outline)
    ''' <summary>
    ''' DrawGradation passes StartPoint and EndPoint to a LinearGradientBrush, and both default to
    ''' the origin, so a gradation page gets its gradient line only when these are set.
    ''' </summary>
    Public Shared defStartPoint As Point = Point.Empty    'gradation start point
    Public Shared defEndPoint As Point = Point.Empty      'gradation end point
    ''' <summary>
    ''' Becomes the Pen width in DrawOutline, in world units, so a SCALE command in the notebook
    ''' macro widens the border along with the glyphs.
    ''' </summary>
    Public Shared defWidth As Integer = 1                 'font border size
    Public Shared defLocate As Point = Point.Empty        'rendering start coordinate
    ''' <summary>
    ''' Used only by ExtentPage, whose text DrawEngin lays out inside this rectangle instead of
    ''' starting at a point.
    ''' </summary>
    Public Shared defExtent As Rectangle = Rectangle.Empty    'format rectangle
    ''' <summary>
    ''' Evaluated once when the class initializes, so every page made by a constructor holds this
    ''' same StringFormat object; changing Alignment on one page's Format changes it for all of
    ''' them.
    ''' </summary>
    Public Shared defFormat As StringFormat = StringFormat.GenericDefault  'StringFormat
End Class

''' <summary>
''' Drawn by DrawSolid as Text at Locate with a single brush of ForeColor.
''' </summary>
Public Class SolidPage
    Private _Text As String
    Private _Font As Font
    Private _ForeColor As Color
    Private _Locate As Point
    Private _Format As StringFormat

    ''' <summary>
    ''' The properties are set in order from the shared defaults, so a new page is drawable at once:
    ''' empty text at the origin in the default font and black.
    ''' </summary>
    Public Sub New()
        Text = defText
        Font = defFont
        ForeColor = defForeColor
        Locate = defLocate
        Format = defFormat
    End Sub

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property

    Public Property Font As Font
        Get
            Return _Font
        End Get
        Set(value As Font)
            _Font = value
        End Set
    End Property

    Public Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(value As Color)
            _ForeColor = value
        End Set
    End Property

    Public Property Locate As Point
        Get
            Return _Locate
        End Get
        Set(value As Point)
            _Locate = value
        End Set
    End Property

    Public Property Format As StringFormat
        Get
            Return _Format
        End Get
        Set(value As StringFormat)
            _Format = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh page, whose defaults are then overwritten. Colors and points are structures,
    ''' so plain assignment copies them. Font and Format are cloned so the copy no longer shares
    ''' those objects. If Text, Font or Format has been set to Nothing, the Clone call on it throws
    ''' a NullReferenceException.
    ''' </summary>
    Public Function Clone() As SolidPage
        Dim newPage As New SolidPage

        newPage.Text = Text.Clone
        newPage.Font = Font.Clone
        newPage.ForeColor = ForeColor
        newPage.Locate = Locate
        newPage.Format = Format.Clone

        Return newPage
    End Function

End Class

''' <summary>
''' Drawn with a LinearGradientBrush that runs from ForeColor at StartPoint to SubColor at EndPoint.
''' The points are in drawing coordinates, not relative to Locate. For example, with StartPoint
''' (10,0) and EndPoint (110,0), the color blends over 100 units from x=10, and text past x=110
''' repeats the gradient because the brush tiles by default.
''' </summary>
Public Class GradationPage
    Private _Text As String
    Private _Font As Font
    Private _ForeColor As Color
    Private _SubColor As Color
    Private _StartPoint As Point
    Private _EndPoint As Point
    Private _Locate As Point
    Private _Format As StringFormat

    Public Sub New()
        Text = defText
        Font = defFont
        ForeColor = defForeColor
        SubColor = defSubColor
        StartPoint = defStartPoint
        EndPoint = defEndPoint
        Locate = defLocate
        Format = defFormat
    End Sub

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property

    Public Property Font As Font
        Get
            Return _Font
        End Get
        Set(value As Font)
            _Font = value
        End Set
    End Property

    Public Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(value As Color)
            _ForeColor = value
        End Set
    End Property

    Public Property SubColor As Color
        Get
            Return _SubColor
        End Get
        Set(value As Color)
            _SubColor = value
        End Set
    End Property

    Public Property StartPoint As Point
        Get
            Return _StartPoint
        End Get
        Set(value As Point)
            _StartPoint = value
        End Set
    End Property

    Public Property EndPoint As Point
        Get
            Return _EndPoint
        End Get
        Set(value As Point)
            _EndPoint = value
        End Set
    End Property

    Public Property Locate As Point
        Get
            Return _Locate
        End Get
        Set(value As Point)
            _Locate = value
        End Set
    End Property

    Public Property Format As StringFormat
        Get
            Return _Format
        End Get
        Set(value As StringFormat)
            _Format = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same copying rules as SolidPage.Clone, with SubColor, StartPoint and EndPoint
    ''' copied by value.
    ''' </summary>
    Public Function Clone() As GradationPage
        Dim newPage As New GradationPage

        newPage.Text = Text.Clone
        newPage.Font = Font.Clone
        newPage.ForeColor = ForeColor
        newPage.SubColor = SubColor
        newPage.StartPoint = StartPoint
        newPage.EndPoint = EndPoint
        newPage.Locate = Locate
        newPage.Format = Format.Clone

        Return newPage
    End Function

End Class

''' <summary>
''' DrawOutline turns Text into a GraphicsPath, fills the glyph shapes with ForeColor, then strokes
''' them with a SubColor pen of Width. The stroke comes last, so half of a wide border overlaps the
''' fill.
''' </summary>
Public Class OutlinePage
    Private _Text As String
    Private _Font As Font
    Private _ForeColor As Color
    Private _SubColor As Color
    ''' <summary>
    ''' Stored as an Integer but widened to Single when the Pen is built, so borders come only in
    ''' whole-unit widths.
    ''' </summary>
    Private _Width As Integer
    Private _Locate As Point
    Private _Format As StringFormat

    Public Sub New()
        Text = defText
        Font = defFont
        ForeColor = defForeColor
        SubColor = defSubColor
        Width = defWidth
        Locate = defLocate
        Format = defFormat
    End Sub

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property

    Public Property Font As Font
        Get
            Return _Font
        End Get
        Set(value As Font)
            _Font = value
        End Set
    End Property

    Public Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(value As Color)
            _ForeColor = value
        End Set
    End Property

    Public Property SubColor As Color
        Get
            Return _SubColor
        End Get
        Set(value As Color)
            _SubColor = value
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return _Width
        End Get
        Set(value As Integer)
            _Width = value
        End Set
    End Property

    Public Property Locate As Point
        Get
            Return _Locate
        End Get
        Set(value As Point)
            _Locate = value
        End Set
    End Property

    Public Property Format As StringFormat
        Get
            Return _Format
        End Get
        Set(value As StringFormat)
            _Format = value
        End Set
    End Property

    ''' <summary>
    ''' Copies Width by value along with the colors and point, and clones Font and Format as
    ''' SolidPage.Clone does.
    ''' </summary>
    Public Function Clone() As OutlinePage
        Dim newPage As New OutlinePage

        newPage.Text = Text.Clone
        newPage.Font = Font.Clone
        newPage.ForeColor = ForeColor
        newPage.SubColor = SubColor
        newPage.Width = Width
        newPage.Locate = Locate
        newPage.Format = Format.Clone

        Return newPage
    End Function

End Class

''' <summary>
''' Unlike the other pages, this one has no Locate; DrawExtent passes Extent as the layout
''' rectangle, so Format's alignment and wrapping apply within its bounds.
''' </summary>
Public Class ExtentPage
    Private _Text As String
    Private _Font As Font
    Private _ForeColor As Color
    Private _Extent As Rectangle
    Private _Format As StringFormat

    Public Sub New()
        Text = defText
        Font = defFont
        ForeColor = defForeColor
        Extent = defExtent
        Format = defFormat
    End Sub

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property

    Public Property Font As Font
        Get
            Return _Font
        End Get
        Set(value As Font)
            _Font = value
        End Set
    End Property

    Public Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(value As Color)
            _ForeColor = value
        End Set
    End Property

    Public Property Extent As Rectangle
        Get
            Return _Extent
        End Get
        Set(value As Rectangle)
            _Extent = value
        End Set
    End Property

    Public Property Format As StringFormat
        Get
            Return _Format
        End Get
        Set(value As StringFormat)
            _Format = value
        End Set
    End Property

    ''' <summary>
    ''' Extent is a structure, so assignment gives the copy its own rectangle; Font and Format are
    ''' cloned as in the other page types.
    ''' </summary>
    Public Function Clone() As ExtentPage
        Dim newPage As New ExtentPage

        newPage.Text = Text.Clone
        newPage.Font = Font.Clone
        newPage.ForeColor = ForeColor
        newPage.Extent = Extent
        newPage.Format = Format.Clone

        Return newPage
    End Function

End Class

End Namespace
