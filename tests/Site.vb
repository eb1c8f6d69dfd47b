Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' A browser of the site that ./start.sh serves: signs in through the sign-in stand-in, opens the page,
''' and posts its form back as a click on a control would.
''' </summary>
Public Class Site
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(ConfigurationManager.AppSettings("SiteUrl"))}
    Public ReadOnly Query As String
    Public Html As String = ""
    Public Url As String = ""

    Public Sub New(ByVal staffID As Integer, Optional ByVal langID As Integer = 1, Optional ByVal staffRoleID As Integer = 2)
        Query = "LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=1"
        Open("/signin.axd?StaffID=" & staffID & "&ReturnUrl=" & Uri.EscapeDataString(Page("")))
    End Sub

    ''' <summary>The page's address with these query values before the staff's.</summary>
    Public Function Page(ByVal values As String) As String
        Return "/Inventory/ReceiveFromPO_New.aspx?" & values & If(values = "", "", "&") & Query
    End Function

    Public Function Open(ByVal pathAndQuery As String) As String
        Return Read(client.GetAsync(pathAndQuery).Result)
    End Function

    ''' <summary>
    ''' Post the form as a click on target; fields are name, value pairs that replace the form's values
    ''' (a name given twice is posted twice).
    ''' </summary>
    Public Function Click(ByVal target As String, ByVal ParamArray fields() As String) As String
        Dim form As List(Of KeyValuePair(Of String, String)) = FormFields()
        Dim given As New List(Of KeyValuePair(Of String, String))
        For index As Integer = 0 To fields.Length - 1 Step 2
            given.Add(New KeyValuePair(Of String, String)(fields(index), fields(index + 1)))
        Next
        form.RemoveAll(Function(field) field.Key = "__EVENTTARGET" OrElse given.Exists(Function(g) g.Key = field.Key))
        form.AddRange(given)
        form.Add(New KeyValuePair(Of String, String)("__EVENTTARGET", target))
        Return Read(client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
    End Function

    ''' <summary>What a browser posts of the form: inputs, ticked boxes, selects and text areas.</summary>
    Private Function FormFields() As List(Of KeyValuePair(Of String, String))
        Dim form As New List(Of KeyValuePair(Of String, String))
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim type As String = Attribute(input.Value, "type")
            If Attribute(input.Value, "name") <> "" AndAlso Attribute(input.Value, "disabled") = "" AndAlso (type = "hidden" OrElse type = "text" OrElse (type = "checkbox" AndAlso input.Value.Contains("checked"))) Then
                form.Add(New KeyValuePair(Of String, String)(Attribute(input.Value, "name"), Attribute(input.Value, "value")))
            End If
        Next
        For Each list As Match In Regex.Matches(Html, "(<select\b[^>]*>)(.*?)</select>", RegexOptions.Singleline)
            If Attribute(list.Groups(1).Value, "disabled") <> "" Then Continue For
            Dim options As MatchCollection = Regex.Matches(list.Groups(2).Value, "<option\b[^>]*>")
            Dim chosen As Match = options.Cast(Of Match).FirstOrDefault(Function(o) o.Value.Contains("selected"))
            If chosen Is Nothing AndAlso options.Count > 0 Then chosen = options(0)
            If chosen IsNot Nothing Then form.Add(New KeyValuePair(Of String, String)(Attribute(list.Groups(1).Value, "name"), Attribute(chosen.Value, "value")))
        Next
        For Each area As Match In Regex.Matches(Html, "<textarea\b[^>]*name=""([^""]+)""[^>]*>\r?\n?(.*?)</textarea>", RegexOptions.Singleline)
            form.Add(New KeyValuePair(Of String, String)(area.Groups(1).Value, WebUtility.HtmlDecode(area.Groups(2).Value)))
        Next
        Return form
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Dim found As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), "")
    End Function

    Private Function Read(ByVal response As HttpResponseMessage) As String
        Url = response.RequestMessage.RequestUri.PathAndQuery
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ''' <summary>The text of the element with this id.</summary>
    Public Function Text(ByVal id As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function
End Class
