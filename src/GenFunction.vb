Imports System.IO
Imports System.Web.Hosting

Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Writes each failure to one log file that the tests read back, so the message and both
    ''' details must stay on the entry's first line.
    ''' </summary>
    Public Class GenFunction
        ' Appends one entry to App_Data/ErrorLog.txt.
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal detail1 As String, ByVal detail2 As String)
            ' Each call adds two lines: the local time to the second with the message and both
            ' details, then the exception's full text; AppendAllText creates the file if it is
            ' missing.
            File.AppendAllText(HostingEnvironment.MapPath("~/App_Data/ErrorLog.txt"), _
                Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & " " & detail1 & " " & detail2 & Environment.NewLine & _
                ex.ToString() & Environment.NewLine)
        End Sub
    End Class
End Namespace
