Imports System.Net
Imports System.Web
Imports Npgsql

''' <summary>
''' A user of the running site (start.sh): signs in through the stand-in, opens the Discharge Entry
''' page and posts its form back the way the page's buttons do, keeping every field the page sent.
''' </summary>
Public Class SiteClient

    Public Const Base As String = "http://127.0.0.1:8080"
    Private ReadOnly _http As HttpClient
    Private _action As String

    ''' <summary>The last page the site answered with.</summary>
    Public Property Page As String

    Public Sub New(ByVal user As String, Optional ByVal query As String = "")
        _http = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
        Open("/SignIn.ashx?user=" & user & If(query = "", "", "&" & query))
    End Sub

    Public Function Open(ByVal path As String) As String
        Return Receive(_http.GetAsync(Base & path).Result)
    End Function

    ''' <summary>Posts the form back with __EVENTTARGET set to the control, the given fields changed.</summary>
    Public Function PostBack(ByVal target As String, ParamArray ByVal changes() As String) As String
        Dim form As Dictionary(Of String, String) = Fields()
        For i As Integer = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        Return Send(form, target, "")
    End Function

    ''' <summary>Posts back a click on the tree node whose text starts with the given text.</summary>
    Public Function SelectNode(ByVal text As String) As String
        Dim node As Match = Regex.Match(Page, "__doPostBack\(&#39;tvwDischarge&#39;,&#39;([^&]*)&#39;\)"">" & Regex.Escape(text))
        Assert.True(node.Success, "no tree node " & text)
        Return Send(Fields(), "tvwDischarge", node.Groups(1).Value)
    End Function

    Private Function Send(ByVal form As Dictionary(Of String, String), ByVal target As String, ByVal argument As String) As String
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        Return Receive(_http.PostAsync(Base & _action, New FormUrlEncodedContent(form)).Result)
    End Function

    Private Function Receive(ByVal response As HttpResponseMessage) As String
        _action = response.RequestMessage.RequestUri.PathAndQuery
        Page = response.Content.ReadAsStringAsync().Result
        Return Page
    End Function

    ''' <summary>Where the last answer came from, after redirects.</summary>
    Public ReadOnly Property Location As String
        Get
            Return _action
        End Get
    End Property

    ''' <summary>The fields the browser would post: inputs but buttons, and each list's selected value.</summary>
    Public Function Fields() As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Page, "<input([^>]*)>")
            Dim name As String = Attribute(input.Groups(1).Value, "name")
            Dim type As String = Attribute(input.Groups(1).Value, "type")
            If name Is Nothing OrElse type = "submit" OrElse type = "button" Then Continue For
            form(name) = If(Attribute(input.Groups(1).Value, "value"), "")
        Next
        For Each list As Match In Regex.Matches(Page, "<select name=""([^""]*)""(.*?)</select>", RegexOptions.Singleline)
            Dim selected As Match = Regex.Match(list.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            form(list.Groups(1).Value) = If(selected.Success, selected.Groups(1).Value, Regex.Match(list.Groups(2).Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        Return form
    End Function

    ''' <summary>The value of the input with that id, Nothing when the page has none.</summary>
    Public Function Value(ByVal id As String) As String
        Dim input As Match = Regex.Match(Page, "<input[^>]*id=""" & id & """[^>]*>")
        Return If(input.Success, If(Attribute(input.Value, "value"), ""), Nothing)
    End Function

    ''' <summary>Whether the control with that id is rendered disabled (Mono marks a list with the class aspNetDisabled).</summary>
    Public Function IsDisabled(ByVal id As String) As Boolean
        Dim tag As Match = Regex.Match(Page, "<(input|select)[^>]*id=""" & id & """[^>]*>")
        Return tag.Value.Contains("disabled=""disabled""") OrElse tag.Value.Contains("class=""aspNetDisabled""")
    End Function

    Public Function SelectedStatus() As String
        Return Fields()("DdlStatus")
    End Function

    ''' <summary>The messages the page's scripts show, as "Kind: text".</summary>
    Public Function Messages() As List(Of String)
        Return (From m As Match In Regex.Matches(Page, "ShowError\('(\w+)','\s*([^']*)'\)") Select m.Groups(1).Value & ": " & m.Groups(2).Value).ToList()
    End Function

    ''' <summary>The texts of the tree nodes right under the node with that element id, in order.</summary>
    Public Function NodesUnder(ByVal nodeId As String) As List(Of String)
        Return (From m As Match In Regex.Matches(Page, "id=""" & nodeId & "_\d+_txt""[^>]*>([^<]*)<") Select HttpUtility.HtmlDecode(m.Groups(1).Value)).ToList()
    End Function

    ''' <summary>The text of the request details panel, tags taken out.</summary>
    Public Function Details() As String
        Dim panel As Match = Regex.Match(Page, "<div id=""ptVisit"".*?</table>", RegexOptions.Singleline)
        Return Regex.Replace(Regex.Replace(panel.Value, "<[^>]+>", " "), "\s+", " ")
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Dim found As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(found.Success, HttpUtility.HtmlDecode(found.Groups(1).Value), Nothing)
    End Function

    ''' <summary>The first column of the first row of a query on the site's database, as text; values are @p1, @p2, ...</summary>
    Public Shared Function Scalar(ByVal sql As String, ParamArray ByVal values() As Object) As String
        Using connection As New NpgsqlConnection("Host=127.0.0.1;Database=discharge;Username=discharge;Password=discharge")
            connection.Open()
            Using command As New NpgsqlCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("p" & (i + 1), values(i))
                Next
                Return Convert.ToString(command.ExecuteScalar())
            End Using
        End Using
    End Function

End Class
