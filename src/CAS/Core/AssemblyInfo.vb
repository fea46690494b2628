Imports System.Reflection

Namespace Cylaza.Mediware.CAS.Core

    Public Class AssemblyInfo

        ''' <summary>The version of App.dll, as the audit log records it.</summary>
        Public Shared ReadOnly Property GetVersionNumber As String
            Get
                Return GetType(AssemblyInfo).Assembly.GetName().Version.ToString()
            End Get
        End Property

    End Class

End Namespace
