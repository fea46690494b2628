Imports System.Globalization
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>
    ''' Helpers the pages share: client scripts, the error log, dates in a fixed pattern and the
    ''' caller's address.
    ''' </summary>
    Public Class GenFunction

        Private Shared _scriptCount As Integer = 0

        ''' <summary>
        ''' Registers the script with the page's ScriptManager, so it also runs after a partial
        ''' postback. Each call gets its own key. A startup script runs once the form is built; any
        ''' other runs where the form starts.
        ''' </summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal isStartup As Boolean)
            Dim key As String = "RunScript" & Threading.Interlocked.Increment(_scriptCount)
            If isStartup Then
                ScriptManager.RegisterStartupScript(page, page.GetType(), key, script, True)
            Else
                ScriptManager.RegisterClientScriptBlock(page, page.GetType(), key, script, True)
            End If
        End Sub

        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal moduleName As String, ByVal user As String)
            Call New AppSettings().SaveTextToFile(message, ex, moduleName, user)
        End Sub

        ''' <summary>
        ''' Parses text with the given pattern in the invariant culture. On failure the date is left
        ''' as it was and False comes back.
        ''' </summary>
        Public Function ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String) As Boolean
            Dim parsed As Date
            If Date.TryParseExact(If(text, "").Trim(), format, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
                value = parsed
                Return True
            End If
            Return False
        End Function

        Public Function GetDateString(ByVal value As Date, ByVal format As String) As String
            Return value.ToString(format, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The first address a proxy forwarded, else the address of the connection.
        ''' </summary>
        Public Function GetClientIPAddress() As String
            Dim request As HttpRequest = HttpContext.Current.Request
            Dim forwarded As String = request.ServerVariables("HTTP_X_FORWARDED_FOR")
            If Not String.IsNullOrEmpty(forwarded) Then
                Return forwarded.Split(","c)(0).Trim()
            End If
            Return request.UserHostAddress
        End Function

    End Class

End Namespace
