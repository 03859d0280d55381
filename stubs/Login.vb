' Stand-in for the hospital system's sign-in page, which this project does not hold.
' It checks nothing: it puts UserCode, UserName, HoCode and StoreCounter from its request into the session
' and goes on to ReturnUrl, or to the quotation page.
Imports System.Web.UI

Namespace ASP

    Public Class login_aspx
        Inherits Page
        Implements System.Web.SessionState.IRequiresSessionState

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            For Each key As String In {"UserCode", "UserName", "HoCode", "StoreCounter"}
                Session(key) = Request(key)
            Next
            Dim returnUrl As String = Request("ReturnUrl")
            Response.Redirect(If(String.IsNullOrEmpty(returnUrl), "~/PharmacyStore/QuotationManufAndSupplierWise.aspx", returnUrl), False)
        End Sub

    End Class

End Namespace
