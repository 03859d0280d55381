Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>The menus and rights each user has.</summary>
    Public Class MenuBLL

        ''' <summary>The user's menu rights (CMENU_UNIQUEID) in the module; the user's name, the menu type and the last argument narrow nothing.</summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String,
                                        ByVal moduleCode As String, ByVal menuType As String, ByVal menuCode As String) As DataTable
            Return DataAccess.GetTable("select cmenu_uniqueid from usermenu where mh_code = @ho and us_code = @us and cmenu_module = @mod",
                                       "ho", hoCode, "us", userCode, "mod", moduleCode)
        End Function

    End Class

End Namespace
