''' <summary>
''' Tests the tray's list handling as outlet T1: btnLoadSumm postbacks with a priority letter in
''' hdnFilter, the refresh button, and the edit image in a row. They expect H to list only the high
''' rows while the counts stay those of the whole range, another letter to list all rows, a letter
''' with no matching rows to warn and still list all, and a from date that does not parse to give a
''' warning.
''' </summary>
Public Class FilterTests
    Private Const Tray As String = "Indent/StoreRequisition.aspx?Type="
    Private Const Ctl As String = "ctl00$DoctorContentPlaceHolder$"

    Private Shared Function Filter(ByVal site As Site, ByVal type As String, ByVal letter As String) As String
        Return site.PostBack(Tray & type, site.GetPage(Tray & type), Ctl & "btnLoadSumm", New Dictionary(Of String, String) From {{Ctl & "hdnFilter", letter}})
    End Function

    <Fact>
    Public Sub PriorityFilterListsThatPriorityOrWarnsAndListsAll()
        Dim site As New Site("T1")
        Dim html = Filter(site, "ST", "H")
        Assert.Contains("High2", html)
        Assert.Contains("High7", html)
        Assert.DoesNotContain("Low0", html)
        Assert.Equal("2", Site.Text(html, "ctl00_DoctorContentPlaceHolder_divHigReq"))
        Assert.Equal("3", Site.Text(html, "ctl00_DoctorContentPlaceHolder_divtotReq"))
        Assert.Contains("Low0", Filter(site, "ST", "A"))
        html = Filter(site, "PH", "L")
        Assert.Contains("No data found for search criteria", html)
        Assert.Contains("Pharm1", html)
        Assert.Matches(">\s*Pharmacy\s*</label>", html)
    End Sub

    <Fact>
    Public Sub RefreshListsAllAgain()
        Dim site As New Site("T1")
        Dim filtered = Filter(site, "ST", "H")
        Assert.Contains("Low0", site.PostBack(Tray & "ST", filtered, Ctl & "btnRefresh"))
        ' "1/2" does not parse as dd/MM/yyyy, and RunScript appends the ";" that the assertion
        ' includes.
        Dim badDate = site.PostBack(Tray & "ST", filtered, Ctl & "btnRefresh", New Dictionary(Of String, String) From {{Ctl & "txtFromDate", "1/2"}})
        Assert.Contains("ShowError('Warning','Error in From date');", badDate)
        Assert.DoesNotContain("High20", badDate)
    End Sub

    <Fact>
    Public Sub EditImagePutsTheRowIntoHdnViewAndClicksBtSave()
        Dim site As New Site("T1")
        Dim html = site.GetPage(Tray & "ST")
        Dim srcSlno = Regex.Match(html, "RptItemDetails\$ctl02\$hdnSrcSlno""[^>]*value=""(\d+)""").Groups(1).Value
        ' An image button's click is posted as its name with .x and .y coordinates, so these two
        ' fields alone raise the row's EditRow command.
        Dim edited = site.PostBack(Tray & "ST", html, "", New Dictionary(Of String, String) From {
            {Ctl & "RptItemDetails$ctl02$ListingimgEdit.x", "5"}, {Ctl & "RptItemDetails$ctl02$ListingimgEdit.y", "5"}})
        Assert.Matches("name=""" & Regex.Escape(Ctl) & "hdnView""[^>]*value=""" & srcSlno & """", edited)
        Assert.Contains("$('#ctl00_DoctorContentPlaceHolder_btSave').trigger('click');", edited)
    End Sub
End Class
