' Small mutable holders for values that change over time. ReachInteger keeps a current integer
' with the highest and lowest values assigned since the last Clear, plus bits telling whether the
' latest assignment set a new extreme. Counter steps a count around 0 to Maximum - 1, and
' MouseParameter bundles pointer position, buttons and wheel as public fields.
Imports System.Drawing

Namespace GarneNix.ReceptacleEx
    Public Class ReachInteger
        ''' <summary>
        ''' Goes through Clear, so current, highest and lowest all start at DefaultValue with no
        ''' flags.
        ''' </summary>
        Public Sub New(Optional ByVal DefaultValue As Integer = 0)
            Clear(DefaultValue)
        End Sub

        ''' <summary>
        ''' 現在の値です。
        ''' </summary>
        Private _NowValue As Integer
        Public Property Value As Integer
            Get
                Return _NowValue
            End Get
            Set(ByVal value As Integer)
                ' Flags describe only the latest assignment, since 254 clears the Max bit and 253
                ' the Min bit: after Clear(5), 8 sets High with Max, then 3 sets Low with Min and
                ' drops Max.
                _NowValue = value

                '_High 比較 Value
                If _High < value Then
                    _High = value
                    _Renewal = _Renewal Or RenewalMask.Max
                Else
                    _Renewal = _Renewal And CType(254, RenewalMask)
                End If

                'Value 比較 _Low
                If value < _Low Then
                    _Low = value
                    _Renewal = _Renewal Or RenewalMask.Min
                Else
                    _Renewal = _Renewal And CType(253, RenewalMask)
                End If
            End Set
        End Property

        ''' <summary>
        ''' 今までの最大値を取得します。
        ''' </summary>
        Private _High As Integer
        Public ReadOnly Property GetHigh() As Integer
            Get
                Return _High
            End Get
        End Property

        ''' <summary>
        ''' 今までの最小値を取得します。
        ''' </summary>
        Private _Low As Integer
        Public ReadOnly Property GetLow() As Integer
            Get
                Return _Low
            End Get
        End Property

        ''' <summary>
        ''' 値が更新されたか、を判断する為のフラグを記録する変数です。
        ''' </summary>
        Private _Renewal As RenewalMask
        Public ReadOnly Property GetRenewalFlag() As RenewalMask
            Get
                Return _Renewal
            End Get
        End Property

        Public Enum RenewalMask As Byte
            [Nothing] = 0
            Max = 1 << 0
            Min = 1 << 1
        End Enum


        ''' <summary>
        ''' Resets the history too, so later extremes are measured from InitialValue.
        ''' </summary>
        Public Sub Clear(ByVal InitialValue As Integer)
            _NowValue = InitialValue
            _High = InitialValue
            _Low = InitialValue
            _Renewal = RenewalMask.Nothing
        End Sub
    End Class

    Public Class Counter
        Private _Maximum As Integer
        Public Property Maximum() As Integer
            Get
                Return _Maximum
            End Get
            Set(ByVal value As Integer)
                ' Re-wraps Count into the new range: Count 7 with Maximum 5 becomes 2.
                _Maximum = value
                UpDown(0)
            End Set
        End Property
        Private _Count As Integer
        Public Property Count() As Integer
            Get
                Return _Count
            End Get
            Set(ByVal value As Integer)
                ' No wrapping here, so Count can sit outside the range until the next UpDown.
                _Count = value
            End Set
        End Property

        ''' <summary>
        ''' Needs a nonzero Maximum, since Integer Mod by zero throws DivideByZeroException.
        ''' </summary>
        Public Function UpDown(ByVal Value As Integer) As Integer
            ' Mod keeps the sign of the dividend, so Maximum is added to a negative remainder to
            ' wrap any step into 0 to Maximum - 1, e.g. Count 0, Maximum 5, UpDown(-7) gives 3.
            Count = ((Count + Value) Mod Maximum + Maximum) Mod Maximum
            Return Count
        End Function
    End Class

    Public Class MouseParameter
        Public Locate As Point
        Public LeftButton As Boolean
        Public RightButton As Boolean
        Public CenterButton As Boolean
        Public Wheel As Integer
    End Class
End Namespace
