''' <summary>
''' Checks that a visitor without a session is sent to sign-in with the requested URL, and that a
''' failed load is shown to the user and logged with its path.
''' </summary>
Public Class SessionTests
    <Fact>
    Public Sub NewSessionIsSentToSignInWithItsUrl()
        ' Redirects are not followed, so the 302 itself is checked rather than where it leads.
        Using Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
            Dim Response = Client.GetAsync(PageUrl & "?Call=IPBills&ModuleNo=1").Result
            Assert.Equal(HttpStatusCode.Found, Response.StatusCode)
            Assert.Equal("/Login.aspx?ReturnUrl=" & WebUtility.UrlEncode("/DLInvoiceDetails.aspx?Call=IPBills&ModuleNo=1"),
                         Response.Headers.Location.OriginalString, ignoreCase:=True)
            Assert.DoesNotContain("<table", Response.Content.ReadAsStringAsync().Result)
        End Using
    End Sub

    <Fact>
    Public Sub LoadFailureIsShownAndLogged()
        Dim Query As String = "?Call=OPBills&ModuleNo=" & NewModuleNo() & "&Module=OPC"
        Dim Html As String = GetPage(Query)
        Assert.Contains("ShowError('Error','Failed to load results');", Html)
        Assert.Contains("<div id=""divItemSelection""></div>", Html)
        Dim Log As String = File.ReadAllText(Path.Combine(Root, "src", "App_Data", "ErrorLog.txt"))
        ' The path and query are regex-escaped because they hold '.' and '?'.
        Assert.Matches("Method : GetOPInvoiceDetails .* Exception Path : " & Regex.Escape("/DLInvoiceDetails.aspx" & Query), Log)
    End Sub
End Class
