' Drives the pages as a browser does: keeps the session cookie, follows redirects, and posts a
' page's form back with the values that its enabled controls hold.
Public Class Browser

    ''' <summary>
    ''' One container is reused by every request, so a session cookie set by any response is sent
    ''' with every later one.
    ''' </summary>
    Private ReadOnly cookies As New CookieContainer
    Public Url As String
    Public Html As String
    Public Form As NameValueCollection

    Public Sub Open(strPath As String, Optional strBody As String = Nothing)
        Dim request As HttpWebRequest = WebRequest.Create("http://127.0.0.1:8080" & strPath)
        request.CookieContainer = cookies
        If strBody IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using writer As New IO.StreamWriter(request.GetRequestStream())
                writer.Write(strBody)
            End Using
        End If
        Dim response As WebResponse
        Try
            ' A failing status that still comes with a response, such as an error page, is read
            ' like any other page rather than thrown.
            response = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response = ex.Response
        End Try
        ' This is the address after any redirects, so Click posts back to the page actually shown.
        Url = response.ResponseUri.PathAndQuery
        Using reader As New IO.StreamReader(response.GetResponseStream())
            Html = reader.ReadToEnd()
        End Using
        ' The form is rebuilt from each new page, which drops any values set on the previous one.
        Form = New NameValueCollection
        For Each m As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim strType As String = Attribute(m.Value, "type")
            ' Disabled inputs, submit and image buttons, and unchecked radio buttons are left out.
            If Not m.Value.Contains("disabled=") AndAlso strType <> "submit" AndAlso strType <> "image" AndAlso (strType <> "radio" OrElse m.Value.Contains("checked=")) Then
                Form.Add(Attribute(m.Value, "name"), Attribute(m.Value, "value"))
            End If
        Next
        ' The lazy match keeps each list separate, and the name comes from its opening tag.
        For Each m As Match In Regex.Matches(Html, "(<select [^>]*>).*?</select>", RegexOptions.Singleline)
            If m.Groups(1).Value.Contains("disabled=") Then Continue For
            ' A list with several selected options adds one value per option under the same name.
            For Each o As Match In Regex.Matches(m.Value, "<option [^>]*selected=[^>]*>")
                Form.Add(Attribute(m.Groups(1).Value, "name"), Attribute(o.Value, "value"))
            Next
        Next
    End Sub

    ' Posts the form back as a click on the named control, or its script, would.
    Public Sub Click(strControl As String)
        Form("__EVENTTARGET") = strControl
        ' A name with several values is sent as several pairs.
        Open(Url, String.Join("&", From key In Form.AllKeys From value In Form.GetValues(key) Select WebUtility.UrlEncode(key) & "=" & WebUtility.UrlEncode(value)))
    End Sub

    Public Function Items(strList As String) As List(Of String)
        ' This only finds a list whose name attribute comes straight after the tag name.
        Dim strOptions As String = Regex.Match(Html, "<select name=""" & strList & """.*?</select>", RegexOptions.Singleline).Value
        Return (From o As Match In Regex.Matches(strOptions, "<option[^>]*>(.*?)</option>", RegexOptions.Singleline) Select WebUtility.HtmlDecode(o.Groups(1).Value.Trim())).ToList()
    End Function

    Public Sub SelectItems(strList As String, ParamArray arrTexts() As String)
        Form.Remove(strList)
        For Each strText As String In arrTexts
            ' This posts the option's position, not its text. For example, with options A, B, C,
            ' choosing C posts 2, and text that is not found posts -1.
            Form.Add(strList, Items(strList).IndexOf(strText).ToString)
        Next
    End Sub

    Public Function Attribute(strTag As String, strName As String) As String
        ' Only double-quoted attributes are read, and an absent attribute gives an empty string.
        Return WebUtility.HtmlDecode(Regex.Match(strTag, "\b" & strName & "=""([^""]*)""").Groups(1).Value)
    End Function

    Public Function Tag(strId As String) As String
        Return Regex.Match(Html, "<[^>]* id=""" & strId & """[^>]*>").Value
    End Function

End Class

Public Module Database

    ''' <summary>
    ''' Each call opens its own connection and loads every row before closing it.
    ''' </summary>
    Public Function Query(strSQL As String) As DataTable
        Dim dt As New DataTable
        Using conn As New Npgsql.NpgsqlConnection("Host=127.0.0.1;Database=security;Username=security;Password=security")
            conn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, conn)
                dt.Load(cmd.ExecuteReader())
            End Using
        End Using
        Return dt
    End Function

End Module
