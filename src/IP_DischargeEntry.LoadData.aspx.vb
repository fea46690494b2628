' Deletes a discharge entry and loads an admission's details into the discharge form. LoadData
' resolves the IP number, reads the serial number and admission row, and fills the form controls
' and hidden fields, turning DB nulls into empty strings. The delete handler then reads HdIpno,
' HdSlno and hfbdcode, so LoadData must have run on an earlier request for those fields to hold
' values. The page-level _dt holds each query result in turn, and errors in both methods are
' logged and not rethrown.
Imports Cylaza.Mediware.CAS.Domain
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Core
Imports System.Data
Imports System.IO


Partial Class IP_DischargeEntry
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sends the hidden-field keys, the session user and HoCode, and an audit record to the BLL; if
    ''' LoadData never ran, those keys go through empty.
    ''' </summary>
    Protected Sub btdelpt_ServerClick(sender As Object, e As EventArgs) Handles btdelpt.ServerClick
        Try
            hfeditpatient.Value = "delete"
            Dim str_UserCode As String = Session("UserCode")
            Dim str_hocode As String = Session("HoCode")
            Dim str_ipno As String = HdIpno.Value
            Dim str_slno As String = HdSlno.Value
            hfeditpatient.Value = "Delete"

            ' The audit row keeps no before or after image, only action "C", the document number,
            ' the patient, the user, the machine and the reason.
            Dim oApplogDto As New ApplogDto

            oApplogDto.APC_MODULE = "IP"
            oApplogDto.APC_DOCNO = HdIpno.Value
            oApplogDto.APC_TYPE = "DISCHARGE ENTRY"
            oApplogDto.APC_BEFORE = ""
            oApplogDto.APC_ACTION = "C"
            oApplogDto.APC_AFTER = ""
            oApplogDto.PT_NO = txtPatientNo.Value
            oApplogDto.US_CODE = Session("UserCode").ToString()
            ' Single quotes are removed from the reason, so "pt's request" is stored as "pts
            ' request".
            oApplogDto.APC_REASON = hdnreason.Value.Replace("'", "")
            oApplogDto.apc_mhcode = Session("HoCode").ToString()
            oApplogDto.APC_MACHINE = _genFun.GetClientIPAddress()
            oApplogDto.APC_OSUSER = Environment.UserName

            ' With Module=IP in the request this gives "WEBMODULE-IP " followed by the assembly
            ' version number.
            oApplogDto.APC_MODULEFROM = "WEBMODULE-" & Request("Module") & " " & AssemblyInfo.GetVersionNumber

            Dim _queryStatus As Boolean = _DischargeEntryBLL.DeleteDischargeEntry(str_UserCode, str_ipno, str_slno, hfbdcode.Value, str_hocode, txtPatientNo.Value, oApplogDto)
            ' VB converts the string "true" to Boolean True, so this branch runs when the BLL
            ' returns True.
            If _queryStatus = "true" Then
                _genFun.RunScript(Me, "ShowError('Info','Data Deleted Successfully');", False)
                ' The patient number is blanked after ClearFields, then the tree view is rebound
                ' so the deleted entry no longer appears.
                ClearFields()
                txtPatientNo.Value = ""
                BindRequisitionTreeview()
                txtPatientNo.Focus()
            Else
                ' The key joins a timestamp and a random number, so the script is not dropped as a
                ' repeat of a block already registered with the same key.
                ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), "ShowError('Warning','Data cannot be saved')", True)
            End If
        Catch ex As Exception
            ' The exception is only written to the log file, so the user sees no message.
            _genFun.AddToLogFile("Method : " + Reflection.MethodBase.GetCurrentMethod().Name _
                               + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' An empty ipno means the IP number is looked up from the patient number and the session
    ''' HoCode.
    ''' </summary>
    Public Sub LoadData(Optional ipno As String = "")
        Try
            ' The form is cleared first so values from an earlier patient are not left behind when
            ' fields are not reassigned.
            ClearFields()
            Dim _ipAdmissionBLL As New IPAdmissionBLL
            Dim _registrationBLL As RegistrationBLL
            If ipno = "" Then
                HdIpno.Value = _ipAdmissionBLL.getipno(txtPatientNo.Value, Session("HoCode"))
            Else
                HdIpno.Value = ipno
            End If
            ' HdSlno is assigned only when a row exists; only the first row is read.
            _dt = _DischargeEntryBLL.GetRmallDetails(HdIpno.Value.Trim())
            If _dt.Rows.Count > 0 Then
                ' IIf evaluates both branches, but reading a DBNull column does not throw, so a
                ' null simply becomes "".
                HdSlno.Value = IIf(IsDBNull(_dt.Rows(0)("RM_SLNO")), "", (_dt.Rows(0)("RM_SLNO")))
            End If
            ' Every field below comes from the first row only; a missing row sends control to the
            ' warning branch.
            _dt = _DischargeEntryBLL.GetAdmissionDetails(HdIpno.Value)
            If _dt.Rows.Count > 0 Then
                txtPatientNo.Value = IIf(IsDBNull(_dt.Rows(0)("PT_NO")), "", (_dt.Rows(0)("PT_NO")))
                txtAdmissionDate.Value = IIf(IsDBNull(_dt.Rows(0)("IPD_DATE")), "", (_dt.Rows(0)("IPD_DATE")))
                txtSalutation.Value = IIf(IsDBNull(_dt.Rows(0)("SAC_DESC")), "", (_dt.Rows(0)("SAC_DESC")))
                hfsacode.Value = IIf(IsDBNull(_dt.Rows(0)("SA_CODE")), "", (_dt.Rows(0)("SA_CODE")))
                txtPatientName.Value = IIf(IsDBNull(_dt.Rows(0)("PTC_PTNAME")), "", (_dt.Rows(0)("PTC_PTNAME")))
                txtAddress1.Value = IIf(IsDBNull(_dt.Rows(0)("PTC_LOADD1")), "", (_dt.Rows(0)("PTC_LOADD1")))
                txtAddress2.Value = IIf(IsDBNull(_dt.Rows(0)("PTC_LOADD2")), "", (_dt.Rows(0)("PTC_LOADD2")))
                txtAddress3.Value = IIf(IsDBNull(_dt.Rows(0)("PTC_LOADD3")), "", (_dt.Rows(0)("PTC_LOADD3")))
                txtAddress4.Value = IIf(IsDBNull(_dt.Rows(0)("PTC_LOADD4")), "", (_dt.Rows(0)("PTC_LOADD4")))
                txtOccupation.Value = IIf(IsDBNull(_dt.Rows(0)("OCC_DESC")), "", (_dt.Rows(0)("OCC_DESC")))
                txtPhone.Value = IIf(IsDBNull(_dt.Rows(0)("ptc_mobile")), "", (_dt.Rows(0)("ptc_mobile")))
                txtDoctor.Text = IIf(IsDBNull(_dt.Rows(0)("DOC_NAME")), "", (_dt.Rows(0)("DOC_NAME")))
                hfdocode.Value = IIf(IsDBNull(_dt.Rows(0)("DO_CODE")), "", (_dt.Rows(0)("DO_CODE")))
                txtCategory.Text = IIf(IsDBNull(_dt.Rows(0)("RCC_DESC")), "", (_dt.Rows(0)("RCC_DESC")))
                txtBed.Text = IIf(IsDBNull(_dt.Rows(0)("BDC_NO")), "", (_dt.Rows(0)("BDC_NO")))
                hfbdcode.Value = IIf(IsDBNull(_dt.Rows(0)("BD_CODE")), "", (_dt.Rows(0)("BD_CODE")))
                txtReason.Text = IIf(IsDBNull(_dt.Rows(0)("RSC_DESC")), "", (_dt.Rows(0)("RSC_DESC")))
                ' HdIpno is overwritten with the IP_NO stored on the row, which the delete handler
                ' later uses.
                HdIpno.Value = IIf(IsDBNull(_dt.Rows(0)("IP_NO")), "", (_dt.Rows(0)("IP_NO")))
                txtPincode.Value = IIf(IsDBNull(_dt.Rows(0)("PTC_LOPIN")), "", (_dt.Rows(0)("PTC_LOPIN")))
                txtCategory.Text = IIf(IsDBNull(_dt.Rows(0)("RCC_DESC")), "", (_dt.Rows(0)("RCC_DESC")))
                hfRoomCategory.Value = IIf(IsDBNull(_dt.Rows(0)("RC_CODE")), "", (_dt.Rows(0)("RC_CODE")))
                txtBed2.Text = IIf(IsDBNull(_dt.Rows(0)("NSC_DESC")), "", (_dt.Rows(0)("NSC_DESC")))
                hfnscode.Value = IIf(IsDBNull(_dt.Rows(0)("NS_CODE")), "", (_dt.Rows(0)("NS_CODE")))
                txtReason.Text = IIf(IsDBNull(_dt.Rows(0)("RSC_DESC")), "", (_dt.Rows(0)("RSC_DESC")))
                hfreason.Value = IIf(IsDBNull(_dt.Rows(0)("RS_CODE")), "", (_dt.Rows(0)("RS_CODE")))
                ' With no stored discharge time, the current time is shown as "dd/MM/yyyy hh:mm:ss
                ' tt" in the invariant culture, on a 12-hour clock with AM/PM.
                If IsDBNull(_dt.Rows(0)("ipd_disc")) Then
                    txtDate.Value = DateTime.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) + " " + DateTime.Now.ToString("hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)

                Else
                    txtDate.Value = _dt.Rows(0)("ipd_disc")
                End If
                txtCity.Value = IIf(IsDBNull(_dt.Rows(0)("RGC_DESC")), "", (_dt.Rows(0)("RGC_DESC")))
                txtNationality.Value = IIf(IsDBNull(_dt.Rows(0)("PTC_NATIONALITY")), "", (_dt.Rows(0)("PTC_NATIONALITY")))
                txtApprovalNo.Value = IIf(IsDBNull(_dt.Rows(0)("IPC_CUSTAPPROVALNO")), "", (_dt.Rows(0)("IPC_CUSTAPPROVALNO")))
                txtApprovalDt.Value = IIf(IsDBNull(_dt.Rows(0)("IPD_CUSTAPPROVALDT")), "", (_dt.Rows(0)("IPD_CUSTAPPROVALDT")))
                Dim patientDeath As String = ""
                _registrationBLL = New RegistrationBLL
                ' Any result other than "0" is treated as a death: status is forced to "E", the
                ' list is locked and the death date is shown.
                patientDeath = _registrationBLL.CheckDeathOfPatient(txtPatientNo.Value, 0)
                If patientDeath <> "0" Then
                    DdlStatus.SelectedValue = "E"
                    DdlStatus.Enabled = False
                    _genFun.RunScript(Me, " $('#lblDeath').css('visibility', 'visible');", True)
                    _genFun.RunScript(Me, " $('#txtDeathDate').css('visibility', 'visible');", True)
                    txtDeathDate.Value = _DischargeEntryBLL.GetDeathDate(txtPatientNo.Value)
                    _genFun.RunScript(Me, "ShowError('Warning','Patient expired.');", False)

                End If
                ' In edit mode the stored status is applied after the death check, so it replaces
                ' the "E" set above, though the list stays disabled.
                If isedit = True Then
                    DdlStatus.SelectedValue = IIf(IsDBNull(_dt.Rows(0)("IPC_STATUS")), "", (_dt.Rows(0)("IPC_STATUS")))
                    If DdlStatus.SelectedValue = "E" Then
                        ' Here the death date is read for this IP number, while the branch above
                        ' reads it by patient number.
                        txtDeathDate.Value = _DischargeEntryBLL.GetDeathDateDetails(HdIpno.Value)
                        _genFun.RunScript(Me, " $('#lblDeath').css('visibility', 'visible');", True)
                        _genFun.RunScript(Me, " $('#txtDeathDate').css('visibility', 'visible');", True)
                    Else
                        txtDeathDate.Value = ""
                        _genFun.RunScript(Me, " $('#lblDeath').css('visibility', 'hidden');", True)
                        _genFun.RunScript(Me, " $('#txtDeathDate').css('visibility', 'hidden');", True)
                    End If
                End If
            Else
                ' When the admission lookup finds no row, a warning is shown and the form is
                ' cleared again.
                _genFun.RunScript(Me, "ShowError('Warning','No record found for this Patient ID');", False)
                ClearFields()
                txtPatientNo.Focus()
                Exit Sub
            End If
        Catch ex As Exception
            ' As in the delete handler, the error is only logged and the form keeps whatever was
            ' filled before the failure.
            _genFun.AddToLogFile("Method : " + Reflection.MethodBase.GetCurrentMethod().Name _
                             + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub


End Class
