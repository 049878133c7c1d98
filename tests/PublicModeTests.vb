''' <summary>
''' Pins the expected output of the publicMode text, number and hex conversion helpers, including
''' how the hex parsers handle bad or odd-length input.
''' </summary>
Public Class PublicModeTests

    <Fact>
    Public Sub EncodesPhoneNumberAndTextForSms()
        ' Digits are swapped in pairs and the odd last digit is padded with F, so 86 becomes 68
        ' and the final 0 becomes F0.
        Assert.Equal("683108108300F0", publicMode.SwapAndPad("8613800138000"))
        ' Each character becomes four hex digits of its UTF-16 code unit, high byte first;
        ' StringToHex3 writes the low byte first instead.
        Assert.Equal("4F60597D0041", publicMode.ConvertToUnicode("你好A"))
        Assert.Equal("604F7D594100", publicMode.StringToHex3("你好A"))
        Assert.Equal(New Byte() {&HA, &HFF}, publicMode.HexToByte("0AFF"))
        Assert.Equal("0AFF", publicMode.ByteToHex(New Byte() {&HA, &HFF}))
        Assert.Equal(" 0A FF", publicMode.ByteToHexString(New Byte() {&HA, &HFF}))
    End Sub

    <Fact>
    Public Sub TruncatesTextAfter62Characters()
        ' Seventy characters give only 62 groups of four hex digits.
        Assert.Equal(62 * 4, publicMode.ConvertToUnicode(New String("A"c, 70)).Length)
    End Sub

    <Fact>
    Public Sub HexParsersRejectBadInput()
        Assert.Null(publicMode.HexToByte("0G"))
        ' HexToByte needs an even number of hex digits and returns Nothing otherwise.
        Assert.Null(publicMode.HexToByte("ABC"))
        Assert.Null(publicMode.HexStringToByte(""))
        Assert.Null(publicMode.HexStringToByte("ZZ"))
    End Sub

    <Fact>
    Public Sub HexStringToByteDropsSeparatorsAndPadsTheLastDigit()
        Assert.Equal(New Byte() {&HA, &HFF, &H1, &H2, &H3, &H4}, publicMode.HexStringToByte(" 0a-ff:01,02;03.04 "))
        ' HexStringToByte instead keeps an odd last digit as a byte of its own.
        Assert.Equal(New Byte() {&HAB, &HC}, publicMode.HexStringToByte("ABC"))
    End Sub

    <Fact>
    Public Sub ConvertsTextAndNumbersToBytes()
        Assert.Equal("4142", publicMode.StringToHexString("AB"))
        Assert.Equal("4142", publicMode.StringToHex("AB"))
        Assert.Equal("4109", publicMode.StringToHex2("A" & vbTab))
        Assert.Equal("AB", publicMode.ByteToString(publicMode.StringToByte("AB")))
        ' Only the low two bytes of the integer are kept, so the &H5 is dropped; the two functions
        ' differ only in byte order.
        Assert.Equal(New Byte() {&H34, &H12}, publicMode.IntToByteHB(&H51234))
        Assert.Equal(New Byte() {&H12, &H34}, publicMode.IntToByteLB(&H51234))
    End Sub
End Class
