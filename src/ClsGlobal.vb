Namespace Velrarel_Web.ClsGlobal
    Public Class GenFunction
        ' Sends a visitor with no signed-in user to the hospital system's sign-in page, which
        ' brings them back to the requested URL, and ends the request.
        Public Sub CheckSession()
            Dim Context As HttpContext = HttpContext.Current
            If Context.Session("UserID") Is Nothing Then
                Context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(Context.Request.RawUrl), True)
            End If
        End Sub

        ' Appends one dated entry to the site's log file, App_Data/ErrorLog.txt.
        Public Sub AddToLogFile(ByVal Message As String, ByVal ex As Exception, ByVal UserID As String, ByVal PageName As String)
            Dim LogFile As String = HttpContext.Current.Server.MapPath("~/App_Data/ErrorLog.txt")
            Directory.CreateDirectory(Path.GetDirectoryName(LogFile))
            File.AppendAllText(LogFile, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Message & " User: " & UserID & " Page: " & PageName &
                               Environment.NewLine & Convert.ToString(ex) & Environment.NewLine)
        End Sub
    End Class
End Namespace
