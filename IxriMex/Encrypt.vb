''' <summary>
''' Turns an ASCII string into an "&amp;"-prefixed hex string and back, using a fixed key byte table
''' and a chained byte transform where each output byte feeds the next step. Encrypt writes a seed
''' pair, an encoded length pair and the encoded characters, and Decrypt reads that same layout
''' back.
''' </summary>
Module Encrypt
    Private Const EncryptVal As String = "YOUR_ENCRYPTION_KEY"
    Public Function Encrypt(ByVal strPW As String) As String
        ' The seed starts from the clock second (0–59), so the same input can give different
        ' outputs.
        Dim intRan As Byte = Now.Second
        Try
            Dim arrEncrypt() As Byte = System.Text.Encoding.ASCII.GetBytes(EncryptVal)
            Dim arrPW() As Byte = System.Text.Encoding.ASCII.GetBytes(strPW)
            Dim i As Short

            For i = 0 To arrPW.Length - 1
                intRan = intRan Xor arrPW(i)
            Next
            Dim strEPW As String
            ' The first hex pair stores the seed so Decrypt can restart the chain.
            strEPW = Hex(intRan).PadLeft(2, "0"c)

            ' The second pair encodes the length; for example, seed 5 and length 3 give (3 + 165 +
            ' key[5 mod keylen]) mod 256.
            intRan = ((arrPW.Length + (intRan * 33) + arrEncrypt(intRan Mod arrEncrypt.Length)) Mod 256)
            strEPW = strEPW & Hex(intRan).PadLeft(2, "0"c)

            For i = 0 To arrPW.Length - 1
                intRan = (arrPW(i) + (intRan * 33) + arrEncrypt(intRan Mod arrEncrypt.Length)) Mod 256
                strEPW &= Hex(intRan).PadLeft(2, "0"c)
            Next

            ' Filler bytes pad the output to at least 10 bytes, and Decrypt ignores them because
            ' it stops at the stored length.
            Do Until strEPW.Length >= 20
                intRan = ((intRan + (intRan * 33) + arrEncrypt(intRan Mod arrEncrypt.Length)) Mod 256)
                strEPW = strEPW & Hex(intRan).PadLeft(2, "0"c)
            Loop

            Return "&" & strEPW
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Function Decrypt(ByVal strEncPW As String) As String
        Dim blrnDeCrypt As String = ""
        Try
            Dim arrEncrypt() As Byte = System.Text.Encoding.ASCII.GetBytes(EncryptVal)
            Dim intLen As Short
            Dim intRan As Byte = CByte("&H" & Mid(strEncPW, 2, 2))
            Dim intRan2 As Byte = CByte("&H" & Mid(strEncPW, 4, 2))
            ' Adding &H6400 (25600, a multiple of 256) keeps the difference non-negative, since
            ' seed*33 plus a key byte is at most 8670.
            intLen = (((CByte("&H" & Mid(strEncPW, 4, 2)) + &H6400) - ((intRan * 33) + arrEncrypt(intRan Mod arrEncrypt.Length))) Mod 256)
            intRan = CByte((intLen + (intRan * 33) + arrEncrypt(intRan Mod arrEncrypt.Length)) Mod 256)
            Dim arrPW(intLen - 1) As Byte
            For intLen = 0 To arrPW.Length - 1
                ' Character i starts at position 6 + 2i, after the "&", seed and length pairs.
                arrPW(intLen) = (((CByte("&H" & Mid(strEncPW, (intLen * 2) + 6, 2)) + &H6400) - ((intRan * 33) + arrEncrypt(intRan Mod arrEncrypt.Length))) Mod 256)
                intRan = ((arrPW(intLen) + (intRan * 33) + arrEncrypt(intRan Mod arrEncrypt.Length)) Mod 256)
                blrnDeCrypt = blrnDeCrypt & Chr(arrPW(intLen))
            Next
            Return blrnDeCrypt
        Catch ex As Exception
            Return "??!!"
        End Try
    End Function
End Module
