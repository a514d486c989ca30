''' <summary>
''' Tests the requisition screen together with the tray, each through a Site signed in to outlet T2.
''' One test saves a requisition, finds its tray row by the request-by text, reopens it by that
''' row's SrcSlno, saves it as High and checks that the same single row changed. The other test
''' checks that saving without a store warns and adds no row.
''' </summary>
Public Class EntryTests
    Private Const Entry As String = "Indent/StoreRequisitionEntry.aspx?Type=ST"
    Private Const Ctl As String = "ctl00$DoctorContentPlaceHolder$"

    Private Shared Function Save(ByVal site As Site, ByVal url As String, ByVal store As String, ByVal priority As String, ByVal requestBy As String) As String
        ' The page is fetched first so that its form fields are posted back. With an empty target,
        ' the btnSave name and value raise the click as a submit button would.
        Return site.PostBack(url, site.GetPage(url), "", New Dictionary(Of String, String) From {
            {Ctl & "ddlStore", store}, {Ctl & "rblPriority", priority}, {Ctl & "txtRequestBy", requestBy}, {Ctl & "btnSave", "Save"}})
    End Function

    Private Shared Function Row(ByVal tray As String, ByVal requestBy As String) As String
        Return Regex.Match(tray, "<tr (?:(?!</tr>).)*" & requestBy & "(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
    End Function

    <Fact>
    Public Sub SaveAddsToTheTrayAndEditChangesIt()
        Dim site As New Site("T2")
        Assert.Contains("parent.RefreshTray();", Save(site, Entry, "ST02", "Low", "Saved1"))
        Dim row = EntryTests.Row(site.GetPage("Indent/StoreRequisition.aspx?Type=ST"), "Saved1")
        Assert.Contains("<b>Low</b>", row)
        Dim srcSlno = Regex.Match(row, "hdnSrcSlno""[^>]*value=""(\d+)""").Groups(1).Value
        Assert.Contains("Saved1", site.GetPage(Entry & "&SrcSlno=" & srcSlno))
        Save(site, Entry & "&SrcSlno=" & srcSlno, "ST02", "High", "Saved1")
        Dim tray = site.GetPage("Indent/StoreRequisition.aspx?Type=ST")
        Assert.Contains("<b>High</b>", EntryTests.Row(tray, "Saved1"))
        Assert.Single(Regex.Matches(tray, "value=""Saved1"""))
    End Sub

    <Fact>
    Public Sub SaveWithoutStoreWarnsAndSavesNothing()
        Dim site As New Site("T2")
        Dim html = Save(site, Entry, "", "High", "NoStore")
        Assert.Contains("ShowError('Warning','Please select a store')", html)
        Assert.DoesNotContain("NoStore", site.GetPage("Indent/StoreRequisition.aspx?Type=ST"))
    End Sub
End Class
