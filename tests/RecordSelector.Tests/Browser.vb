''' <summary>
''' One browser session (one cookie container) against the site that tests/run serves
''' </summary>
Public Class Browser
    Public Shared ReadOnly SiteUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8090")
    Private ReadOnly _client As HttpClient
    Private _path As String

    ''' <param name="session">A window of the same browser session, whose cookies this one shares</param>
    Public Sub New(Optional ByVal session As Browser = Nothing)
        If session Is Nothing Then
            _client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.Timeout = TimeSpan.FromMinutes(5)}
        Else
            _client = session._client
        End If
    End Sub

    ''' <summary>The last page's status and HTML</summary>
    Public Property Status As HttpStatusCode
    Public Property Html As String

    ''' <summary>Requests a path on the site, as the address bar does</summary>
    Public Function Open(ByVal path As String) As String
        _path = path
        Return Receive(_client.GetAsync(SiteUrl & path).Result)
    End Function

    ''' <summary>Submits the last page's form with its inputs, the given fields replacing or adding to them</summary>
    Public Function Submit(ByVal ParamArray fields() As String) As String
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim name As String = AttributeOf(input.Value, "name")
            Dim type As String = AttributeOf(input.Value, "type")
            If name IsNot Nothing AndAlso type <> "image" AndAlso type <> "submit" AndAlso (type <> "checkbox" OrElse input.Value.Contains("checked")) Then
                form(name) = If(AttributeOf(input.Value, "value"), "")
            End If
        Next
        For index As Integer = 0 To fields.Length - 1 Step 2
            form(fields(index)) = fields(index + 1)
        Next
        Return Receive(_client.PostAsync(SiteUrl & _path, New FormUrlEncodedContent(form)).Result)
    End Function

    ''' <summary>Submits the form as a click on an image button does</summary>
    Public Function Click(ByVal imageButtonName As String) As String
        Return Submit(imageButtonName & ".x", "1", imageButtonName & ".y", "1")
    End Function

    ''' <summary>An attribute of the element with the given id on the last page; Nothing when either is missing</summary>
    Public Function Attribute(ByVal id As String, ByVal name As String) As String
        Dim element As Match = Regex.Match(Html, "<\w+\b[^>]*\bid=""" & id & """[^>]*>")
        If Not element.Success Then Return Nothing
        Return AttributeOf(element.Value, name)
    End Function

    ''' <summary>The text of the span with the given id on the last page, tags left out</summary>
    Public Function Text(ByVal id As String) As String
        Dim element As Match = Regex.Match(Html, "id=""" & id & """[^>]*>(.*?)</span>", RegexOptions.Singleline)
        Return WebUtility.HtmlDecode(Regex.Replace(element.Groups(1).Value, "<[^>]*>", "")).Trim
    End Function

    Private Function Receive(ByVal response As HttpResponseMessage) As String
        Status = response.StatusCode
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Private Shared Function AttributeOf(ByVal tag As String, ByVal name As String) As String
        Dim value As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        If Not value.Success Then Return Nothing
        Return WebUtility.HtmlDecode(value.Groups(1).Value)
    End Function
End Class
