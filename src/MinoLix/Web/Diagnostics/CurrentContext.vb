Namespace MinoLix.Web.Diagnostics
    Public Class CurrentContext
        ' Writes to the ASP.NET trace of the current request, under the class name.
        Public Shared Sub AddTraceInfo(ByVal className As String, ByVal methodName As String, ByVal info As String)
            System.Web.HttpContext.Current.Trace.Write(className, methodName & " " & info)
        End Sub
    End Class
End Namespace
