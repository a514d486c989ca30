' Lists pending requisitions for a date range from IndentBLL.GetStoreReqPendingList into the
' RptItemDetails repeater. The query Type value picks the kind and the header text ("Store" for
' "ST", otherwise "Pharmacy"), and the session supplies the user, HO and outlet codes. Page_Load
' fills a default range and binds once on the first request. The search, summary and refresh
' buttons then rebind from the dd/MM/yyyy text in txtFromDate and txtToDate. Low, High and total
' counts are written only by LoadStoreReqPendingList. The repeater's EditRow command passes the
' row's argument to client script through hdnView and clicks btSave.
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Configuration
Imports System.Globalization

Public Class Indent_StoreRequistion
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared helper for the session check, client script registration, dd/MM/yyyy parsing and
    ''' error logging in every handler below.
    ''' </summary>
    Private _genFun As New GenFunction
    Public Dur As String
    Public Durinmin As String
    Private StrType As String
    ''' <summary>
    ''' Look-back day count read from configuration in Page_Load; it stays zero on postbacks because
    ''' the range is then kept in the text boxes.
    ''' </summary>
    Private iBackDays As Integer = 0
    Protected WithEvents divLoadMessage As System.Web.UI.UpdateProgress
    Protected WithEvents hdnIndentOucode As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnView As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnRefresh As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents hidPageType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidReqType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnFilter As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnLoadSumm As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents hidserdocode As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Span1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtFromDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Span2 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtToDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents ImgPendingSearch As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DivMainCont As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents RptItemDetails As System.Web.UI.WebControls.Repeater
    Protected WithEvents DivPendingRequest As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divHigReq As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divLowReq As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divtotReq As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btSave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents IpStatusbar As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents RdpendingAll As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents RdpendingOp As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents RdpendingInhouse As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents RdPendingIp As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents radpendingHp As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents HPCount As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents radpendinvvip As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents VVIPCount As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents radpendingvip As System.Web.UI.HtmlControls.HtmlInputRadioButton
    Protected WithEvents VIPCount As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PendingStatusBar As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btnFilter As System.Web.UI.WebControls.Button
    Protected WithEvents hidPatNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidPkCode As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidTabParam As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btniP As System.Web.UI.WebControls.Button
    Protected WithEvents UpdatePanel1 As System.Web.UI.UpdatePanel

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        _genFun.CheckSession()
        ' Copied on every request so client script can read the requisition type and outlet code.
        hidReqType.Value = Request.QueryString("Type")
        
        hdnIndentOucode.Value = CType(Session("IndentOutletCode"), String)
        

        If Not IsPostBack Then

            ' The default range ends today. With INDENT_APPROVAL_LIST_DAYS set to "7", it starts
            ' seven days earlier.
            txtToDate.Value = DateTime.Now.Date.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            ' A missing setting, or one not above zero, falls back to a one-day range starting
            ' yesterday.
            If Not IsNothing(ConfigurationManager.AppSettings("INDENT_APPROVAL_LIST_DAYS")) AndAlso ConfigurationManager.AppSettings("INDENT_APPROVAL_LIST_DAYS") > 0 Then
                iBackDays = Val(ConfigurationManager.AppSettings("INDENT_APPROVAL_LIST_DAYS"))
                txtFromDate.Value = DateTime.Now.Date.AddDays(-iBackDays).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            Else
                txtFromDate.Value = DateTime.Now.Date.AddDays(-1).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            End If

            ' Loaded on the first request only: a postback keeps the repeater's rows, so that the
            ' edit image raises "EditRow", and each button handler binds the list itself.
            LoadStoreReqPendingList(Request.QueryString("Type"))
        End If


        ' Runs on first loads and postbacks alike, after any binding above.
        _genFun.RunScript(Me, "DrawPicker();", False)
    End Sub

    ''' <summary>
    ''' Rebinds the repeater for one type. sFilter "L" or "H" limits the rows to one priority, and
    ''' any other value shows all rows. Unlike ImgPendingSearch, it does not check that From is not
    ''' after To.
    ''' </summary>
    Private Sub LoadStoreReqPendingList(ByVal StrType As String, Optional ByVal sFilter As String = "")
        Try

            Dim dtTemp As New DataTable
            Dim strSort As String = ""
            Dim strFrDate, strToDate As Date

            If _genFun.ConvertToDate(txtFromDate.Value, strFrDate, "dd/MM/yyyy") = False Then

                _genFun.RunScript(Me, "ShowError('Warning','Error in From date')", False)
                Exit Sub
            End If

            If _genFun.ConvertToDate(txtToDate.Value, strToDate, "dd/MM/yyyy") = False Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in To date')", False)
                Exit Sub
            End If

            ' A date that does not parse has returned above and left the list as it was.
            ' The list is queried only when a type is given and the session holds an outlet code.
            ' Otherwise dtTemp stays empty and an empty repeater is bound.
            If (StrType <> "") And Len(Session("IndentOutletCode")) > 0 Then
                dtTemp = New IndentBLL().GetStoreReqPendingList(StrType, Session("UserCode").ToString().Trim(), Session("HoCode").ToString().Trim(), Session("IndentOutletCode").ToString().Trim(), strFrDate, strToDate, "")
            End If

            If dtTemp.Rows.Count > 0 Then

                ' Counts use exact priority text. For example, 5 rows with 2 'Low', 1 'High' and 2
                ' other values show Low 2, High 1 and total 5. These divs are written only when
                ' rows exist.
                divLowReq.InnerText = dtTemp.Select("SRD_PRIORITY='Low'").Count
                divHigReq.InnerText = dtTemp.Select("SRD_PRIORITY='High'").Count
                divtotReq.InnerText = dtTemp.Rows.Count
                If sFilter.Length > 0 Then

                    Select Case sFilter

                        Case "L"
                            ' When the chosen priority has no rows, the warning is shown and all
                            ' rows are bound instead, so the list never goes blank because of the
                            ' filter alone.
                            If dtTemp.Select("SRD_PRIORITY='Low'").Count = 0 Then
                                _genFun.RunScript(Me, "ShowError('Warning','No data found for search criteria');", False)

                                ' Select returns a DataRow array, and with strSort empty the rows
                                ' keep the table's order.
                                RptItemDetails.DataSource = dtTemp.Select("", strSort)
                                RptItemDetails.DataBind()
                            Else
                                RptItemDetails.DataSource = dtTemp.Select("SRD_PRIORITY='Low'", strSort)
                                RptItemDetails.DataBind()
                            End If
                        Case "H"
                            If dtTemp.Select("SRD_PRIORITY='High'").Count = 0 Then
                                _genFun.RunScript(Me, "ShowError('Warning','No data found for search criteria');", False)
                                RptItemDetails.DataSource = dtTemp.Select("", strSort)
                                RptItemDetails.DataBind()
                            Else
                                RptItemDetails.DataSource = dtTemp.Select("SRD_PRIORITY='High'", strSort)
                                RptItemDetails.DataBind()
                            End If
                            RptItemDetails.DataBind()

                        ' Any filter text other than "L" or "H" binds every row.
                        Case Else
                            RptItemDetails.DataSource = dtTemp.Select("", strSort)
                            RptItemDetails.DataBind()
                    End Select

                Else

                    ' With no filter the table itself is bound, in the order the query returned.
                    RptItemDetails.DataSource = dtTemp
                    RptItemDetails.DataBind()
                End If
                If Request.QueryString("Type") = "ST" Then
                    CType(RptItemDetails.Controls(0).Controls(0).FindControl("lblHead"), System.Web.UI.HtmlControls.HtmlGenericControl).InnerText = "Store"

                Else
                    CType(RptItemDetails.Controls(0).Controls(0).FindControl("lblHead"), System.Web.UI.HtmlControls.HtmlGenericControl).InnerText = "Pharmacy"
                End If
            Else
                ' An empty table is still bound so the repeater renders its header with no rows.
                RptItemDetails.DataSource = dtTemp
                RptItemDetails.DataBind()


            End If
            ' The header label is looked up inside the repeater's first item, so a header template
            ' holding lblHead must exist. If the lookup fails, the exception is logged by the
            ' Catch below.
            If Request.QueryString("Type") = "ST" Then
                CType(RptItemDetails.Controls(0).Controls(0).FindControl("lblHead"), System.Web.UI.HtmlControls.HtmlGenericControl).InnerText = "Store"

            Else
                CType(RptItemDetails.Controls(0).Controls(0).FindControl("lblHead"), System.Web.UI.HtmlControls.HtmlGenericControl).InnerText = "Pharmacy"

            End If

        Catch ex As Exception
            ' Errors are logged with the method name and raw URL and are not rethrown, so the user
            ' gets no message and the page renders as it was.
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , " + "Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub

    ''' <summary>
    ''' A shared page method that client script can call without a page instance; it returns
    ''' PatientBLL's conversion of the trimmed patient number.
    ''' </summary>
    <Web.Services.WebMethod()> _
   Public Shared Function PatientNoConvert(ByVal Ptno As String) As String
        Return New PatientBLL().PatientNumberConvert(Ptno.Trim())
    End Function

    ''' <summary>
    ''' Searches with the typed range. Each check shows a warning, focuses the field, runs
    ''' AdjustResolution and stops at the first failure.
    ''' </summary>
    Protected Sub ImgPendingSearch_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles ImgPendingSearch.ServerClick
        Dim dtTemp As New DataTable
        Dim strSort, sReqTyp As String

        Dim strFrDate, strToDate As Date

        Try
            ' Empty fields get their own message before parsing is tried.
            If txtFromDate.Value = "" Then

                _genFun.RunScript(Me, "ShowError('Warning','Please enter From date')", False)
                txtFromDate.Focus()
                _genFun.RunScript(Me, "AdjustResolution();", False)
                Exit Sub
            End If

            If txtToDate.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning',' Please enter To date')", False)
                txtToDate.Focus()
                _genFun.RunScript(Me, "AdjustResolution();", False)
                Exit Sub
            End If

            If _genFun.ConvertToDate(txtFromDate.Value, strFrDate, "dd/MM/yyyy") = False Then

                _genFun.RunScript(Me, "ShowError('Warning','Error in From date')", False)
                txtFromDate.Focus()
                _genFun.RunScript(Me, "AdjustResolution();", False)
                Exit Sub
            End If

            If _genFun.ConvertToDate(txtToDate.Value, strToDate, "dd/MM/yyyy") = False Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in To date')", False)
                txtToDate.Focus()
                _genFun.RunScript(Me, "AdjustResolution();", False)
                Exit Sub
            End If
            ' DateDiff counts whole days from From to To. Equal dates give 0 and pass, while From
            ' one day after To gives -1 and is rejected.
            If DateDiff(DateInterval.Day, strFrDate, strToDate) < 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','From date cannot be greater than To date')", False)
                txtFromDate.Focus()
                _genFun.RunScript(Me, "AdjustResolution();", False)
                Exit Sub
            End If

            ' The type is read from the query string each time. When it is empty no query runs and
            ' an empty table is bound.
            sReqTyp = Request.QueryString("Type")

            If sReqTyp <> "" Then

                ' No priority filter is passed, and the Low, High and total divs are not rewritten
                ' by this handler.
                dtTemp = New IndentBLL().GetStoreReqPendingList(sReqTyp, Session("UserCode").ToString().Trim(), Session("HoCode").ToString().Trim(), Session("IndentOutletCode").ToString().Trim(), strFrDate, strToDate, "")

                strSort = "SR_NO ASC"
            End If

            ' Both branches bind the same table; only the empty case runs AdjustResolution an
            ' extra time.
            If dtTemp.Rows.Count > 0 Then
                RptItemDetails.DataSource = dtTemp
                RptItemDetails.DataBind()
            Else
                RptItemDetails.DataSource = dtTemp
                RptItemDetails.DataBind()
                _genFun.RunScript(Me, "AdjustResolution();", False)
            End If
            ' As in LoadStoreReqPendingList, the header text depends on the repeater's header
            ' template holding lblHead.
            If Request.QueryString("Type") = "ST" Then
                CType(RptItemDetails.Controls(0).Controls(0).FindControl("lblHead"), System.Web.UI.HtmlControls.HtmlGenericControl).InnerText = "Store"

            Else
                CType(RptItemDetails.Controls(0).Controls(0).FindControl("lblHead"), System.Web.UI.HtmlControls.HtmlGenericControl).InnerText = "Pharmacy"
            End If
           
            _genFun.RunScript(Me, "AdjustResolution();", False)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , " + "Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")

        End Try
    End Sub

    ''' <summary>
    ''' hdnFilter carries the priority choice from the client, such as "L" or "H", into
    ''' LoadStoreReqPendingList.
    ''' </summary>
    Protected Sub btnLoadSumm_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadSumm.ServerClick

        LoadStoreReqPendingList(Request.QueryString("Type"), hdnFilter.Value)
        
    End Sub
   
    ''' <summary>
    ''' Rebinds with no filter, so all rows in the current date range are shown.
    ''' </summary>
    Protected Sub btnRefresh_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.ServerClick
        LoadStoreReqPendingList(Request.QueryString("Type"), "")
     
    End Sub
    Protected Sub RptItemDetails_ItemCommand(ByVal source As Object, ByVal e As RepeaterCommandEventArgs) Handles RptItemDetails.ItemCommand

        ' Only "EditRow" is handled; other command names fall through with no effect.
        Select Case e.CommandName

            Case "EditRow"

                ' The row's command argument is handed to the client through hdnView. The script
                ' then clicks btSave by its rendered client ID.
                hdnView.Value = e.CommandArgument.ToString
                _genFun.RunScript(Me, " $('#" & btSave.ClientID & "').trigger('click');", False)
        End Select

    End Sub

End Class
