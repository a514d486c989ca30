''' <summary>
''' The indent module's data: store requisitions in the PostgreSQL database named by the
''' IndentDB connection string.
''' </summary>
Public Class IndentBLL

    ''' <summary>
    ''' The pending requisitions of a type (the store's ST or PH) for an HO and outlet, dated
    ''' from dtFrom to dtTo, both days included. strUserCode and strCondition take no part in
    ''' the query: the tray lists every user's requisitions, and its callers pass no condition.
    ''' </summary>
    Public Function GetStoreReqPendingList(ByVal strType As String, ByVal strUserCode As String, ByVal strHoCode As String, ByVal strOutletCode As String, ByVal dtFrom As Date, ByVal dtTo As Date, ByVal strCondition As String) As DataTable
        Return GetTable("SELECT row_number() OVER (ORDER BY r.sr_no) AS ""SRLNO"", r.src_slno AS ""SRC_SLNO"", r.sr_no AS ""SR_NO"", " &
            "to_char(r.srd_date, 'DD/MM/YYYY') AS ""SRD_DATE"", s.psc_desc AS ""PSC_DESC"", s.st_code AS ""ST_CODE"", o.ouc_desc AS ""OUC_DESC"", " &
            "r.src_request AS ""SRC_REQUEST"", r.us_code AS ""US_CODE"", r.srd_priority AS ""SRD_PRIORITY"" " &
            "FROM store_requisition r JOIN store s ON s.st_code = r.st_code JOIN outlet o ON o.ouc_code = r.ouc_code " &
            "WHERE r.src_status = 'P' AND s.st_type = @type AND r.src_hocode = @ho AND r.ouc_code = @outlet " &
            "AND r.srd_date BETWEEN @from AND @to ORDER BY r.sr_no",
            New NpgsqlParameter("type", strType), New NpgsqlParameter("ho", strHoCode), New NpgsqlParameter("outlet", strOutletCode),
            New NpgsqlParameter("from", NpgsqlTypes.NpgsqlDbType.Date) With {.Value = dtFrom.Date}, New NpgsqlParameter("to", NpgsqlTypes.NpgsqlDbType.Date) With {.Value = dtTo.Date})
    End Function

    ''' <summary>The stores of a type, for the requisition screen.</summary>
    Public Function GetStores(ByVal strType As String) As DataTable
        Return GetTable("SELECT st_code AS ""ST_CODE"", psc_desc AS ""PSC_DESC"" FROM store WHERE st_type = @type ORDER BY psc_desc", New NpgsqlParameter("type", strType))
    End Function

    Public Function GetStoreRequisition(ByVal iSrcSlno As Integer) As DataTable
        Return GetTable("SELECT sr_no AS ""SR_NO"", st_code AS ""ST_CODE"", srd_priority AS ""SRD_PRIORITY"", src_request AS ""SRC_REQUEST"" " &
            "FROM store_requisition WHERE src_slno = @slno", New NpgsqlParameter("slno", iSrcSlno))
    End Function

    ''' <summary>
    ''' Inserts a pending requisition dated today with a new SR_NO when iSrcSlno is 0, else updates
    ''' that requisition. An empty strRequest is stored as null.
    ''' </summary>
    Public Sub SaveStoreRequisition(ByVal iSrcSlno As Integer, ByVal strStCode As String, ByVal strPriority As String, ByVal strRequest As String, ByVal strUserCode As String, ByVal strHoCode As String, ByVal strOutletCode As String)
        GetTable(If(iSrcSlno = 0,
            "INSERT INTO store_requisition (sr_no, srd_date, st_code, src_hocode, ouc_code, src_request, us_code, srd_priority) " &
            "SELECT COALESCE(MAX(sr_no), 0) + 1, current_date, @st, @ho, @outlet, @request, @user, @priority FROM store_requisition",
            "UPDATE store_requisition SET st_code = @st, src_request = @request, srd_priority = @priority WHERE src_slno = @slno"),
            New NpgsqlParameter("slno", iSrcSlno), New NpgsqlParameter("st", strStCode), New NpgsqlParameter("ho", strHoCode),
            New NpgsqlParameter("outlet", strOutletCode), New NpgsqlParameter("user", strUserCode), New NpgsqlParameter("priority", strPriority),
            New NpgsqlParameter("request", NpgsqlTypes.NpgsqlDbType.Varchar) With {.Value = If(strRequest = "", CObj(DBNull.Value), strRequest)})
    End Sub

    ''' <summary>Runs the SQL with its parameters and returns the rows it selects, if any.</summary>
    Private Function GetTable(ByVal sql As String, ByVal ParamArray params() As NpgsqlParameter) As DataTable
        Dim dt As New DataTable
        Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("IndentDB").ConnectionString), cmd As New NpgsqlCommand(sql, con)
            cmd.Parameters.AddRange(params)
            Using da As New NpgsqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

End Class
