' Static, stateless helpers that convert between strings, bytes and hex text, plus packers that
' turn an integer into two bytes. StringToHexString chains StringToByte and ByteToHex. The
' StringToHex variants differ in how a character becomes a number (Asc code value versus UTF-16
' bytes) and in letter case, so they can give different output for the same input.
Imports System.Text

Public Class publicMode
    Public Shared Function SwapAndPad(inputString As String) As String
        Dim sb As New StringBuilder()
        Dim length As Integer = inputString.Length

        ' 如果长度为奇数，填充一个F
        If length Mod 2 <> 0 Then
            ' Odd input gets an F so the pair swap has a partner, e.g. "12345" becomes "12345F"
            ' and then "2143F5".
            inputString &= "F"
            length += 1
        End If

        For i As Integer = 0 To length - 1 Step 2
            ' 交换两个字符的位置
            sb.Append(inputString(i + 1))
            sb.Append(inputString(i))
        Next

        Return sb.ToString()
    End Function
    Public Shared Function ConvertToUnicode(inputString As String) As String
        Dim sb As New StringBuilder()
        Dim count As Integer = 0

        For Each c As Char In inputString
            ' Only the first 62 characters are encoded, giving at most 248 hex digits; later
            ' characters are counted but dropped.
            If count < 62 Then
                ' 将每个字符转换为Unicode编码格式
                sb.Append(String.Format("\u{0:X4}", AscW(c)))
            End If
            count += 1
        Next

        ' 返回结果字符串，但不包括"\u"
        Return sb.ToString().Replace("\u", "").Trim()
    End Function
    Public Shared Function StringToByte(str As String) As Byte()
        ' The bytes depend on the runtime's default encoding, and ByteToString uses the same one
        ' to reverse this.
        Return Encoding.Default.GetBytes(str)
    End Function
    Public Shared Function StringToHexString(str As String) As String
        Return ByteToHex(StringToByte(str))
    End Function
    Public Shared Function ByteToString(b As Byte()) As String
        Return Encoding.Default.GetString(b)
    End Function
    Public Shared Function ByteToHex(b As Byte()) As String
        Dim rev As String = ""
        For Each data As Byte In b
            ' Two uppercase digits per byte with no separator, e.g. {&H0A, &HFF} gives "0AFF".
            rev &= data.ToString("X2")
        Next
        Return rev
    End Function
    ''' <summary>
    ''' 字符串转16进制字符串
    ''' </summary>
    Public Shared Function StringToHex(ByVal str As String) As String
        Dim s As String = ""
        For Each c As Char In str
            ' Convert.ToString with base 16 yields lowercase digits, e.g. a line feed gives "0a".
            s &= Convert.ToString(Asc(c), 16).PadLeft(2, "0"c)
        Next
        Return s
    End Function
    Public Shared Function StringToHex2(ByVal str As String) As String
        Dim hexString As String = ""
        Dim charHex As String
        For j As Integer = 0 To str.Length - 1
            ' Hex yields uppercase digits, so a line feed gives "0A" here but "0a" in StringToHex.
            charHex = Hex(Asc(str.Substring(j, 1)))
            If charHex.Length = 1 Then
                charHex = "0" & charHex
            End If
            hexString &= charHex
        Next
        Return hexString
    End Function
    Public Shared Function StringToHex3(ByVal str As String) As String
        Dim strHex As String = ""
        For Each c As Char In str
            ' 将字符编码为UTF-16的字节数组
            Dim byteArray As Byte() = Encoding.Unicode.GetBytes(CStr(c))

            ' 将每个字节转换为两个十六进制字符
            For Each b As Byte In byteArray
                strHex &= b.ToString("X2")
            Next
        Next
        Return strHex
    End Function
    ''' <summary>
    ''' 16进制转换成字节数组
    ''' </summary>
    Public Shared Function HexToByte(ByVal hex As String) As Byte()
        Dim hexArray As Byte() = New Byte(CInt(hex.Length / 2 - 1)) {}
        Try
            ' An odd length or a non-hex pair makes Substring or Convert.ToByte throw, and the
            ' catch turns that into Nothing; an empty string gives an empty array.
            For i As Integer = 0 To hex.Length - 1 Step 2
                hexArray(CInt(i / 2)) = Convert.ToByte(hex.Substring(i, 2), 16)
            Next
        Catch e As Exception
            Return Nothing
        End Try
        Return hexArray
    End Function
    ''' <summary>
    ''' 数组转换为十六进制的字符串输出
    ''' </summary>
    Public Shared Function ByteToHexString(ByVal databuff As Byte()) As String
        Dim returnStr As String = String.Empty
        For i As Integer = 0 To databuff.Length - 1
            ' Each byte is preceded by a space, so {1, &HAB} gives " 01 AB" with a leading space.
            returnStr += String.Format(" {0}", Hex(databuff(i)).PadLeft(2, "0"c))
        Next
        Return returnStr
    End Function
    Public Shared Function HexStringToByte(ByVal hex As String) As Byte()
        If String.IsNullOrEmpty(hex) Then
            Return Nothing
        End If
        ' Separators are stripped first, e.g. "0A-1B:2C" becomes "0A1B2C".
        hex = hex.Trim().Replace(" ", "").Replace("-", "").Replace(",", "").Replace(":", "").Replace(";", "").Replace(".", "")
        If hex.Length Mod 2 <> 0 Then
            ' The zero goes before the last digit, so "ABC" becomes "AB0C" and gives bytes AB 0C.
            hex = hex.Insert(hex.Length - 1, "0")
        End If
        Dim buffer As Byte() = Nothing
        Try
            ' Each even index starts one two-digit pair, and any invalid digit makes the whole
            ' result Nothing.
            buffer = Enumerable.Range(0, hex.Length).Where(Function(x) x Mod 2 = 0).Select(Function(x) Convert.ToByte(hex.Substring(x, 2), 16)).ToArray()
        Catch
            buffer = Nothing
        End Try
        Return buffer
    End Function
    Public Shared Function IntToByteHB(i As Integer) As Byte()
        Dim bytes As Byte() = New Byte(1) {}
        Dim intBytes As Byte() = System.BitConverter.GetBytes(i)
        ' On a little-endian machine BitConverter puts the low byte first, so &H1234 gives 34 12
        ' and the upper two bytes are dropped.
        bytes(0) = intBytes(0)
        bytes(1) = intBytes(1)
        Return bytes
    End Function
    ''' <summary>
    ''' 高位在前，转换整数为两位的字节数组
    ''' </summary>
    Public Shared Function IntToByteLB(i As Integer) As Byte()
        Dim bytes As Byte() = New Byte(1) {}
        Dim intBytes As Byte() = System.BitConverter.GetBytes(i)
        ' This is the reverse order of IntToByteHB, so on a little-endian machine &H1234 gives 12
        ' 34.
        bytes(0) = intBytes(1)
        bytes(1) = intBytes(0)
        Return bytes
    End Function

End Class
