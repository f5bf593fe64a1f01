' Implements an ASP.NET HTTP handler that reports itself reusable, so one instance may serve many
' requests.
Imports System.Web

Public Class IISHandler1
    Implements IHttpHandler

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

    End Sub

End Class
