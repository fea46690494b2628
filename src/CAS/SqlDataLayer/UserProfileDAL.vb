Namespace Cylaza.Mediware.CAS.SqlDataLayer

    Public Class UserProfileDAL

        ''' <summary>
        ''' The rights of a user on one menu of a module in a hospital. With no row for it, the user
        ''' has no right.
        ''' </summary>
        Public Function GetUserRightsByUniqueid(ByVal userCode As String, ByVal moduleCode As String, ByVal menuCode As String, ByVal hoCode As String) As UserRightsDto
            Dim rights As New UserRightsDto
            Dim table As DataTable = SqlHelper.ExecuteDataTable("select urc_add, urc_delete from userrights where us_code = @p1 and urc_module = @p2 and urc_menu = @p3 and mh_code = @p4", userCode, moduleCode, menuCode, hoCode)
            If table.Rows.Count > 0 Then
                rights.Add = table.Rows(0)("urc_add").ToString() = "Y"
                rights.Delete = table.Rows(0)("urc_delete").ToString() = "Y"
            End If
            Return rights
        End Function

    End Class

End Namespace
