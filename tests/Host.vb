<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The site copy that host.sh serves for the tests: its web.config, install log and database, and
''' the host script's reset and restart.
''' </summary>
Public Module Host
    Public ReadOnly SiteDir As String = Environment.GetEnvironmentVariable("SITE_DIR")

    ' Runs a host.sh command: reset (the copy's web.config as committed, a fresh database, a
    ' restarted application server) or restart.
    Public Sub Run(ByVal command As String)
        Using script As Process = Process.Start(New ProcessStartInfo("bash", Environment.GetEnvironmentVariable("HOST_SCRIPT") & " " & command) With {.UseShellExecute = False})
            script.WaitForExit()
            Assert.Equal(0, script.ExitCode)
        End Using
    End Sub

    Public Function WebConfig() As String
        Return File.ReadAllText(Path.Combine(SiteDir, "web.config"))
    End Function

    Public Function AppSetting(ByVal key As String) As String
        Return Regex.Match(WebConfig(), "<add key=""" & key & """ value=""([^""]*)"" />").Groups(1).Value
    End Function

    ' The first row's values of a query, as text.
    Public Function Row(ByVal sql As String) As String()
        Using connection As New MySqlConnection(Regex.Match(WebConfig(), "connectionString=""([^""]*)""").Groups(1).Value)
            connection.Open()
            Using command As New MySqlCommand(sql, connection)
                Using reader As MySqlDataReader = command.ExecuteReader()
                    If Not reader.Read() Then Return Nothing
                    Return Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader(i).ToString()).ToArray()
                End Using
            End Using
        End Using
    End Function

    Public Function Decrypt(ByVal cipherText As String, ByVal key As Byte()) As String
        Dim data As Byte() = Convert.FromBase64String(cipherText)
        Using aes As Aes = Aes.Create()
            aes.Key = key
            aes.IV = data.Take(16).ToArray()
            Using decryptor As ICryptoTransform = aes.CreateDecryptor()
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 16, data.Length - 16))
            End Using
        End Using
    End Function
End Module

''' <summary>
''' A browser's session with the page: its cookies, and postbacks of the form as the last response
''' rendered it, the way a browser posts it (no disabled fields, only checked radio buttons).
''' </summary>
Public Class Browser
    Public Const PageUrl As String = "http://localhost:8080/setup/systemsettings.aspx"
    Private ReadOnly Cookies As New CookieContainer()
    Public Html As String
    Public Location As String

    Public Sub New()
        Send(Nothing)
    End Sub

    ' Posts the form back with some fields changed: name, value, name, value...
    Public Sub Post(ByVal ParamArray changes As String())
        Dim form As New NameValueCollection()
        For Each input As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim name As String = Attribute(input.Value, "name")
            Dim type As String = Attribute(input.Value, "type")
            If input.Value.Contains("disabled=") OrElse type = "image" OrElse (type = "radio" AndAlso Not input.Value.Contains("checked=")) Then Continue For
            form(name) = WebUtility.HtmlDecode(Attribute(input.Value, "value"))
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        Send(form)
    End Sub

    Public Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Return Regex.Match(tag, " " & name & "=""([^""]*)""").Groups(1).Value
    End Function

    Public Function Input(ByVal id As String) As String
        Return Regex.Match(Html, "<input [^>]*id=""" & id & """[^>]*>").Value
    End Function

    Private Sub Send(ByVal form As NameValueCollection)
        Dim request As HttpWebRequest = CType(WebRequest.Create(PageUrl), HttpWebRequest)
        request.CookieContainer = Cookies
        request.AllowAutoRedirect = False
        If form IsNot Nothing Then
            Dim body As Byte() = Encoding.ASCII.GetBytes(String.Join("&", form.AllKeys.Select(Function(k) k & "=" & Uri.EscapeDataString(form(k)))))
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.GetRequestStream().Write(body, 0, body.Length)
        End If
        Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            Location = response.Headers("Location")
            Html = New StreamReader(response.GetResponseStream()).ReadToEnd()
        End Using
    End Sub
End Class
