''' <summary>
''' Checks string and Long conversions between radixes, the top of the Long range, and the exception
''' raised for bad radixes, bad digits and overflow.
''' </summary>
Public Class RadixConvertorTests
    <Fact>
    Public Sub ConvertsBetweenRadixes()
        Dim convertor As New RadixConvertor()
        Assert.Equal("1F", convertor.Convert("31", 10, 16))
        ' Lowercase digits are read, and output digits come out uppercase.
        Assert.Equal("11111", convertor.Convert("1f", 16, 2))
        ' Leading zeros collapse to a single 0.
        Assert.Equal("0", convertor.Convert("000", 10, 2))
    End Sub

    <Fact>
    Public Sub ConvertsTheTopOfTheRange()
        Dim convertor As New RadixConvertor()
        Assert.Equal(Long.MaxValue.ToString(), convertor.Convert("7FFFFFFFFFFFFFFF", 16, 10))
        ' Long.MaxValue is 2^63 − 1, which is 63 ones in binary and 21 sevens in octal, since each
        ' octal digit holds 3 bits.
        Assert.Equal(New String("1"c, 63), convertor.Convert(Long.MaxValue, 2))
        Assert.Equal("777777777777777777777", convertor.Convert(Long.MaxValue, 8))
        Assert.Equal("2021110011022210012102010021220101220221", convertor.Convert(Long.MaxValue, 3))
    End Sub

    <Fact>
    Public Sub RefusesWhatIsOutOfRange()
        Dim convertor As New RadixConvertor()
        Assert.Throws(Of RadixConvertor.RadixConvertorConversionException)(Sub() convertor.SetInput("1", 1))
        Assert.Throws(Of RadixConvertor.RadixConvertorConversionException)(Sub() convertor.SetInput("1", 37))
        Assert.Throws(Of RadixConvertor.RadixConvertorConversionException)(Function() convertor.Convert(5, 1))
        Assert.Throws(Of RadixConvertor.RadixConvertorConversionException)(Function() convertor.Convert(5, 37))
        ' 2 is not a digit of base 2.
        Assert.Throws(Of RadixConvertor.RadixConvertorConversionException)(Sub() convertor.SetInput("2", 2))
        ' Hex 8000000000000000 is 2^63, one past Long.MaxValue.
        Assert.Throws(Of RadixConvertor.RadixConvertorConversionException)(Sub() convertor.SetInput("8000000000000000", 16))
    End Sub
End Class
