Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>The menu entries and rights a user holds in a hospital.</summary>
    Public Class MenuBLL

        ''' <summary>The user's menu entries (CMENU_UNIQUEID) of a module and menu type in the hospital.</summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String,
                                        ByVal moduleCode As String, ByVal menuType As String, ByVal parentMenu As String) As DataTable
            Return DataAccess.GetTable(
                "SELECT menu.cmenu_uniqueid FROM menu JOIN user_menu ON user_menu.cmenu_uniqueid = menu.cmenu_uniqueid" &
                " WHERE user_menu.ho_code = @p0 AND user_menu.us_code = @p1 AND menu.cmenu_module = @p2 AND menu.cmenu_type = @p3",
                hoCode, userCode, moduleCode, menuType)
        End Function
    End Class
End Namespace
