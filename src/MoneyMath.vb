''' <summary>
''' Static decimal helpers for money: they add, remove or reverse a percentage, derive a discount
''' rate, and round to cents, three decimals, any number of places or five-cent steps.
''' AddPercentRounded and RemovePercentRounded pass through RoundToThreeDecimals before any final
''' rounding. Several rounders go through Double and add a small nudge before Int, so values a hair
''' below a half still round up.
''' </summary>
Public NotInheritable Class MoneyMath

    Public Enum RoundingMode
        None = 0
        NearestFiveCents = 1
        UpFiveCents = 2
        DownFiveCents = 3
    End Enum

    Public Sub New()
    End Sub

    Friend Shared Function AddPercentRounded(value As Decimal, percent As Decimal) As Decimal
        ' The percentage part is rounded to three places before the sum is rounded to cents, e.g.
        ' 10.00 at 7.5% gives 0.750 and then 10.75.
        Return Math.Round(value + RoundToThreeDecimals(value * percent / 100), 2, MidpointRounding.AwayFromZero)
    End Function

    Friend Shared Function AddPercent(value As Decimal, percent As Decimal) As Decimal
        Return value + value * percent / 100
    End Function

    Public Shared Function RemovePercent(value As Decimal, percent As Decimal) As Decimal
        ' This reverses AddPercent, so 107.5 at 7.5 gives 100; a percent of -100 divides by zero.
        Return value / (1 + percent / 100)
    End Function

    Public Shared Function RemovePercentRounded(value As Decimal, percent As Decimal) As Decimal
        Return RoundToThreeDecimals(value / (1 + percent / 100))
    End Function

    Public Shared Function RoundToThreeDecimals(value As Decimal) As Decimal
        ' Int floors, so a negative midpoint moves toward zero: -1.2345 gives -1233.9999, which
        ' floors to -1234, so the result is -1.234.
        Return CDec(Int(CDbl(value * 1000) + 0.5 + 0.0001) / 1000)
    End Function

    Public Shared Function SubtractPercent(value As Decimal, percent As Decimal) As Decimal
        Return value - value * percent / 100
    End Function

    Public Shared Function ReversePercentDiscount(value As Decimal, percent As Decimal) As Decimal
        ' This reverses SubtractPercent, so 90 at 10 gives 100; a percent of 100 divides by zero.
        Return value / (1 - percent / 100)
    End Function

    Public Shared Function SafeDiscountRate(fullPrice As Decimal, discountedPrice As Decimal) As Decimal
        Dim result As Decimal
        Try
            ' For 80 out of 100 the result is 20; a fullPrice of zero throws, and the catch
            ' returns 0.
            result = (1 - discountedPrice / fullPrice) * 100
        Catch ex As Exception
            result = 0
        End Try
        Return result
    End Function

    Public Shared Function RoundToDecimalPlaces(value As Decimal, places As Integer) As Decimal
        ' Scale up, add a half plus a tenth of a unit, floor, then scale back down.
        Dim result As Decimal = CDec(CDbl(value) * Math.Pow(10, places))
        result = CDec(CDbl(result) + 0.5)
        result = CDec(CDbl(result) + 1 / Math.Pow(10, places + 1))
        result = Int(result)
        result = CDec(CDbl(result) / Math.Pow(10, places))
        Return result
    End Function

    Public Shared Function RoundHalfAwayFromZero(value As Decimal, places As Integer) As Decimal
        Return Math.Round(value, places, MidpointRounding.AwayFromZero)
    End Function

    Public Shared Function RoundToCents(value As Decimal) As Decimal
        Return CDec(Int(CDbl(value * 100) + 0.5 + 0.001) / 100)
    End Function

    Friend Shared Function ApplyRounding(value As Decimal, mode As RoundingMode) As Decimal
        Dim result As Decimal
        Select Case mode
            Case RoundingMode.None
                result = value
            Case RoundingMode.UpFiveCents
                ' 1.21 times 20 is 24.2, the ceiling is 25, and 25 divided by 20 gives 1.25.
                result = Math.Ceiling(value * 20) / 20
            Case RoundingMode.NearestFiveCents
                ' 1.225 divided by 0.05 is exactly 24.5, which rounds away from zero to 25, giving
                ' 1.25.
                result = Math.Round(value / 0.05D, MidpointRounding.AwayFromZero) * 0.05D
            Case RoundingMode.DownFiveCents
                ' Fix drops the fractional cents first, then integer division truncates toward
                ' zero, so 1.27 gives 1.25 and 1.2499 gives 1.20.
                result = CDec(CLng(Fix(value * 100)) \ 5) / 20
            Case Else
                result = value
        End Select
        Return result
    End Function

End Class
