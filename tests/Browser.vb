Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>Drives the running site as a browser does: a session cookie, and postbacks that carry
''' the page's hidden fields, the posted fields and the clicked button's name.</summary>
Public Class Browser
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Private url As String
    Public Html As String

    Public Function Open(pageUrl As String) As String
        url = pageUrl
        Html = client.GetStringAsync(url).Result
        Return Html
    End Function

    ''' <param name="fields">name, value, name, value...</param>
    Public Function Post(button As String, ParamArray fields() As String) As HttpResponseMessage
        Dim form As New List(Of KeyValuePair(Of String, String))
        For Each m As Match In Regex.Matches(Html, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            form.Add(KeyValuePair.Create(m.Groups(1).Value, WebUtility.HtmlDecode(m.Groups(2).Value)))
        Next
        For i = 0 To fields.Length - 1 Step 2
            form.Add(KeyValuePair.Create(fields(i), fields(i + 1)))
        Next
        form.Add(KeyValuePair.Create(button, "x"))
        Dim response = client.PostAsync(url, New FormUrlEncodedContent(form)).Result
        Html = response.Content.ReadAsStringAsync().Result
        Return response
    End Function

    ''' <summary>The rows of the table with that id, header first, cells joined by "|".</summary>
    Public Function Table(id As String) As String()
        Dim t = Regex.Match(Html, "id=""" & id & """.*?</table>", RegexOptions.Singleline).Value
        Return Regex.Matches(t, "<tr>(.*?)</tr>", RegexOptions.Singleline).Select(Function(r) String.Join("|", Regex.Matches(r.Groups(1).Value, "<t[hd][^>]*>(.*?)</t[hd]>", RegexOptions.Singleline).Select(Function(c) Regex.Replace(c.Groups(1).Value, "<[^>]*>", "").Trim()))).ToArray()
    End Function

    ''' <summary>The options of the select with that name, joined by ",".</summary>
    Public Function Options(name As String) As String
        Dim s = Regex.Match(Html, "name=""" & Regex.Escape(name) & """.*?</select>", RegexOptions.Singleline).Value
        Return String.Join(",", Regex.Matches(s, "value=""([^""]*)""").Select(Function(m) m.Groups(1).Value))
    End Function
End Class
