''' <summary>
''' The requisition screen that the tray opens: a new requisition, or the one in SrcSlno.
''' </summary>
Public Class Indent_StoreRequisitionEntry
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' _genFun is the GenFunction helper that this page uses for the session check, the client
    ''' scripts and the error log.
    ''' </summary>
    Private _genFun As New GenFunction
    Protected WithEvents spnReqNo As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ddlStore As System.Web.UI.WebControls.DropDownList
    Protected WithEvents rblPriority As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtRequestBy As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSave As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' CheckSession runs first, because a request without UserCode is sent to the sign-in page and
    ''' ended there. The store list and the saved values are filled on the first request only, so a
    ''' postback keeps what the user picked and typed.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genFun.CheckSession()
        If Not IsPostBack Then
            ddlStore.DataSource = New IndentBLL().GetStores(Request.QueryString("Type"))
            ddlStore.DataBind()
            ' Val reads the leading number of SrcSlno, so an empty or non-numeric value gives 0
            ' and the screen opens empty for a new requisition.
            If Val(Request.QueryString("SrcSlno")) > 0 Then
                Dim dtReq As DataTable = New IndentBLL().GetStoreRequisition(Val(Request.QueryString("SrcSlno")))
                If dtReq.Rows.Count > 0 Then
                    spnReqNo.InnerText = dtReq.Rows(0)("SR_NO")
                    ' The stores of the query's Type are bound above first, so the saved ST_CODE
                    ' is chosen from that list.
                    ddlStore.SelectedValue = dtReq.Rows(0)("ST_CODE")
                    rblPriority.SelectedValue = dtReq.Rows(0)("SRD_PRIORITY")
                    txtRequestBy.Text = IIf(IsDBNull(dtReq.Rows(0)("SRC_REQUEST")), "", dtReq.Rows(0)("SRC_REQUEST"))
                End If
            End If
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            If ddlStore.SelectedValue = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please select a store')", False)
                Exit Sub
            End If
            ' A SrcSlno of 0 inserts a new requisition, and any other number updates that one. An
            ' exception is only logged, so no warning shows and the tray is not refreshed.
            Call New IndentBLL().SaveStoreRequisition(Val(Request.QueryString("SrcSlno")), ddlStore.SelectedValue, rblPriority.SelectedValue, txtRequestBy.Text.Trim(), Session("UserCode").ToString().Trim(), Session("HoCode").ToString().Trim(), Session("IndentOutletCode").ToString().Trim())
            ' The tray lists its requisitions again and closes this screen.
            _genFun.RunScript(Me, "parent.RefreshTray();", False)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , " + "Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

End Class
