' STAND-IN for the Death Entry screen (not part of this project): see the class comment below.
Imports System.Web

''' <summary>
''' STAND-IN for the Death Entry screen (~/IP/Deathentry.aspx), another screen of the hospital system
''' that is not part of this project. Discharge Entry sends the browser here when the status Expired
''' is chosen and the IP parameters ask for death details at discharge; this page only says so.
''' </summary>
Public Class DeathEntryStandIn
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.ContentType = "text/html"
        context.Response.Write("<!DOCTYPE html><html><head><title>Death Entry</title></head><body>" &
                               "<h1>Death Entry</h1><p>Stand-in: the Death Entry screen is not part of this project.</p></body></html>")
    End Sub

End Class
