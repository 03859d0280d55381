' Stand-in for the hospital system's sign-in page, which this project does not hold.
' It checks nothing: given UserCode, it puts UserCode, UserName, HoCode and StoreCounter from its request into
' the session and goes on to ReturnUrl, or to the quotation page; without one it shows a form that asks for them.

Namespace ASP

    Public Class login_aspx
        Inherits Page
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared ReadOnly Keys As String() = {"UserCode", "UserName", "HoCode", "StoreCounter"}

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim returnUrl As String = If(Request("ReturnUrl"), "~/PharmacyStore/QuotationManufAndSupplierWise.aspx")
            If String.IsNullOrEmpty(Request("UserCode")) Then
                Response.Write("<html><body><form method=""get"" action=""Login.aspx"">" &
                    String.Concat(Keys.Select(Function(key) key & " <input name=""" & key & """ /><br/>")) &
                    "<input type=""hidden"" name=""ReturnUrl"" value=""" & HttpUtility.HtmlAttributeEncode(returnUrl) & """ />" &
                    "<input type=""submit"" value=""Sign in"" /></form></body></html>")
                Return
            End If
            For Each key As String In Keys
                Session(key) = Request(key)
            Next
            Response.Redirect(returnUrl, False)
        End Sub

    End Class

End Namespace
