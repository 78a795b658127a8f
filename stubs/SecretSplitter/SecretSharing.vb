' Stand-in for the Moserware secret splitter, which is not served here: Shamir secret sharing over
' GF(256), one polynomial for each byte of the text, written from the page's calls. A share reads
' "x-hexbytes"; any threshold of the shares gives the text back. The coefficients are drawn from a
' hash of the text, so the same text always gives the same shares.

Namespace Moserware.Security.Cryptography

    Public NotInheritable Class SecretSplitter

        Public Shared Function SplitMessage(ByVal message As String, ByVal threshold As Integer, ByVal shareCount As Integer) As String()
            Dim secret As Byte() = Encoding.UTF8.GetBytes(message)
            Dim coefficients As Byte() = HashStream(secret, secret.Length * (threshold - 1))
            Dim shares(shareCount - 1) As String
            For x As Integer = 1 To shareCount
                Dim y(secret.Length - 1) As Byte
                For i As Integer = 0 To secret.Length - 1
                    ' Horner's rule, from the highest coefficient down to the secret byte.
                    Dim value As Byte = 0
                    For k As Integer = threshold - 2 To 0 Step -1
                        value = GF256.Multiply(value, CByte(x)) Xor coefficients(i * (threshold - 1) + k)
                    Next
                    y(i) = GF256.Multiply(value, CByte(x)) Xor secret(i)
                Next
                shares(x - 1) = x.ToString() & "-" & BitConverter.ToString(y).Replace("-", "").ToLowerInvariant()
            Next
            Return shares
        End Function

        Private Shared Function HashStream(ByVal seed As Byte(), ByVal length As Integer) As Byte()
            Dim result(length - 1) As Byte
            Using sha As SHA256 = SHA256.Create()
                Dim counter As Integer = 0
                For offset As Integer = 0 To length - 1 Step 32
                    Dim block As New List(Of Byte)(seed)
                    block.AddRange(BitConverter.GetBytes(counter))
                    Dim digest As Byte() = sha.ComputeHash(block.ToArray())
                    Array.Copy(digest, 0, result, offset, Math.Min(32, length - offset))
                    counter += 1
                Next
            End Using
            Return result
        End Function
    End Class

    Public NotInheritable Class SecretCombiner

        ' One share a line; blank lines are skipped.
        Public Shared Function Combine(ByVal shares As String) As CombinedSecret
            Dim xs As New List(Of Byte)
            Dim ys As New List(Of Byte())
            For Each line As String In shares.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim parts As String() = line.Trim().Split("-"c)
                xs.Add(CByte(parts(0)))
                Dim y(parts(1).Length \ 2 - 1) As Byte
                For i As Integer = 0 To y.Length - 1
                    y(i) = Convert.ToByte(parts(1).Substring(i * 2, 2), 16)
                Next
                ys.Add(y)
            Next
            If xs.Count = 0 Then Throw New ArgumentException("No shares given.")

            ' Lagrange interpolation at x = 0; in GF(256) subtraction is Xor.
            Dim secret(ys(0).Length - 1) As Byte
            For j As Integer = 0 To xs.Count - 1
                Dim basis As Byte = 1
                For m As Integer = 0 To xs.Count - 1
                    If m <> j Then basis = GF256.Multiply(basis, GF256.Divide(xs(m), xs(m) Xor xs(j)))
                Next
                For i As Integer = 0 To secret.Length - 1
                    secret(i) = secret(i) Xor GF256.Multiply(ys(j)(i), basis)
                Next
            Next
            Return New CombinedSecret(Encoding.UTF8.GetString(secret))
        End Function
    End Class

    Public NotInheritable Class CombinedSecret
        Public ReadOnly Property RecoveredTextString As String

        Friend Sub New(ByVal text As String)
            RecoveredTextString = text
        End Sub
    End Class

    ' Arithmetic in GF(2^8) with the polynomial x^8 + x^4 + x^3 + x + 1.
    Friend NotInheritable Class GF256

        Public Shared Function Multiply(ByVal a As Byte, ByVal b As Byte) As Byte
            Dim product As Integer = 0
            Dim x As Integer = a
            Dim y As Integer = b
            While y <> 0
                If (y And 1) <> 0 Then product = product Xor x
                x <<= 1
                If (x And &H100) <> 0 Then x = x Xor &H11B
                y >>= 1
            End While
            Return CByte(product)
        End Function

        ' a / b = a * b^254, since b^255 = 1 for every non-zero b.
        Public Shared Function Divide(ByVal a As Byte, ByVal b As Byte) As Byte
            If b = 0 Then Throw New DivideByZeroException("Two shares have the same number.")
            Dim inverse As Byte = 1
            For i As Integer = 1 To 254
                inverse = Multiply(inverse, b)
            Next
            Return Multiply(a, inverse)
        End Function
    End Class

End Namespace
