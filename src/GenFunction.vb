''' <summary>
''' The common page functions that the indent pages call.
''' </summary>
Public Class GenFunction

    ''' <summary>
    ''' Sends a request without a signed-in user to the sign-in page, with the page to come back
    ''' to, and ends the request.
    ''' </summary>
    Public Sub CheckSession()
        Dim ctx As HttpContext = HttpContext.Current
        If ctx.Session("UserCode") Is Nothing Then
            ctx.Response.Redirect(VirtualPathUtility.ToAbsolute(ConfigurationManager.AppSettings("LOGIN_URL")) & "?ReturnUrl=" & HttpUtility.UrlEncode(ctx.Request.RawUrl), True)
        End If
    End Sub

    ''' <summary>
    ''' Registers a script that runs when the page loads, after full and partial postbacks alike.
    ''' bFlag is kept for the callers, which all pass False. A ";" ends each script, as the page
    ''' joins them in one block.
    ''' </summary>
    Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal bFlag As Boolean)
        Dim items As IDictionary = HttpContext.Current.Items
        items("RunScriptCount") = CInt(If(items("RunScriptCount"), 0)) + 1
        ScriptManager.RegisterStartupScript(page, page.GetType(), "RunScript" & items("RunScriptCount"), script & ";", True)
    End Sub

    ''' <summary>
    ''' Reads the text exactly in the given format with the invariant culture; returns whether it
    ''' could.
    ''' </summary>
    Public Function ConvertToDate(ByVal text As String, ByRef dtDate As Date, ByVal format As String) As Boolean
        Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, dtDate)
    End Function

    ''' <summary>
    ''' Appends a line with the time, the message and the exception to App_Data/Log.txt.
    ''' </summary>
    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal strSource As String, ByVal strUser As String)
        File.AppendAllText(HttpContext.Current.Server.MapPath("~/App_Data/Log.txt"), Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & " " & strSource & " " & strUser & " " & If(ex Is Nothing, "", ex.ToString()) & Environment.NewLine)
    End Sub

End Class
