Imports System.Drawing

Namespace GarneNix.GraphicEx
    ''' <summary>
    ''' Shared helpers only, so convCircle is called on the class and needs no instance.
    ''' </summary>
    Public Class GraphicMethodPack

#Region "Circle Methods"

        ''' <summary>
        ''' 中心と半径で表した円を、その円に外接する四角形に変換します。
        ''' </summary>
        ''' <param name="Center">円の中心（座標）</param>
        ''' <param name="Radius">円の半径（座標の数）</param>
        ''' <param name="Rate">半径に掛ける倍率（1で等倍）</param>
        Public Shared Function convCircle(ByVal Center As Point,
                                          ByVal Radius As Single,
                                          ByVal Rate As Single) As Rectangle
            ' e.g. Center (100,100), Radius 50, Rate 1 gives (50,50) 100 x 100.
            Dim R As Integer = CType(Radius * Rate, Integer)
            ' CType rounds Radius * Rate to the nearest whole number, with halves going to the
            ' even one, so Radius 2.5 at Rate 1 gives R 2 and a 4 x 4 square; both sides are 2R,
            ' so the square stays centred on Center.
            Return New Rectangle(Center.X - R, Center.Y - R, R * 2, R * 2)
        End Function

#End Region

    End Class
End Namespace
