Imports System.Text
Imports System.Security.Cryptography
Imports System.Reflection
Imports System.IO

''' <summary>
''' Provides hashing, string encryption, date encoding, XML lookup and text file helpers that share
''' no state. Md5Hash feeds the date pair: EncryptDate_MD5 stores a date as three prefixed hashes,
''' and DecryptDate_MD5 recovers it by hashing every candidate day, month and year with the same
''' prefix and matching. EncryptTripleDES and DecryptTripleDES round-trip only with the same key
''' string, since both build the cipher key from the MD5 of its ASCII bytes. The XML helpers return
''' an empty string instead of failing when the node, name or target is absent.
''' </summary>
Public Module Utils

    ''' <summary>
    ''' Returns 32 lowercase hex characters for the 16-byte digest; the input bytes come from the
    ''' system default encoding, so non-ASCII text can hash differently on machines with other
    ''' defaults.
    ''' </summary>
    Public Function Md5Hash(ByVal pass As String) As String
        Dim md5 As System.Security.Cryptography.MD5 = _
             System.Security.Cryptography.MD5.Create()
        'convert the input text to array of bytes
        Dim hashData As Byte() = md5.ComputeHash( _
             System.Text.Encoding.Default.GetBytes(pass))

        'create new instance of StringBuilder to save hashed data 
        Dim returnValue As System.Text.StringBuilder = New System.Text.StringBuilder()
        'loop for each byte and add it to StringBuilder
        Dim i As Integer = 0
        Do While i < hashData.Length
            ' The "x2" format pads each byte to two digits, e.g. 10 becomes "0a", so the length
            ' stays fixed.
            returnValue.AppendFormat("{0:x2}", hashData(i))
            i = i + 1

        Loop
        'return hexadecimal string 
        Return returnValue.ToString()

    End Function
    Public Function EncryptTripleDES(Plaintext As String, key As String) As String
        Dim des As New Security.Cryptography.TripleDESCryptoServiceProvider

        Dim hashmd5 As New System.Security.Cryptography.MD5CryptoServiceProvider

        ' The 16-byte MD5 digest serves directly as the TripleDES key.
        des.Key = hashmd5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(key))

        des.Mode = System.Security.Cryptography.CipherMode.ECB
        Dim encrypt As System.Security.Cryptography.ICryptoTransform = des.CreateEncryptor()

        ' ASCII turns any non-ASCII character into '?', so such characters do not survive a round
        ' trip.
        Dim buff As Byte() = ASCIIEncoding.ASCII.GetBytes(Plaintext)
        Return Convert.ToBase64String(encrypt.TransformFinalBlock(buff, 0, buff.Length))

    End Function

    Public Function DecryptTripleDES(base64Text As String, key As String) As String
        Dim des As New Security.Cryptography.TripleDESCryptoServiceProvider

        Dim hashmd5 As New System.Security.Cryptography.MD5CryptoServiceProvider

        des.Key = hashmd5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(key))

        des.Mode = System.Security.Cryptography.CipherMode.ECB
        ' Key derivation and mode must match EncryptTripleDES, or the final block cannot be read
        ' back.
        Dim encrypt As System.Security.Cryptography.ICryptoTransform = des.CreateDecryptor()

        Dim buff As Byte() = Convert.FromBase64String(base64Text)
        Return ASCIIEncoding.ASCII.GetString(encrypt.TransformFinalBlock(buff, 0, buff.Length))

    End Function
   

    Function EncryptDate_MD5(dt As DateTime, prefix As String) As String
        Dim d_day As String = dt.Day.ToString()
        Dim d_month As String = dt.Month.ToString()
        Dim d_year As String = dt.Year.ToString()

        Dim md5_d_day = ""
        Dim md5_d_month = ""
        Dim md5_d_year = ""

        ' Parts are not zero-padded, so with prefix "X" the date 5 March 2024 hashes "X5", "X3"
        ' and "X2024", joined with "|".
        d_day = prefix & d_day
        d_month = prefix & d_month
        d_year = prefix & d_year

        md5_d_day = Md5Hash(d_day)
        md5_d_month = Md5Hash(d_month)
        md5_d_year = Md5Hash(d_year)

        Return md5_d_day & "|" & md5_d_month & "|" & md5_d_year
    End Function

    Function DecryptDate_MD5(md5_string As String, prefix As String) As DateTime
        Dim parts() As String = md5_string.Split("|"c)
        ' Date.MinValue is the sentinel for any date that cannot be recovered.
        If parts.Length < 3 Then Return Date.MinValue

        Dim d_day = parts(0)
        Dim d_month = parts(1)
        Dim d_year = parts(2)

        Dim iday As Integer = 0
        Dim imonth As Integer = 0
        Dim iyear As Integer = 0

        For day As Integer = 1 To 31
            If Md5Hash(prefix & day.ToString) = d_day Then
                iday = day
            End If
        Next

        For month As Integer = 1 To 12
            If Md5Hash(prefix & month.ToString) = d_month Then
                imonth = month
            End If
        Next

        ' Only years 2010 to 2100 are searched; any other year leaves iyear at 0.
        For year As Integer = 2010 To 2100
            If Md5Hash(prefix & year.ToString) = d_year Then
                iyear = year
            End If
        Next

        If iday > 0 AndAlso imonth > 0 AndAlso iyear > 0 Then

            ' A matched but impossible combination, such as day 31 of month 2, makes this
            ' constructor throw ArgumentOutOfRangeException.
            Return New DateTime(iyear, imonth, iday)
        Else
            Return Date.MinValue
        End If


    End Function

    Public Function GetXMLNodeAttributeValue(nd As System.Xml.XmlNode, attr_name As String) As String
        If nd Is Nothing Then Return ""
        If attr_name.Trim = "" Then Return ""
        If nd.Attributes(attr_name) Is Nothing Then
            Return ""
        End If
        Return nd.Attributes(attr_name).Value
    End Function

    Public Function GetXMLNodeElementValue(nd As System.Xml.XmlNode, element_name As String) As String
        If nd Is Nothing Then Return ""
        ' Concatenating with "" turns Nothing into an empty string before Trim is called.
        If ("" & element_name).Trim = "" Then Return ""
        ' The name is evaluated as an XPath relative to nd, and only the first match is used.
        If nd.SelectSingleNode(element_name) Is Nothing Then
            Return ""
        End If
        ' InnerText joins the text of all descendants of the matched node.
        Return nd.SelectSingleNode(element_name).InnerText
    End Function

    Public Function ReadFile(path As String) As String
        Dim _result As String
        ' StreamReader reads UTF-8 unless a byte order mark names another encoding.
        Dim readStream As New StreamReader(path)
        _result = readStream.ReadToEnd()
        readStream.Close()
        Return _result
    End Function

    Sub CreateFile(Path As String, Content As String, Optional _encoding As Encoding = Nothing, Optional MakeReadOnly As Boolean = False)
        If _encoding Is Nothing Then _encoding = Encoding.UTF8
        Dim _filepath As String = Path
        ' FileMode.Create overwrites any existing file at the path.
        Dim _filestream As New FileStream(_filepath, FileMode.Create, FileAccess.Write)
        Dim _stream As New StreamWriter(_filestream, _encoding)
        _stream.Write(Content)
        _stream.Flush()
        _stream.Close()
        _filestream.Close()
        _filestream = Nothing
        ' The attribute is set after writing, so a later call on the same path cannot open the
        ' file for writing.
        If MakeReadOnly Then File.SetAttributes(_filepath, FileAttributes.ReadOnly)
    End Sub

End Module
