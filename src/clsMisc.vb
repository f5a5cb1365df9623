Imports System.Security.Cryptography
Imports System.Text

Public Class clsMisc

    ''' <summary>
    ''' The value goes in verbatim, so text that may contain &amp;, &lt; or &gt; should pass through
    ''' XMLify first.
    ''' </summary>
    Public Shared Function XmlNode(ByVal NodeName As String, ByVal NodeValue As String) As String
        Return "<" & NodeName & ">" & NodeValue & "</" & NodeName & ">"
    End Function
    Public Shared Function XmlDate(ByVal NodeName As String, ByVal DateValue As Date) As String
        Dim s As String
        s = "<" & NodeName & ">" & Format(DateValue, "d MMM yy HH:mm:ss") & "</" & NodeName & ">"
        ' Adds a sibling element named NodeName-v holding whole seconds since 1 Jan 1970, counted
        ' by DateDiff with no time-zone adjustment, so a value one day after that start gives
        ' 86400.
        s = s & "<" & NodeName & "-v>" & DateDiff(DateInterval.Second, #1/1/1970#, DateValue) & "</" & NodeName & "-v>"
        Return s
    End Function
    Public Shared Function XMLify(ByVal X As String) As String
        ' Ampersands must be replaced first, otherwise the & in the later &lt; and &gt; would
        ' itself become &amp;. Quotes are left alone.
        X = Replace(X, "&", "&amp;")
        X = Replace(X, "<", "&lt;")
        X = Replace(X, ">", "&gt;")
        Return X
    End Function

    Public Shared Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String

        ' Placeholder initialization vector; set the deployment's own value.
        Dim IV() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        Dim byKey() As Byte = {}
        Dim inputByteArray() As Byte
        Dim cs As CryptoStream
        Dim des As DESCryptoServiceProvider
        Dim ms As IO.MemoryStream

        Try

            ' Only the first eight characters of the key are used, and their UTF-8 bytes must
            ' total eight for DES. A shorter key, or non-ASCII characters, throws and ends in "".
            byKey = Text.Encoding.UTF8.GetBytes(strEncrKey.Substring(0, 8))
            des = New DESCryptoServiceProvider()
            inputByteArray = Encoding.UTF8.GetBytes(strText)
            ms = New IO.MemoryStream()
            cs = New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()

            ' Base64 output is what Decrypt expects back, with the same key.
            Return Convert.ToBase64String(ms.ToArray)

        Catch e As Exception
            ' An empty string is the only failure signal.
            Return ""
        End Try

    End Function
    Public Shared Function Decrypt(ByVal strText As String, ByVal sDecrKey As String) As String

        ' Empty input returns "" before the key is examined.
        If strText = "" Then Return ""

        ' Placeholder initialization vector; set the deployment's own value.
        Dim IV() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        Dim byKey() As Byte = {}
        Dim inputByteArray() As Byte
        Dim cs As CryptoStream
        Dim des As DESCryptoServiceProvider
        Dim ms As IO.MemoryStream


        Try

            byKey = Text.Encoding.UTF8.GetBytes(sDecrKey.Substring(0, 8))
            des = New DESCryptoServiceProvider()
            inputByteArray = Convert.FromBase64String(strText)
            ms = New IO.MemoryStream()
            cs = New CryptoStream(ms, des.CreateDecryptor(byKey, IV), Security.Cryptography.CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' Flushing removes the padding. A wrong key or damaged data throws here and becomes
            ' "".
            cs.FlushFinalBlock()

            Return Encoding.UTF8.GetString(ms.ToArray)

        Catch e As Exception
            Return ""
        End Try

    End Function
End Class
