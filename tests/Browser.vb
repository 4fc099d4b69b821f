Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions

' A client of the screen that keeps its session cookie and posts the page back as a browser does:
' every form field the page rendered, with __EVENTTARGET naming the control that posts back.
Public Class Browser
    ''' <summary>
    ''' Each Browser owns its own client and cookie container, so the session cookie carries from
    ''' Open through every PostBack. Redirect replies are returned as they are, not followed.
    ''' </summary>
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False})
    Private ReadOnly _url As String

    Public Sub New(site As Site)
        _url = site.Url
    End Sub

    Public Property Html As String
    Public Property Response As HttpResponseMessage

    ''' <summary>
    ''' Open must run before any PostBack, because PostBack builds its form from the Html that Open
    ''' stores.
    ''' </summary>
    Public Function Open() As String
        Return Receive(_client.GetAsync(_url).Result)
    End Function

    ' changes: field name, value, field name, value...
    Public Function PostBack(target As String, ParamArray changes As String()) As String
        ' The changes overwrite values taken from the last page received. An odd count of changes
        ' fails on the missing value.
        Dim fields As Dictionary(Of String, String) = FormFields()
        For i As Integer = 0 To changes.Length - 1 Step 2
            fields(changes(i)) = changes(i + 1)
        Next
        ' The target is set after the changes are applied, so it wins even if a change names
        ' __EVENTTARGET.
        fields("__EVENTTARGET") = target
        ' The dictionary sends each field name once, with its name and value URL-encoded.
        Dim body As String = String.Join("&", fields.Select(Function(field) WebUtility.UrlEncode(field.Key) & "=" & WebUtility.UrlEncode(field.Value)))
        Return Receive(_client.PostAsync(_url, New StringContent(body, Encoding.UTF8, "application/x-www-form-urlencoded")).Result)
    End Function

    ''' <summary>
    ''' Both the response and its body are kept, so tests can inspect status and headers and the
    ''' next PostBack can read the form.
    ''' </summary>
    Private Function Receive(message As HttpResponseMessage) As String
        Response = message
        Html = message.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Private Function FormFields() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        ' Inputs without a type count as text. Unnamed and image inputs are skipped, and so are
        ' unchecked radios and checkboxes, as a browser does. A missing value is sent as empty,
        ' and a later input with the same name replaces an earlier one.
        For Each input As Match In Regex.Matches(Html, "<input ([^>]*)>")
            Dim attributes As Dictionary(Of String, String) = ReadAttributes(input.Groups(1).Value)
            Dim type As String = If(attributes.ContainsKey("type"), attributes("type"), "text")
            If Not attributes.ContainsKey("name") OrElse type = "image" Then Continue For
            If (type = "radio" OrElse type = "checkbox") AndAlso Not attributes.ContainsKey("checked") Then Continue For
            fields(attributes("name")) = If(attributes.ContainsKey("value"), attributes("value"), "")
        Next
        ' A select that is not disabled sends its first selected option, or else its first option.
        ' A select with no options sends nothing. The select needs a name and the chosen option
        ' needs a value attribute, or the lookup throws.
        For Each selectElement As Match In Regex.Matches(Html, "<select ([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim attributes As Dictionary(Of String, String) = ReadAttributes(selectElement.Groups(1).Value)
            If attributes.ContainsKey("disabled") Then Continue For
            Dim options As List(Of Dictionary(Of String, String)) = Regex.Matches(selectElement.Groups(2).Value, "<option([^>]*)>").Cast(Of Match)().Select(Function(o) ReadAttributes(o.Groups(1).Value)).ToList()
            Dim chosen As Dictionary(Of String, String) = If(options.FirstOrDefault(Function(o) o.ContainsKey("selected")), options.FirstOrDefault())
            If chosen IsNot Nothing Then fields(attributes("name")) = chosen("value")
        Next
        Return fields
    End Function

    Private Shared Function ReadAttributes(text As String) As Dictionary(Of String, String)
        ' Only attributes written as name="value" are read, so a bare checked or disabled with no
        ' value goes unseen. Names are lowercased, the first of any duplicates is kept, and values
        ' are HTML-decoded.
        Return Regex.Matches(text, "([\w-]+)=""([^""]*)""").Cast(Of Match)().GroupBy(Function(m) m.Groups(1).Value.ToLower()).ToDictionary(Function(g) g.Key, Function(g) WebUtility.HtmlDecode(g.First().Groups(2).Value))
    End Function

    ' The shown texts of a select's options.
    Public Function Options(name As String) As List(Of String)
        ' The name must be the first attribute after "<select ". If nothing matches, the empty
        ' group yields an empty list.
        Dim selectElement As Match = Regex.Match(Html, "<select name=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        Return Regex.Matches(selectElement.Groups(1).Value, "<option[^>]*>([^<]*)</option>").Cast(Of Match)().Select(Function(o) WebUtility.HtmlDecode(o.Groups(1).Value)).ToList()
    End Function

    ' The opening tag of the element with that name.
    Public Function Tag(name As String) As String
        ' Returns an empty string when no element has that name.
        Return Regex.Match(Html, "<\w+ [^>]*name=""" & Regex.Escape(name) & """[^>]*>").Value
    End Function

    ' The shown text of each cell of each data row of the grid.
    Public Function GridRows() As List(Of String())
        ' Rows are found by their RadGrid1_Item id. For each cell, tags are removed, entities
        ' decoded, and runs of whitespace collapsed and trimmed.
        Return Regex.Matches(Html, "<tr id=""RadGrid1_Item\d+"">(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match)().Select(
            Function(row) Regex.Matches(row.Groups(1).Value, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match)().Select(
                Function(cell) Regex.Replace(WebUtility.HtmlDecode(Regex.Replace(cell.Groups(1).Value, "<[^>]+>", "")), "\s+", " ").Trim()).ToArray()).ToList()
    End Function

    ' The column of the grid's rows, 0 the date, 7 the activity, 9 the description.
    Public Function GridColumn(index As Integer) As List(Of String)
        ' Throws if any row has fewer cells than the index needs.
        Return GridRows().Select(Function(cells) cells(index)).ToList()
    End Function
End Class
