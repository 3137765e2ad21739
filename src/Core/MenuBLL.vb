Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>The menu entries that a user holds.</summary>
    Public Class MenuBLL

        ''' <summary>The user's menu entries (CMENU_UNIQUEID) of one module in one hospital.</summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal menuType As String, ByVal menuId As String) As DataTable
            Return GetDataTable("SELECT CMENU_UNIQUEID FROM USERMENU WHERE MH_CODE = @HoCode AND US_CODE = @UserCode AND CMENU_MODULE = @Module",
                                "@HoCode", hoCode, "@UserCode", userCode, "@Module", moduleCode)
        End Function

    End Class

End Namespace
