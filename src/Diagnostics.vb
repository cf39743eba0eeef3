Namespace Diagnostics

    Public Module CurrentContext

        ''' <summary>
        ''' Writes an entry to the current request's ASP.NET trace.
        ''' </summary>
        Public Sub AddTraceInfo(ByVal className As String, ByVal methodName As String, ByVal message As String)
            System.Web.HttpContext.Current.Trace.Write(className & "." & methodName, message)
        End Sub

    End Module

End Namespace
