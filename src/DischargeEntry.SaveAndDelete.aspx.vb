Imports Cylaza.Mediware.CAS.Domain
Imports System.Data
Imports System.Data.SqlClient
Imports Cylaza.Mediware.CAS.SqlDataLayer.SqlHelper
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain.FBBillingBLL
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain.DischargeEntryBLL
Imports Cylaza.Mediware.CAS.Domain.RadiologyRegistrationBLL

Partial Class IP_DischargeEntry
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the discharge date parsed from txtDate during save validation. It is a page field
    ''' rather than a local, so whatever the last room row stored in it is kept for the rest of the
    ''' request.
    ''' </summary>
    Dim patientdate As Date

    ''' <summary>
    ''' Controls are declared with WithEvents so the handlers below can bind to them. The HTML
    ''' inputs (txtPatientNo, txtDate, txtDeathDate) are read through .Value and locked through
    ''' .Disabled, while DdlStatus and btDelete are server controls locked through .Enabled.
    ''' </summary>
    Protected WithEvents txtPatientNo As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtAdmissionDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents tvwDischarge As System.Web.UI.WebControls.TreeView
    ''' <summary>
    ''' The hidden bed and doctor codes are never checked here; they go unchanged into
    ''' SaveDischargeEntry and DeleteDischargeEntry.
    ''' </summary>
    Protected WithEvents hfbdcode As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hfdocode As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents DdlStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblDeath As System.Web.UI.WebControls.Label
    Protected WithEvents txtDeathDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btDelete As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Deletion runs a fixed chain of guards: billed, billing in progress, death started in OP,
    ''' blank patient, then pending pharmacy, lab and surgery requests. The first failing guard
    ''' shows a client warning and exits, and only an unexpired patient reaches
    ''' DeleteDischargeEntry.
    ''' </summary>
    Protected Sub btDeletePatient_ServerClick(sender As Object, e As EventArgs) Handles btDeletePatient.ServerClick
        Try
            Dim id_status As String
            Dim BilledName As String = ""
            Dim DrSlno As String
            Dim DischargeStartFromOP As String
            Dim _registrationBLL As RegistrationBLL
            Dim Status As Boolean
            hfeditpatient.Value = "delete"
            Dim UsCode As String = Session("UserCode")
            Dim HoCode As String = Session("HoCode")
            Dim Ipno As String = HdIpno.Value
            Dim dtPharReq As New DataTable
            Dim Billed As String = ""
            ' The second assignment wins, so the field ends as "Delete". That is the exact value
            ' btnadvsav_ServerClick tests before its expired-patient check.
            hfeditpatient.Value = "Delete"
            ' These billing checks use the IP number from HdIpno, not the visible patient box, so
            ' they run before the blank-patient check below. Only the first returned row is
            ' examined.
            dtPharReq = _DischargeEntryBLL.CheckIsBilled(Ipno)
            If dtPharReq.Rows.Count > 0 Then
                Billed = ""
                ' A DBNull serial maps to "", so only a real DMC_SLNO value counts as billed. The
                ' form's date, status and death date are then locked so the user cannot retry an
                ' edit.
                Billed = IIf(IsDBNull(dtPharReq.Rows(0)("DMC_SLNO")), "", dtPharReq.Rows(0)("DMC_SLNO"))
                If Billed <> "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Billing Already Done. Cannot Delete.');", False)
                    txtPatientNo.Focus()
                    txtDate.Disabled = True
                    DdlStatus.Enabled = False
                    _genFun.RunScript(Me, " $('#txtDeathDate').attr('disabled', 'disabled');", True)
                    Exit Sub
                End If
            End If
            ' Blocks deletion while another user has discharge billing in progress. Only USC_NAME
            ' decides the outcome. The name is passed through JavaScriptStringEncode so quotes in
            ' it cannot break the ShowError script literal.
            dtPharReq = _DischargeEntryBLL.CheckIsBilledByUser(Ipno)
            If dtPharReq.Rows.Count > 0 Then
                Billed = ""
                BilledName = ""
                Billed = IIf(IsDBNull(dtPharReq.Rows(0)("IPC_DISBILLPROCESS_USCODE")), "", dtPharReq.Rows(0)("IPC_DISBILLPROCESS_USCODE"))
                BilledName = IIf(IsDBNull(dtPharReq.Rows(0)("USC_NAME")), "", dtPharReq.Rows(0)("USC_NAME"))
                If BilledName <> "" Then
                    _genFun.RunScript(Me, "ShowError('Warning',' " & HttpUtility.JavaScriptStringEncode(BilledName) & " already started the preparation of discharge bill of this patient. Stop the discharge bill preparation and continue..');", False)
                    txtPatientNo.Focus()
                    txtDate.Disabled = True
                    DdlStatus.Enabled = False
                    _genFun.RunScript(Me, " $('#txtDeathDate').attr('disabled', 'disabled');", True)
                    Exit Sub
                End If
            End If
            ' A serial of "0" or blank means there is nothing to look up, so
            ' CheckDischargeStartFromOP is skipped and the flag stays "0".
            DrSlno = ""
            DischargeStartFromOP = "0"
            DrSlno = _DischargeEntryBLL.GetDrSlNoForDeletion(Ipno)
            If DrSlno.Trim <> "0" And DrSlno.Trim <> "" Then
                DischargeStartFromOP = _DischargeEntryBLL.CheckDischargeStartFromOP(DrSlno)
            End If
            ' The string flag is converted to a number for this comparison. "0" passes, while any
            ' positive count such as "1" blocks. A non-numeric value would throw and end in the
            ' catch below.
            If DischargeStartFromOP > 0 Then
                _genFun.RunScript(Me, "ShowError('Warning',' Death entry already started in OP for this patient, Cannot Delete');", False)
                txtPatientNo.Focus()
                ClearFields()
                Exit Sub
            End If
            ' This runs after the billing checks, because those use HdIpno rather than this text
            ' box.
            If txtPatientNo.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter Patient ID');", False)
                txtPatientNo.Focus()
                txtPatientNo.Value = ""
                txtPatientNo.Disabled = False
                ClearFields()
                Exit Sub
            End If
            ' Every returned pharmacy row must carry DRC_CANCEL = "C". The first row without it
            ' stops the delete and clears the form.
            dtPharReq = _DischargeEntryBLL.GetPendingPharmacyRequestDetails(Ipno)
            If dtPharReq.Rows.Count > 0 Then
                For r As Integer = 0 To dtPharReq.Rows.Count - 1 Step 1
                    If dtPharReq.Rows(r)("DRC_CANCEL").ToString <> "C" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Please cancel pending pharmacy request');", False)
                        tvwDischarge.Focus()
                        ClearFields()
                        Exit Sub
                    End If
                Next
            End If

            ' Lab and procedure requests count as cancelled only when PRC_CANCEL is "Y". This is a
            ' different marker from the pharmacy "C" above.
            dtPharReq = _DischargeEntryBLL.GetPendingProcedureRequestDetails(Ipno)
            If dtPharReq.Rows.Count > 0 Then
                For r As Integer = 0 To dtPharReq.Rows.Count - 1 Step 1
                    If dtPharReq.Rows(r)("PRC_CANCEL").ToString <> "Y" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Please cancel pending Lab request');", False)
                        tvwDischarge.Focus()
                        ClearFields()
                        Exit Sub
                    End If
                Next
            End If

            dtPharReq = _DischargeEntryBLL.GetPendingSurgeryRequestDetails(Ipno)
            If dtPharReq.Rows.Count > 0 Then
                For r As Integer = 0 To dtPharReq.Rows.Count - 1 Step 1
                    ' A surgery row blocks only when both markers are un-cancelled. For example,
                    ' RQ_STATUS "C" with TB_CANCEL "N" passes, and so does RQ_STATUS "P" with
                    ' TB_CANCEL "Y".
                    If dtPharReq.Rows(r)("RQ_STATUS").ToString <> "C" And dtPharReq.Rows(r)("TB_CANCEL").ToString <> "Y" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Please cancel pending surgery request');", False)
                        tvwDischarge.Focus()
                        ClearFields()
                        Exit Sub
                    End If
                Next
            End If

            ' When the bed's cleaning request has status "C", the bed-status dialog is queued on
            ' the client. The handler does not exit, so deletion continues in the same postback.
            dtPharReq = _DischargeEntryBLL.GetCleaningStatus(Ipno)
            If dtPharReq.Rows.Count > 0 Then
                Dim CleanStatus As String = "", CleanRequestNo As String = ""
                CleanStatus = IIf(IsDBNull(dtPharReq.Rows(0)("REQ_STATUS")), "", dtPharReq.Rows(0)("REQ_STATUS"))
                CleanRequestNo = IIf(IsDBNull(dtPharReq.Rows(0)("REQ_NO")), "", dtPharReq.Rows(0)("REQ_NO"))
                If CleanStatus = "C" Then
                    _genFun.RunScript(Me, "ShowBedStatusDialog();", True)
                End If
            End If

            id_status = ""
            _registrationBLL = New RegistrationBLL()
            ' CheckDeathOfPatient returns "0" for a living patient. Any other value blocks
            ' deletion and reveals the death label and date box through jQuery visibility.
            id_status = _registrationBLL.CheckDeathOfPatient(txtPatientNo.Value, 0)
            If Not id_status = "0" Then
                _genFun.RunScript(Me, "ShowError('Warning','Patient expired. Cannot delete');", False)
                DdlStatus.Enabled = False
                txtDeathDate.Disabled = True
                _genFun.RunScript(Me, " $('#lblDeath').css('visibility', 'visible');", True)
                _genFun.RunScript(Me, " $('#txtDeathDate').css('visibility', 'visible');", True)
            Else
                ' The delete happens only with a non-empty IP number. The audit record uses action
                ' "C" with empty before and after images, and stores the reason with single quotes
                ' stripped. APC_OSUSER comes from the server process's environment, while
                ' APC_MACHINE holds the client IP.
                If HdIpno.Value <> "" Then
                    Dim oApplogDto = New ApplogDto
                    oApplogDto.APC_MODULE = "IP"
                    oApplogDto.APC_DOCNO = HdIpno.Value
                    oApplogDto.APC_TYPE = "DISCHARGE ENTRY"
                    oApplogDto.APC_BEFORE = ""
                    oApplogDto.APC_ACTION = "C"
                    oApplogDto.APC_AFTER = ""
                    oApplogDto.PT_NO = txtPatientNo.Value
                    oApplogDto.US_CODE = Session("UserCode").ToString()
                    oApplogDto.APC_REASON = hdnreason.Value.Replace("'", "")
                    oApplogDto.apc_mhcode = Session("HoCode").ToString
                    oApplogDto.APC_MACHINE = _genFun.GetClientIPAddress()
                    oApplogDto.APC_OSUSER = System.Environment.UserName()
                    ' APC_MODULEFROM joins the request's Module value with the assembly version.
                    oApplogDto.APC_MODULEFROM = "WEBMODULE-" & Request("Module") & " " & AssemblyInfo.GetVersionNumber
                    ' The audit DTO travels with the delete keys in one BLL call. On True the form
                    ' is reset and the requisition tree is rebound; on False nothing is shown and
                    ' the fields stay as they were.
                    Status = _DischargeEntryBLL.DeleteDischargeEntry(UsCode, HdIpno.Value, hfdmcslno.Value, hfbdcode.Value, HoCode, txtPatientNo.Value, oApplogDto)
                    If Status = True Then
                        _genFun.RunScript(Me, "ShowError('Info','Discharge deleted successfully');", False)
                        txtPatientNo.Focus()
                        ClearFields()
                        btDelete.Enabled = False
                        txtPatientNo.Value = ""
                        BindRequisitionTreeview()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged with the method name and raw URL but not rethrown, so the user
            ' sees no message when a step fails.
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Only status "E" triggers anything, and the IP parameters are read again on every change. An
    ''' empty parameter table leaves the page unchanged.
    ''' </summary>
    Protected Sub DdlStatus_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DdlStatus.SelectedIndexChanged
        Try
            _dt = _DischargeEntryBLL.GetIpParamDetails()
            If DdlStatus.SelectedValue = "E" Then
                If _dt.Rows.Count > 0 Then
                    ' The flag is copied into a hidden field so client script can see it.
                    hfisdeathentry.Value = _dt.Rows(0)("IPC_DEATHDETLS_DISCENTRY").ToString()
                    If _dt.Rows(0)("IPC_DEATHDETLS_DISCENTRY").ToString() = "Y" Then
                        ' When the IPC_DEATHDETLS_DISCENTRY parameter is "Y", death details belong
                        ' on a separate page. Passing False to Redirect avoids aborting the
                        ' request thread mid-handler. Otherwise the death label and date box are
                        ' made visible on this form.
                        Response.Redirect("~/IP/Deathentry.aspx", False)
                    Else
                        lblDeath.Visible = True
                        txtDeathDate.Visible = True
                    End If
                End If
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both new and edited discharges. hfeditpatient selects the validation set:
    ''' "save" gets the full checks, and any other value only checks rooms released as "D". After
    ''' that, both paths share the billing guards, the expired check for "edit" or "Delete", and a
    ''' single SaveDischargeEntry call whose string result picks the message.
    ''' </summary>
    Protected Sub btnadvsav_ServerClick(sender As Object, e As EventArgs) Handles btnadvsav.ServerClick
        Try
            Dim DeathEntryDet As DeathEntryDto
            Dim BilledName As String
            Dim _registrationBLL As RegistrationBLL
            Dim Status As String = ""
            ' Every date on the form and rmd_occupdate are parsed with this day-first, 12-hour
            ' format with an AM/PM designator. Text in another layout will not match it.
            Const dateFormat As String = "dd/MM/yyyy hh:mm:ss tt"
            Dim deathDate As Date
            Dim PatientDeath As DateTime
            Dim pdischargedate As Date
            Dim occupyDate As Date
            Dim iRow As Integer
            Dim iFor As Integer
            Dim iCol As Integer
            ' The status is captured before validation and passed unchanged to SaveDischargeEntry.
            Dim statusValue As String = DdlStatus.SelectedValue
            Dim UsCode As String = Session("UserCode")
            Dim HoCode As String = Session("HoCode")
            Dim Ipno As String = HdIpno.Value
            Dim Sl As String = HdSlno.Value
            Dim dtPharReq As New DataTable
            Dim id_status As String
            Dim Billed As String = ""
            Dim Rlstype As String

            If txtPatientNo.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter patient ID');", False)
                txtPatientNo.Focus()
                Exit Sub
            End If

            If hfeditpatient.Value = "save" Then
                dtPharReq = _DischargeEntryBLL.GetIpParamDetails()
                If dtPharReq.Rows.Count > 0 Then
                    ' For a new discharge, the save is refused when the IP parameter ipc_disbill
                    ' is "N".
                    If dtPharReq.Rows(0)("ipc_disbill").ToString() = "N" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Billed.');", False)
                        txtPatientNo.Focus()
                        Exit Sub
                    End If
                End If

                If txtPatientNo.Value = "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please Enter patient ID');", False)
                    txtPatientNo.Focus()
                    Exit Sub
                End If

                ' A death date is required only for status "E". Status "0" is the unselected
                ' placeholder.
                If DdlStatus.SelectedValue = "E" And txtDeathDate.Value = "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please Enter Death Date');", False)
                    txtDeathDate.Focus()
                    Exit Sub
                End If
                If DdlStatus.SelectedValue = "0" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please Enter status');", False)
                    DdlStatus.Focus()
                    Exit Sub
                End If

                If txtPatientNo.Value = "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please Enter Patient ID');", False)
                    txtPatientNo.Focus()
                    txtPatientNo.Disabled = False
                    Exit Sub
                End If
                If txtDate.Value = "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please enter discharge date');", False)
                    txtDate.Focus()
                    Exit Sub
                End If
                _genFun.ConvertToDate(txtDate.Value, pdischargedate, dateFormat)
                ' A blank grace-day field defaults to "0". For example, a value of "2" makes
                ' gDischargedate two days after the parsed discharge date. A non-numeric value
                ' makes Convert.ToInt32 throw, and the catch logs it.
                If hfgracedays.Value = "" Then
                    hfgracedays.Value = "0"
                End If
                Dim gDischargedate As DateTime = pdischargedate.AddDays(Convert.ToInt32(hfgracedays.Value))

                Rlstype = ""
                ' Only room rows with an empty rmc_relesetype, meaning still occupied, are checked
                ' against the entered dates.
                dtPharReq = _DischargeEntryBLL.GetRmallDetails(Ipno)
                If dtPharReq.Rows.Count > 0 Then
                    For iRow = 0 To dtPharReq.Rows.Count - 1
                        Rlstype = dtPharReq.Rows(iRow)("rmc_relesetype").ToString

                        ' These locals have no initializer inside the loop body, so they keep
                        ' their values across iterations. If a row's occupy date is blank, rmdt
                        ' keeps an earlier row's value, or Date's minimum on the first row, and
                        ' the occupy check then cannot fail for that row.
                        Dim rmdt As Date
                        Dim admissionDate As Date
                        If Rlstype = "" Then
                            If dtPharReq.Rows(iRow)("rmd_occupdate").ToString() <> "" Then
                                _genFun.ConvertToDate(dtPharReq.Rows(iRow)("rmd_occupdate").ToString(), rmdt, dateFormat)
                            End If
                            _genFun.ConvertToDate(txtDate.Value, patientdate, dateFormat)
                            _genFun.ConvertToDate(txtDeathDate.Value, deathDate, dateFormat)
                            ' An occupy date later than the discharge date is rejected. The
                            ' message shows the occupy date formatted back in the same layout.
                            If rmdt > patientdate Then
                                _genFun.RunScript(Me, "ShowError('Warning','Discharge date should be greater than room occupy date [" & _genFun.GetDateString(rmdt, dateFormat) & "]');", False)
                                txtPatientNo.Focus()
                                Exit Sub
                            End If
                            ' This check runs whatever status is chosen, so any death date entered
                            ' must not be later than the discharge date.
                            If deathDate > patientdate Then
                                _genFun.RunScript(Me, "ShowError('Warning','Death time should not be greater than discharge time');", False)
                                Exit Sub
                            End If
                            If txtAdmissionDate.Value <> "" Then
                                _genFun.ConvertToDate(txtAdmissionDate.Value, admissionDate, dateFormat)
                            End If
                            ' The rule applies only for status "E". A blank admission box leaves
                            ' admissionDate at its minimum, so the check passes.
                            If admissionDate > deathDate And DdlStatus.SelectedValue = "E" Then
                                _genFun.RunScript(Me, "ShowError('Warning','Death time should be greater than admission time');", False)
                                txtDeathDate.Focus()
                                Exit Sub
                            End If
                        End If
                    Next
                End If
                dtPharReq = _DischargeEntryBLL.GetPendingPharmacyRequestDetails(Ipno)
                If dtPharReq.Rows.Count > 0 Then
                    For iCol = 0 To dtPharReq.Rows.Count - 1 Step 1
                        If dtPharReq.Rows(iCol)("DRC_CANCEL").ToString <> "C" Then
                            _genFun.RunScript(Me, "ShowError('Warning','Please cancel pending pharmacy request');", False)
                            tvwDischarge.Focus()
                            Exit Sub
                        End If
                    Next
                End If
                ' Pharmacy refund requests count as cancelled only when DRC_CANCEL is "Y", unlike
                ' the "C" used for ordinary pharmacy requests just above.
                dtPharReq = _DischargeEntryBLL.GetPendingPharmacyRefundRequestDetails(Ipno)
                If dtPharReq.Rows.Count > 0 Then
                    For iCol = 0 To dtPharReq.Rows.Count - 1 Step 1
                        If dtPharReq.Rows(iCol)("DRC_CANCEL").ToString <> "Y" Then
                            _genFun.RunScript(Me, "ShowError('Warning','Please cancel pending pharmacy refund request');", False)
                            tvwDischarge.Focus()
                            Exit Sub
                        End If
                    Next
                End If


                dtPharReq = _DischargeEntryBLL.GetPendingProcedureRequestDetails(Ipno)
                If dtPharReq.Rows.Count > 0 Then
                    For iCol = 0 To dtPharReq.Rows.Count - 1 Step 1
                        If dtPharReq.Rows(iCol)("PRC_CANCEL").ToString <> "Y" Then
                            _genFun.RunScript(Me, "ShowError('Warning','Please cancel pending Lab request');", False)
                            tvwDischarge.Focus()
                            Exit Sub
                        End If
                    Next
                End If

                dtPharReq = _DischargeEntryBLL.GetPendingSurgeryRequestDetails(Ipno)
                If dtPharReq.Rows.Count > 0 Then
                    For iCol = 0 To dtPharReq.Rows.Count - 1 Step 1
                        If dtPharReq.Rows(iCol)("RQ_STATUS").ToString <> "C" And dtPharReq.Rows(iCol)("TB_CANCEL").ToString <> "Y" Then
                            _genFun.RunScript(Me, "ShowError('Warning','Please cancel pending surgery request');", False)
                            tvwDischarge.Focus()
                            Exit Sub
                        End If
                    Next
                End If
                ' The F and B check runs only when the request carries FBRequest=Y. In that case
                ' any returned row blocks, whatever its state.
                If Request("FBRequest") = "Y" Then
                    dtPharReq = _DischargeEntryBLL.GetPendingFandBRequisitionDetails(HdIpno.Value)
                    If dtPharReq.Rows.Count > 0 Then
                        _genFun.RunScript(Me, "ShowError('Warning','Please close pending F and B request');", False)
                        tvwDischarge.Focus()
                        Exit Sub
                    End If
                End If

            Else
                ' In the edit path only rooms released with type "D" are checked. occupyDate and
                ' PatientDeath are method-level, so a row with a blank occupy date reuses the
                ' previous row's value.
                Dim releasetype As String = ""
                dtPharReq = _DischargeEntryBLL.GetRmallDetails(Ipno)
                If dtPharReq.Rows.Count > 0 Then
                    For iFor = 0 To dtPharReq.Rows.Count - 1
                        releasetype = dtPharReq.Rows(iFor)("rmc_relesetype").ToString
                        If releasetype = "D" Then
                            If dtPharReq.Rows(iFor)("rmd_occupdate").ToString() <> "" Then
                                _genFun.ConvertToDate(dtPharReq.Rows(iFor)("rmd_occupdate").ToString(), occupyDate, dateFormat)
                            End If
                            _genFun.ConvertToDate(txtDate.Value, patientdate, dateFormat)
                            _genFun.ConvertToDate(txtDeathDate.Value, PatientDeath, dateFormat)
                            If occupyDate > patientdate Then
                                _genFun.RunScript(Me, "ShowError('Warning','Discharge date should be greater than room occupy date');", False)
                                txtPatientNo.Focus()
                                Exit Sub
                            End If
                            If PatientDeath > patientdate Then
                                _genFun.RunScript(Me, "ShowError('Warning','Death time should no be greater than discharge time');", False)
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If
            ' isedit is False only in "save" mode; "edit", "Delete" or any other value sends True
            ' to SaveDischargeEntry.
            If hfeditpatient.Value = "save" Then
                Status = "save"
                isedit = False
            Else
                isedit = True
            End If

            ' These billing guards repeat the delete handler's, but after the mode-specific
            ' validation. They lock the same controls and report "Cannot Edit".
            dtPharReq = _DischargeEntryBLL.CheckIsBilled(Ipno)
            If dtPharReq.Rows.Count > 0 Then
                Billed = ""
                Billed = IIf(IsDBNull(dtPharReq.Rows(0)("DMC_SLNO")), "", dtPharReq.Rows(0)("DMC_SLNO"))
                If Billed <> "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Billing Already Done. Cannot Edit');", False)
                    txtPatientNo.Focus()
                    txtDate.Disabled = True
                    DdlStatus.Enabled = False
                    _genFun.RunScript(Me, " $('#txtDeathDate').attr('disabled', 'disabled');", True)
                    Exit Sub
                End If
            End If
            dtPharReq = _DischargeEntryBLL.CheckIsBilledByUser(Ipno)
            If dtPharReq.Rows.Count > 0 Then
                Billed = ""
                BilledName = ""
                Billed = IIf(IsDBNull(dtPharReq.Rows(0)("IPC_DISBILLPROCESS_USCODE")), "", dtPharReq.Rows(0)("IPC_DISBILLPROCESS_USCODE"))
                BilledName = IIf(IsDBNull(dtPharReq.Rows(0)("USC_NAME")), "", dtPharReq.Rows(0)("USC_NAME"))
                If BilledName <> "" Then
                    _genFun.RunScript(Me, "ShowError('Warning',' " & HttpUtility.JavaScriptStringEncode(BilledName) & " already started the preparation of discharge bill of this patient. Stop the discharge bill preparation and continue..');", False)
                    txtPatientNo.Focus()
                    txtDate.Disabled = True
                    DdlStatus.Enabled = False
                    _genFun.RunScript(Me, " $('#txtDeathDate').attr('disabled', 'disabled');", True)
                    Exit Sub
                End If
            End If
            ' "Delete" is the value btDeletePatient_ServerClick leaves behind, so a save after a
            ' delete attempt is also refused for an expired patient. New saves skip this check.
            If hfeditpatient.Value = "edit" Or hfeditpatient.Value = "Delete" Then
                id_status = ""
                _registrationBLL = New RegistrationBLL()
                id_status = _registrationBLL.CheckDeathOfPatient(txtPatientNo.Value, 0)
                If Not id_status = "0" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Patient expired. Cannot edit');", False)
                    DdlStatus.Enabled = False
                    txtDeathDate.Disabled = True
                    _genFun.RunScript(Me, " $('#lblDeath').css('visibility', 'visible');", True)
                    _genFun.RunScript(Me, " $('#txtDeathDate').css('visibility', 'visible');", True)
                    Exit Sub
                End If
            End If


            DeathEntryDet = LoadPatientDetails()
            Dim dtpDischargeDate As Date
            ' The discharge date is parsed again from the trimmed text, separately from the parses
            ' used in validation.
            _genFun.ConvertToDate(txtDate.Value.Trim, dtpDischargeDate, dateFormat)

            Dim saveResult As String
            ' Result codes: "" means saved, "D" means a future discharge time, "P" means pending
            ' requests remain, and anything else is a generic failure.
            saveResult = _DischargeEntryBLL.SaveDischargeEntry(DeathEntryDet, statusValue, UsCode, Ipno, Sl, dtpDischargeDate, hfdocode.Value, hfbdcode.Value, HoCode, isedit, txtPatientNo.Value, hdnreason.Value)
            If saveResult = "" Then
                _genFun.RunScript(Me, "ShowError('Info','Data saved successfully');", False)
                txtDate.Disabled = False
                DdlStatus.Enabled = True
                btDelete.Enabled = False
                If mode = "DischargeRequisition" Then
                    ' In DischargeRequisition mode the page sits inside a parent dialog, so the
                    ' parent's CallingPageDiv dialog is closed. The script key combines a
                    ' timestamp with Rnd so that several registrations in one request do not
                    ' collide, since a repeated type and key would be ignored.
                    ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), "window.parent.$('#CallingPageDiv').dialog('close')", True)
                    _genFun.RunScript(Me, "redirectToPage();", False)
                End If
                ClearFields()
                txtPatientNo.Value = ""
                BindRequisitionTreeview()
                txtPatientNo.Focus()
            ElseIf saveResult = "D" Then
                ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), "ShowError('Warning','Discharge time cannot be future time')", True)
            ElseIf saveResult = "P" Then
                ' The tree is rebound before the warning so the blocking pending requests appear
                ' in it.
                BindRequisitionTreeview()
                ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), "ShowError('Warning','Please cancel pending request')", True)
            Else
                ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), "ShowError('Warning','Data cannot be saved')", True)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

End Class
