Namespace Cylaza.Mediware.CAS.Domain

    Public Class PatientBLL

        ''' <summary>Patient IDs are kept in upper case without surrounding blanks.</summary>
        Public Function PatientNumberConvert(ByVal ptNo As String) As String
            Return If(ptNo, "").Trim().ToUpperInvariant()
        End Function

    End Class

    Public Class RegistrationBLL

        ''' <summary>How many registered patients have this ID, as text: "0" for none.</summary>
        Public Function CheckValidOpNumber(ByVal ptNo As String) As String
            Return SqlHelper.ExecuteScalar("select count(*) from patient where pt_no = @p1", ptNo)
        End Function

        ''' <summary>How many deaths are recorded for the patient, as text: "0" for none.</summary>
        Public Function CheckDeathOfPatient(ByVal ptNo As String, ByVal mode As Integer) As String
            Return SqlHelper.ExecuteScalar("select count(*) from deathregister where pt_no = @p1", ptNo)
        End Function

    End Class

    Public Class IPAdmissionBLL

        ''' <summary>The patient's latest admission in the hospital, discharged or not; "" when none.</summary>
        Public Function getipno(ByVal ptNo As String, ByVal hoCode As String) As String
            Return SqlHelper.ExecuteScalar("select ip_no from ipadmission where pt_no = @p1 and mh_code = @p2 order by ipd_date desc limit 1", ptNo, hoCode)
        End Function

        ''' <summary>"Y" when the patient has no current admission in the hospital, else "N".</summary>
        Public Function VaildateIpNumberDuplication(ByVal ptNo As String, ByVal hoCode As String) As String
            Return SqlHelper.ExecuteScalar("select case when count(*) = 0 then 'Y' else 'N' end from ipadmission where pt_no = @p1 and mh_code = @p2 and ipd_disc is null", ptNo, hoCode)
        End Function

        ''' <summary>The patient's OP requests not yet billed.</summary>
        Public Function GetPendingRequestCount(ByVal ptNo As String, ByVal ipNo As String, ByVal requestType As String) As Integer
            Return CInt(SqlHelper.ExecuteScalar("select count(*) from oprequest where pt_no = @p1 and opc_billed = 'N'", ptNo))
        End Function

    End Class

    Public Class HospitalBLL

        Public Function Retrieve(ByVal criteria As Criteria) As List(Of HospitalDto)
            Dim hospitals As New List(Of HospitalDto)
            For Each row As DataRow In SqlHelper.ExecuteDataTable("select mh_code, mhc_name from hospital order by mh_code").Rows
                hospitals.Add(New HospitalDto With {.MH_CODE = row("mh_code").ToString(), .MHC_NAME = row("mhc_name").ToString()})
            Next
            Return hospitals
        End Function

    End Class

    Public Class MenuBLL

        ''' <summary>The menus of a module that the user has rights on in the hospital.</summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal menuType As String, ByVal menuCode As String) As DataTable
            Return SqlHelper.ExecuteDataTable("select urc_menu, urc_add, urc_delete from userrights where mh_code = @p1 and us_code = @p2 and urc_module = @p3 order by urc_menu", hoCode, userCode, moduleCode)
        End Function

    End Class

End Namespace
