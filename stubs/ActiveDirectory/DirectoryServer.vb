' Stand-in for an Active Directory domain controller, which is not to be had here: a small LDAP v3
' server on 127.0.0.1 (port 389, or the second argument) with its own accounts, read from a file of
' "DOMAIN\user password" lines (the first argument). It answers what Mono's System.DirectoryServices
' sends: a simple bind with the name as given, a search whose filter is matched against the accounts,
' and unbind. BER is read and written only as far as these messages need.

Module DirectoryServer

    ' Each account: its bind name (DOMAIN\user), its password and its sAMAccountName.
    Private ReadOnly Accounts As New List(Of String())

    Sub Main(ByVal args As String())
        For Each line As String In File.ReadAllLines(args(0))
            Dim fields As String() = line.Trim().Split({" "c}, 2)
            If fields.Length = 2 Then Accounts.Add({fields(0), fields(1), fields(0).Substring(fields(0).IndexOf("\"c) + 1)})
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, If(args.Length > 1, CInt(args(1)), 389))
        listener.Start()
        Console.WriteLine("Directory stand-in listening on " & listener.LocalEndpoint.ToString())
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Try
                Do
                    Dim message As Ber = Ber.Read(stream)
                    If message Is Nothing Then Exit Do
                    Dim parts As List(Of Ber) = message.Children()
                    Dim messageId As Integer = parts(0).Number()
                    Dim operation As Ber = parts(1)
                    ' Only bind, search and unbind are handled. Any other request, such as modify
                    ' or compare, gets no reply at all, whereas a directory server answers it.
                    Select Case operation.Tag
                        Case &H60 ' BindRequest: version, name, simple [0] password
                            Dim fields As List(Of Ber) = operation.Children()
                            Dim name As String = fields(1).Text()
                            Dim known As Boolean = Accounts.Any(Function(a) a(0).Equals(name, StringComparison.OrdinalIgnoreCase) AndAlso a(1) = fields(2).Text())
                            Reply(stream, messageId, Result(&H61, If(known, 0, 49))) ' 49: invalidCredentials
                        Case &H63 ' SearchRequest: base, scope, deref, size, time, typesOnly, filter, attributes
                            Dim fields As List(Of Ber) = operation.Children()
                            Dim searchBase As String = fields(0).Text()
                            ' Scope, size limit and the requested attribute list are ignored.
                            ' Every matching account is returned with cn and sAMAccountName only,
                            ' whatever attributes were asked for, unlike a directory, which
                            ' returns the requested attributes.
                            For Each account As String() In Accounts.Where(Function(a) Matches(fields(6), a(2)))
                                Dim dn As String = "CN=" & account(2) & If(searchBase = "", "", "," & searchBase)
                                Reply(stream, messageId, Ber.Encode(&H64, Ber.Text(&H4, dn), Ber.Encode(&H30,
                                    Ber.Encode(&H30, Ber.Text(&H4, "cn"), Ber.Encode(&H31, Ber.Text(&H4, account(2)))),
                                    Ber.Encode(&H30, Ber.Text(&H4, "sAMAccountName"), Ber.Encode(&H31, Ber.Text(&H4, account(2)))))))
                            Next
                            Reply(stream, messageId, Result(&H65, 0))
                        Case &H42 ' UnbindRequest
                            Exit Do
                    End Select
                Loop
            Catch ex As IOException
                ' the client went away
            End Try
        End Using
    End Sub

    Private Function Result(ByVal tag As Integer, ByVal code As Integer) As Byte()
        Return Ber.Encode(tag, Ber.Number(&HA, code), Ber.Text(&H4, ""), Ber.Text(&H4, ""))
    End Function

    Private Sub Reply(ByVal stream As Stream, ByVal messageId As Integer, ByVal operation As Byte())
        Dim message As Byte() = Ber.Encode(&H30, Ber.Number(&H2, messageId), operation)
        stream.Write(message, 0, message.Length)
    End Sub

    ' The values an account's entry holds for an attribute.
    Private Function Values(ByVal attribute As String, ByVal samAccountName As String) As String()
        Select Case attribute.ToLowerInvariant()
            Case "cn", "samaccountname" : Return {samAccountName}
            Case "objectclass" : Return {"top", "person", "user"}
            Case Else : Return {}
        End Select
    End Function

    ' Matches a search filter against an account's entry, without case as a directory compares names.
    Private Function Matches(ByVal filter As Ber, ByVal samAccountName As String) As Boolean
        Select Case filter.Tag
            Case &HA0 ' and
                Return filter.Children().All(Function(f) Matches(f, samAccountName))
            Case &HA1 ' or
                Return filter.Children().Any(Function(f) Matches(f, samAccountName))
            Case &HA2 ' not
                Return Not Matches(filter.Children()(0), samAccountName)
            Case &HA3 ' equalityMatch: attribute, value
                Dim fields As List(Of Ber) = filter.Children()
                Return Values(fields(0).Text(), samAccountName).Any(Function(v) v.Equals(fields(1).Text(), StringComparison.OrdinalIgnoreCase))
            Case &HA4 ' substrings: attribute, initial [0] / any [1] / final [2]
                Dim fields As List(Of Ber) = filter.Children()
                Return Values(fields(0).Text(), samAccountName).Any(Function(v) SubstringsMatch(v.ToLowerInvariant(), fields(1).Children()))
            Case &H87 ' present
                Return Values(filter.Text(), samAccountName).Length > 0
            ' Other filter kinds, such as greaterOrEqual, approxMatch or extensibleMatch, match
            ' nothing here, whereas a directory evaluates them.
            Case Else
                Return False
        End Select
    End Function

    Private Function SubstringsMatch(ByVal value As String, ByVal pieces As List(Of Ber)) As Boolean
        Dim position As Integer = 0
        For Each piece As Ber In pieces
            Dim text As String = piece.Text().ToLowerInvariant()
            Select Case piece.Tag
                Case &H80
                    If Not value.StartsWith(text) Then Return False
                    position = text.Length
                Case &H81
                    Dim found As Integer = value.IndexOf(text, position)
                    If found < 0 Then Return False
                    position = found + text.Length
                Case &H82
                    If value.Length - text.Length < position OrElse Not value.EndsWith(text) Then Return False
            End Select
        Next
        Return True
    End Function

    ' One BER element: its tag and its content bytes.
    Private Class Ber
        Public Tag As Integer
        Public Value As Byte()

        Public Shared Function Read(ByVal stream As Stream) As Ber
            Dim tag As Integer = stream.ReadByte()
            If tag < 0 Then Return Nothing
            Dim length As Integer = ReadByte(stream)
            If length >= &H80 Then
                Dim count As Integer = length And &H7F
                length = 0
                For i As Integer = 1 To count
                    length = length * 256 + ReadByte(stream)
                Next
            End If
            Dim value(length - 1) As Byte
            Dim done As Integer = 0
            While done < length
                Dim got As Integer = stream.Read(value, done, length - done)
                If got = 0 Then Throw New IOException("The message ended early.")
                done += got
            End While
            Return New Ber With {.Tag = tag, .Value = value}
        End Function

        Private Shared Function ReadByte(ByVal stream As Stream) As Integer
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Throw New IOException("The message ended early.")
            Return b
        End Function

        Public Function Children() As List(Of Ber)
            Dim result As New List(Of Ber)
            Using inner As New MemoryStream(Value)
                Do
                    Dim child As Ber = Read(inner)
                    If child Is Nothing Then Exit Do
                    result.Add(child)
                Loop
            End Using
            Return result
        End Function

        Public Function Text() As String
            Return Encoding.UTF8.GetString(Value)
        End Function

        Public Function Number() As Integer
            Dim result As Integer = 0
            For Each b As Byte In Value
                result = result * 256 + b
            Next
            Return result
        End Function

        Public Shared Function Encode(ByVal tag As Integer, ByVal ParamArray parts As Byte()()) As Byte()
            Dim content As Byte() = parts.SelectMany(Function(p) p).ToArray()
            Dim header As New List(Of Byte) From {CByte(tag)}
            If content.Length < &H80 Then
                header.Add(CByte(content.Length))
            Else
                header.AddRange({CByte(&H84), CByte(content.Length >> 24), CByte((content.Length >> 16) And &HFF), CByte((content.Length >> 8) And &HFF), CByte(content.Length And &HFF)})
            End If
            Return header.Concat(content).ToArray()
        End Function

        Public Shared Function Text(ByVal tag As Integer, ByVal value As String) As Byte()
            Return Encode(tag, Encoding.UTF8.GetBytes(value))
        End Function

        ' A non-negative integer in the fewest bytes that keep its sign bit clear.
        Public Shared Function Number(ByVal tag As Integer, ByVal value As Integer) As Byte()
            Dim bytes As New List(Of Byte)
            Do
                bytes.Insert(0, CByte(value And &HFF))
                value >>= 8
            Loop While value > 0
            If bytes(0) >= &H80 Then bytes.Insert(0, 0)
            Return Encode(tag, bytes.ToArray())
        End Function
    End Class

End Module
