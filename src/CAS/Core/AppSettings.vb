Imports System.IO

Namespace Cylaza.Mediware.CAS.Core

    Public Class AppSettings

        Private Shared ReadOnly _logLock As New Object

        ''' <summary>
        ''' Appends the message, with the exception when there is one, to ErrorLog.txt in the site's
        ''' folder.
        ''' </summary>
        Public Sub SaveTextToFile(ByVal message As String, Optional ByVal ex As Exception = Nothing, Optional ByVal moduleName As String = "", Optional ByVal user As String = "")
            Dim text As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & moduleName & " " & user & " " & message & Environment.NewLine
            If ex IsNot Nothing Then
                text &= ex.ToString() & Environment.NewLine
            End If
            SyncLock _logLock
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ErrorLog.txt"), text)
            End SyncLock
        End Sub

    End Class

End Namespace
