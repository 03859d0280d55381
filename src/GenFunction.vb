''' <summary>The site's shared helpers for its pages.</summary>
Public Class GenFunction

    Public Const SignInPage As String = "~/Login.aspx"

    ''' <summary>Sends a request with no signed-in user to the sign-in page; the page goes no further.</summary>
    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If Len(context.Session("UserCode")) <= 0 Then
            context.Response.Redirect(SignInPage & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl), True)
        End If
    End Sub

    ''' <summary>Runs the script in the browser once the page, or its UpdatePanel's partial postback, has loaded; the page passes the flag True and False alike.</summary>
    Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal flag As Boolean)
        ScriptManager.RegisterStartupScript(page, page.GetType(), script, script, True)
    End Sub

    ''' <summary>True with the date when the text fits the format exactly.</summary>
    Public Function ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String) As Boolean
        Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
    End Function

    Public Function GetDateString(ByVal value As Date, ByVal format As String) As String
        Return value.ToString(format, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Appends the message and the exception to the site's log file, App_Data/ErrorLog.txt.</summary>
    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userCode As String, ByVal pageName As String)
        Dim folder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
        Directory.CreateDirectory(folder)
        File.AppendAllText(Path.Combine(folder, "ErrorLog.txt"),
                           String.Join(" | ", {Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), userCode, pageName, message, Convert.ToString(ex)}) & Environment.NewLine)
    End Sub

End Class
