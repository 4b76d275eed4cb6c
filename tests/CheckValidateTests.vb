''' <summary>
''' CheckValidate accepts a dotted quad, but rejects an octet over 255 and empty text.
''' </summary>
Public Class CheckValidateTests

    <Fact>
    Public Sub AddressCheckTakesDottedQuadsUpTo255Only()
        Assert.True(CheckValidate("192.168.1.10"))
        Assert.False(CheckValidate("256.1.1.1"))
        Assert.False(CheckValidate(""))
    End Sub

End Class
