''' <summary>
''' Tests that drive the store requisition tray page over HTTP through the Site helper. They check
''' the redirect to sign-in without a session, the default listing per Type with priority counts,
''' the date-range search postback and its validation messages, and the PatientNoConvert page
''' method. Pages are read as raw HTML and matched by visible text or by client IDs built from Ctl.
''' </summary>
Public Class TrayTests
    Private Const Tray As String = "Indent/StoreRequisition.aspx?Type="
    Private Const Ctl As String = "ctl00_DoctorContentPlaceHolder_"

    ''' <summary>
    ''' Returns today minus daysBack as day-first text with the invariant culture, so Day(25) is 25
    ''' days ago regardless of the test machine's culture.
    ''' </summary>
    Private Shared Function Day(ByVal daysBack As Integer) As String
        Return Date.Today.AddDays(-daysBack).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub WithoutSessionGoesToSignIn()
        ' With redirects off, the 302 itself is seen instead of the login page.
        Dim response = New Site(followRedirects:=False).Client.GetAsync(Tray & "ST").Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.StartsWith("/stubs/Login.aspx?ReturnUrl=", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub OpenListsTheLastDaysOfTheTypeWithCounts()
        Dim site As New Site("T1")
        Dim html = site.GetPage(Tray & "ST")
        For Each shown In {"High2", "Low0", "High7"}
            Assert.Contains(shown, html)
        Next
        For Each hidden In {"Low8", "High20", "Pharm1"}
            Assert.DoesNotContain(hidden, html)
        Next
        ' High, low and total counts are read by element ID: 2 + 1 = 3.
        Assert.Equal({"2", "1", "3"}, {Site.Text(html, Ctl & "divHigReq"), Site.Text(html, Ctl & "divLowReq"), Site.Text(html, Ctl & "divtotReq")})
        Assert.Matches(">\s*Store\s*</label>", html)
        html = site.GetPage(Tray & "PH")
        Assert.Contains("Pharm1", html)
        Assert.Matches(">\s*Pharmacy\s*</label>", html)
    End Sub

    <Fact>
    Public Sub SearchListsTheRangeAndRejectsBadDates()
        Dim site As New Site("T1")
        Dim html = site.GetPage(Tray & "ST")
        Dim search = Function(fromDate As String, toDate As String) site.PostBack(Tray & "ST", html, "ctl00$DoctorContentPlaceHolder$ImgPendingSearch",
            New Dictionary(Of String, String) From {{"ctl00$DoctorContentPlaceHolder$txtFromDate", fromDate}, {"ctl00$DoctorContentPlaceHolder$txtToDate", toDate}})
        Dim found = search(Day(25), Day(15))
        Assert.Contains("High20", found)
        ' The trailing "<" stops "High20", which shares the prefix, from matching.
        Assert.DoesNotContain("High2<", found)
        Assert.Contains("From date cannot be greater than To date", search(Day(1), Day(2)))
        Assert.Contains("Please enter From date", search("", Day(2)))
        ' 31/02 is well formed but no real date.
        Assert.Contains("Error in To date", search(Day(2), "31/02/2026"))
    End Sub

    <Fact>
    Public Sub PatientNoConvertPadsDigitsAndKeepsTheRest()
        Dim convert = Function(ptno As String) New Site().Client.PostAsync("Indent/StoreRequisition.aspx/PatientNoConvert",
            New StringContent("{""Ptno"":""" & ptno & """}", Text.Encoding.UTF8, "application/json")).Result.Content.ReadAsStringAsync().Result
        ' The page-method result is wrapped in "d": "123" becomes "MRD00000123", while text with
        ' letters is only trimmed.
        Assert.Equal("{""d"":""MRD00000123""}", convert("123"))
        Assert.Equal("{""d"":""MRD12AB""}", convert(" MRD12AB "))
    End Sub
End Class
