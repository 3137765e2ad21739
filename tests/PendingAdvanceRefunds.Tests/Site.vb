''' <summary>A browser's visit to the running site: signs in through the stand-in, opens the page and posts its form back.</summary>
Public Class Site

    Public Const BaseUrl As String = "http://127.0.0.1:8086"
    Public Const PagePath As String = "/Collection/PendingAdvanceRefunds.aspx"
    Public Shared ReadOnly Today As String = Date.Today.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    Public Shared ReadOnly TwoDaysAgo As String = Date.Today.AddDays(-2).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)

    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(BaseUrl)}
    Public Property Html As String
    Public Property Address As Uri

    Public Sub New()
        ' The host sends scripts such as the focus only to a browser that it knows.
        client.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/156.0 Safari/537.36")
    End Sub

    ''' <summary>Opens the page with the query, signed in as the user at the hospital.</summary>
    Public Shared Function SignedIn(user As String, query As String, Optional hospitalCode As String = Hospital) As Site
        Dim visit As New Site()
        visit.Open(query)
        visit.SignIn(user, hospitalCode)
        Return visit
    End Function

    Public Sub Open(query As String)
        Send(New HttpRequestMessage(HttpMethod.Get, PagePath & query))
    End Sub

    ''' <summary>Fills in the stand-in's sign-in form, which returns to the page.</summary>
    Public Sub SignIn(user As String, hospitalCode As String)
        Send(New HttpRequestMessage(HttpMethod.Post, Address.PathAndQuery) With {
             .Content = New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"HoCode", hospitalCode}, {"UserCode", user}, {"UserName", "User " & user}})})
    End Sub

    ''' <summary>Posts the form back with its hidden and text fields, changed as given (name, value, ...), through the button.</summary>
    Public Sub PostBack(button As String, ParamArray changes() As String)
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input [^>]*type=""(?:hidden|text)""[^>]*>")
            form(Attribute(input.Value, "name")) = Attribute(input.Value, "value")
        Next
        For i = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        form(button) = Attribute(Regex.Match(Html, "<input [^>]*name=""" & button & """[^>]*>").Value, "value")
        Send(New HttpRequestMessage(HttpMethod.Post, Address.PathAndQuery) With {.Content = New FormUrlEncodedContent(form)})
    End Sub

    Public Sub Search(Optional patientId As String = "", Optional patientName As String = "", Optional fromDate As String = Nothing, Optional toDate As String = Nothing)
        PostBack("btnPatientSearch", "txtPatientID", patientId, "txtPatientName", patientName, "txtFrom", If(fromDate, Value("txtFrom")), "txtTo", If(toDate, Value("txtTo")))
    End Sub

    ''' <summary>The value of an input of the page.</summary>
    Public Function Value(id As String) As String
        Return Attribute(Regex.Match(Html, "<input [^>]*id=""" & id & """[^>]*>").Value, "value")
    End Function

    Public Function Headers() As String()
        Return Regex.Matches(Grid(), "<th[^>]*>([^<]*)</th>").Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    ''' <summary>The grid's data rows, as HTML.</summary>
    Public Function Rows() As String()
        Return Grid().Split("<tr").Where(Function(row) row.Contains("<td")).ToArray()
    End Function

    Private Function Grid() As String
        Return Regex.Match(Html, "<table[^>]*id=""grRefundRequisition"".*?</table>", RegexOptions.Singleline).Value
    End Function

    Private Shared Function Attribute(tag As String, name As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(tag, " " & name & "=""([^""]*)""").Groups(1).Value)
    End Function

    Private Sub Send(request As HttpRequestMessage)
        Using response = client.Send(request)
            Html = response.Content.ReadAsStringAsync().Result
            Address = response.RequestMessage.RequestUri
        End Using
    End Sub

End Class
