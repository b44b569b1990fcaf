Public Class RadixConvertorTests
    <Fact>
    Public Sub ConvertsBetweenRadixes()
        Dim convertor As New RadixConvertor()
        Assert.Equal("1F", convertor.Convert("31", 10, 16))
        Assert.Equal("11111", convertor.Convert("1f", 16, 2))
        Assert.Equal("0", convertor.Convert("000", 10, 2))
    End Sub
End Class
