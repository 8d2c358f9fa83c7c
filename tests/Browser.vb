Imports System.Net
Imports System.Net.Http

''' <summary>Uses the started site as a browser does: a session cookie, and the form's fields posted back.</summary>
Public Class Browser
    ''' <summary>
    ''' The handler's cookie container keeps the session cookie, so a SignIn holds for every later
    ''' Open and Post on this instance.
    ''' </summary>
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    ''' <summary>
    ''' Html is the last page fetched; Post reads its inputs and IpNumbers its cells.
    ''' </summary>
    Public Html As String

    Public Function Open(ByVal url As String) As String
        Html = _client.GetStringAsync(url).Result
        Return Html
    End Function

    Public Function SignIn() As String
        ' HttpClient follows the sign-in redirect to the decoded ReturnUrl, so the search page's
        ' HTML is what comes back.
        Return Open("Login.aspx?UserId=tester&ReturnUrl=%2fIPBillingSearch.aspx")
    End Function

    ''' <summary>Posts the form back as if target was clicked, with the "name=value" fields changed.</summary>
    Public Function Post(ByVal target As String, ByVal argument As String, ByVal ParamArray fields() As String) As String
        ' The event fields go in first, and the ContainsKey check keeps any page input of the same
        ' name from replacing them.
        Dim form As New Dictionary(Of String, String) From {{"__EVENTTARGET", target}, {"__EVENTARGUMENT", argument}}
        For Each input As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim name As String = Attribute(input.Value, "name")
            ' Button inputs are left out so that only target reads as clicked; on a repeated name
            ' the first value wins.
            If name <> "" AndAlso Attribute(input.Value, "type") <> "button" AndAlso Not form.ContainsKey(name) Then form(name) = Attribute(input.Value, "value")
        Next
        For Each field As String In fields
            ' The split is at the first "=", so a value may itself hold "="; "name=" empties the
            ' field.
            form(field.Substring(0, field.IndexOf("="c))) = field.Substring(field.IndexOf("="c) + 1)
        Next
        ' It always posts to the search page, whatever page Html came from.
        Html = _client.PostAsync("IPBillingSearch.aspx", New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ''' <summary>The admission numbers listed in grdPatients.</summary>
    Public Function IpNumbers() As String()
        ' Only cells whose whole text is IP followed by digits count.
        Return Regex.Matches(Html, "<td>(IP\d+)</td>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        ' Only double-quoted attributes preceded by a space match; a missing attribute gives "".
        Return WebUtility.HtmlDecode(Regex.Match(tag, " " & name & "=""([^""]*)""").Groups(1).Value)
    End Function
End Class
