''' <summary>
''' Checks the sign-in round trip: with no session, the bill page redirects to sign-in, and posting
''' that form returns to the bill.
''' </summary>
Public Class SessionTests

    <Fact>
    Public Sub OpeningWithoutASessionGoesToSignInAndSigningInComesBackToTheBill()
        Dim site As New Site
        Dim signIn As String = site.Open(Site.InPatientBill)
        Assert.StartsWith("/SignIn.aspx?ReturnUrl=", site.LastUrl)

        ' Fields keeps the hidden ReturnUrl and the default hospital code, so only UserCode needs
        ' setting.
        Dim form As Dictionary(Of String, String) = Site.Fields(signIn)
        form("UserCode") = "U01"
        Dim page As String = site.Post(site.LastUrl, form)
        Assert.StartsWith("/Collection/RefundRequestView.aspx?", site.LastUrl)
        Assert.Contains("Complete Blood Count", page)
    End Sub

End Class
