Namespace Passwordstate

    Public Class Crypto

        ''' <summary>
        ''' Random key bytes, UpperBound being the array's upper bound: 31 gives 32 bytes.
        ''' </summary>
        Public Shared Function GenerateKey(ByVal UpperBound As Integer) As Byte()
            Dim Key(UpperBound) As Byte
            Using Generator As RandomNumberGenerator = RandomNumberGenerator.Create()
                Generator.GetBytes(Key)
            End Using
            Return Key
        End Function

        ''' <summary>
        ''' BitConverter writes each byte as an uppercase pair joined by dashes, so {0x0A, 0xFF}
        ''' becomes "0A-FF" and then "0AFF". An empty array gives an empty string.
        ''' </summary>
        Public Shared Function ToHexString(ByVal Bytes As Byte()) As String
            Return BitConverter.ToString(Bytes).Replace("-", "")
        End Function

        ''' <summary>
        ''' Reverses ToHexString two digits at a time, in either case, so "0aFF" gives {0x0A, 0xFF}.
        ''' An empty string gives an empty array, and a pair that is not hex makes Convert.ToByte
        ''' throw FormatException.
        ''' </summary>
        Public Shared Function ToHexBytes(ByVal Hex As String) As Byte()
            If Hex.Length Mod 2 <> 0 Then Throw New FormatException("A hex string has an even length.")
            Dim Bytes(Hex.Length \ 2 - 1) As Byte
            For i As Integer = 0 To Bytes.Length - 1
                Bytes(i) = Convert.ToByte(Hex.Substring(i * 2, 2), 16)
            Next
            Return Bytes
        End Function

        ''' <summary>
        ''' AES with the key in Session("EncryptionKey"): the base64 of a fresh IV followed by the
        ''' cipher text.
        ''' </summary>
        Public Shared Function AES_Encrypt(ByVal PlainText As String) As String
            Using Cipher As Aes = Aes.Create()
                Cipher.Key = CType(HttpContext.Current.Session("EncryptionKey"), Byte())
                ' Each call draws a new random IV, so the same text encrypts differently every
                ' time. The IV is put in front so that a decryptor can take the first 16 bytes
                ' back off.
                Cipher.GenerateIV()
                Dim PlainBytes As Byte() = Encoding.UTF8.GetBytes(PlainText)
                Using Encryptor As ICryptoTransform = Cipher.CreateEncryptor()
                    ' Aes.Create defaults to CBC with PKCS7 padding, so the cipher text is rounded
                    ' up to whole 16-byte blocks: a 5-byte text gives 16 IV bytes plus 16 cipher
                    ' bytes, which is 32 bytes or 44 base64 characters.
                    Return Convert.ToBase64String(Cipher.IV.Concat(Encryptor.TransformFinalBlock(PlainBytes, 0, PlainBytes.Length)).ToArray())
                End Using
            End Using
        End Function

    End Class

End Namespace
