' STAND-IN for the hospital's sign-in (not part of this project): see the class comment below.
Imports System.Web
Imports System.Web.SessionState

''' <summary>
''' STAND-IN for the hospital's sign-in, which is not part of this project. SignIn.ashx?user=CODE looks
''' the user up in the users table, sets Session UserCode, HoCode and UserName as the real sign-in
''' does, and sends the browser on to the Discharge Entry page with the rest of the query string.
''' An unknown user gets 403 and no session.
''' </summary>
Public Class SignInStandIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim user As DataTable = SqlHelper.ExecuteDataTable("select us_code, usc_name, mh_code from users where us_code = @p1", context.Request.QueryString("user"))
        If user.Rows.Count = 0 Then
            context.Response.StatusCode = 403
            context.Response.Write("Unknown user")
            Return
        End If
        context.Session("UserCode") = user.Rows(0)("us_code").ToString()
        context.Session("HoCode") = user.Rows(0)("mh_code").ToString()
        context.Session("UserName") = user.Rows(0)("usc_name").ToString()
        Dim query As Specialized.NameValueCollection = HttpUtility.ParseQueryString(context.Request.Url.Query)
        query.Remove("user")
        context.Response.Redirect("~/IP/DischargeEntry.aspx" & If(query.Count > 0, "?" & query.ToString(), ""), False)
    End Sub

End Class
