<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Uses the site served at SITE_URL as a browser does: keeps the session cookie and posts a page's
''' form back with its hidden fields. Signing in replaces the user's token, so tests run one by one.
''' </summary>
Public Class Browser
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {
        .BaseAddress = New Uri(Environment.GetEnvironmentVariable("SITE_URL"))}

    Public Shared Function SignIn(ByVal userName As String, ByVal password As String) As Browser
        Dim browser As New Browser
        browser.Post("Default.aspx", "txtUserName", userName, "txtPassword", password, "btnSignIn", "Sign in")
        Return browser
    End Function

    Public Function [Get](ByVal page As String) As String
        Return _client.GetStringAsync(page).Result
    End Function

    ''' <summary>
    ''' Opens the page, then posts its form with the given name and value pairs over its hidden fields.
    ''' </summary>
    Public Function Post(ByVal page As String, ByVal ParamArray fields() As String) As String
        Return PostFile(page, Nothing, Nothing, fields)
    End Function

    Public Function PostFile(ByVal page As String, ByVal fileName As String, ByVal file As Byte(), ByVal ParamArray fields() As String) As String
        Dim values As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches([Get](page), "<input[^>]*type=""hidden""[^>]*>")
            values(Regex.Match(input.Value, "name=""([^""]*)""").Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        For i As Integer = 0 To fields.Length - 1 Step 2
            values(fields(i)) = fields(i + 1)
        Next
        Dim form As New MultipartFormDataContent
        For Each value In values
            form.Add(New StringContent(value.Value), value.Key)
        Next
        If fileName IsNot Nothing Then form.Add(New ByteArrayContent(file), "flePhoto", fileName)
        Return _client.PostAsync(page, form).Result.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>
    ''' Runs SQL on the served copy's own database and returns the first value.
    ''' </summary>
    Public Shared Function Database(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using connection As New SqliteConnection("Data Source=" & Environment.GetEnvironmentVariable("SITE_DB")),
              command As New SqliteCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            connection.Open()
            Return command.ExecuteScalar()
        End Using
    End Function
End Class
