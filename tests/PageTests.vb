' Talks to the site that start.sh serves, loaded with rows.sql.
Public Class PageTests

    Const Url As String = "http://127.0.0.1:8080/Admin/promocion.aspx"
    ''' <summary>
    ''' Redirects are not followed, so VolverGoesBackToIndex sees the 302 and its Location header
    ''' rather than the page it points to.
    ''' </summary>
    Shared ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})

    ' The page's data rows for a tipo (Nothing: no tipo), each as its cells' markup, after checking its heading and insert link.
    Private Shared Function Rows(tipo As String, heading As String) As String()
        ' The tipo is appended to the query string unchanged, so callers must pass it already
        ' URL-encoded.
        Dim html = Client.GetStringAsync(Url & If(tipo Is Nothing, "", "?tipo=" & tipo)).Result
        Assert.Contains("<td colspan=""4"">" & heading & "</td>", html)
        ' The insert link repeats tipo exactly as passed. For Nothing, the link ends in "tipo='".
        Assert.Contains("modo=insert&tipo=" & tipo & "'", html)
        ' Only rows whose first cell has class ListaCentro count as data rows. Singleline lets the
        ' lazy .*? cross line breaks and stop at the first closing tr.
        Return Regex.Matches(html, "<tr>\s*(<td class=""ListaCentro"">.*?)\s*</tr>", RegexOptions.Singleline).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Shared Function Row(id As Integer, secuencia As Integer, titulo As String, vinculo As String, activo As String, tipo As String) As String
        Return $"<td class=""ListaCentro"">{secuencia}</td><td class=""Lista"">{titulo}</td><td class=""Lista"">{vinculo}</td><td class=""ListaCentro""><img src='../imagenes/{activo}.gif'></td><td class=""ListaCentro""><a href='Promocion_Nuevo.aspx?modo=update&ID={id}&tipo={tipo}'><img src='../imagenes/Edit.gif'></a><a href='Promocion_Nuevo.aspx?modo=delete&ID={id}&tipo={tipo}'><img src='../imagenes/Borrar.gif'></a></td>"
    End Function

    <Fact>
    Public Sub ListsThePromotionsOfTheTipo()
        Const Link = "http://a/?x=1&amp;y=&lt;2&gt;"
        ' Rows follow secuencia, not ID, so row 13 comes before row 11. An empty vinculo gives an
        ' empty cell, and a link shows its text as both href and label, with its entities kept.
        Assert.Equal({Row(13, 1, "Cal uno", "", "No", "Calendario"), Row(11, 2, "Cal dos", $"<a href='{Link}'>{Link}</a>", "Si", "Calendario")}, Rows("Calendario", "Calendario Home Page"))
        Assert.Equal({Row(12, 1, "News uno", "<a href='n.html'>n.html</a>", "Si", "News")}, Rows("News", "News Home Page"))
        ' With no tipo, the News heading still shows and no rows match.
        Assert.Empty(Rows(Nothing, "News Home Page"))
        ' The percent-encoded tipo selects the row stored as a&b'c but comes back encoded in the
        ' links. The title's markup comes back HTML-encoded.
        Assert.Equal({Row(14, 1, "Raro &lt;i&gt;&amp;", "", "Si", "a%26b%27c")}, Rows("a%26b%27c", "News Home Page"))
    End Sub

    <Fact>
    Public Sub VolverGoesBackToIndex()
        Dim html = Client.GetStringAsync(Url).Result
        Dim field = Function(name As String) Regex.Match(html, $"id=""{name}"" value=""([^""]*)""").Groups(1).Value
        ' The postback copies view state and event validation from the GET, and sends Button1 as
        ' Volver to raise its click.
        Dim form As New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"__VIEWSTATE", field("__VIEWSTATE")}, {"__EVENTVALIDATION", field("__EVENTVALIDATION")}, {"Button1", "Volver"}})
        Dim answer = Client.PostAsync(Url, form).Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.Equal("/Index.aspx", answer.Headers.Location.OriginalString)
    End Sub

End Class
