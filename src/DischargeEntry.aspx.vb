' Drives the inpatient discharge entry page: it loads a patient's discharge data and a tree of
' that patient's pharmacy, refund, procedure and surgery requisitions grouped by status. Page_Load
' sets a default date and can seed the patient from the query string, either from a discharge
' requisition or from a death entry. It then pulls inpatient parameters into hidden fields on
' every request. Selecting a tree node picks a detail loader from the status code stored in the
' node's ancestors and records cancel and pending flags in hidden fields for client script. The
' cancel button cancels the selected request and rebuilds the tree. The edit button re-searches a
' patient and, depending on death and DMC records, stops the edit or locks the date and status
' inputs.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.SqlDataLayer
Imports System.Web


Partial Class IP_DischargeEntry
    Inherits System.Web.UI.Page

    Protected WithEvents btneditPatient As HtmlInputButton
    Protected WithEvents btCancel As HtmlInputButton
    Protected WithEvents btdelpt As HtmlInputButton
    Protected WithEvents btDeletePatient As HtmlInputButton
    ''' <summary>
    ''' Hidden fields carry server-set values to client script and back on postback; HdIpno holds
    ''' the current admission number, which btneditPatient_ServerClick re-reads into IpNo after its
    ''' search.
    ''' </summary>
    Protected WithEvents HdIpno As HiddenField
    Protected WithEvents HdSlno As HiddenField
    Protected WithEvents hfbilledstatus As HiddenField
    Protected WithEvents HdDischargedate As HiddenField
    Protected WithEvents hfdrslno As HiddenField
    Protected WithEvents hfbmcslno As HiddenField
    Protected WithEvents hfcanslno As HiddenField
    Protected WithEvents hfcantext As HiddenField
    Protected WithEvents hfpatientsearch As HiddenField
    Protected WithEvents hfeditpatient As HiddenField
    Protected WithEvents hdnreason As HiddenField
    Protected WithEvents hfisdeathentry As HiddenField
    Protected WithEvents hfdmcslno As HiddenField
    Protected WithEvents hfCancelStatus As HiddenField
    Protected WithEvents hfPendingStatus As HiddenField
    Protected WithEvents hfgracedays As HtmlInputHidden
    Protected WithEvents txtPatientSearch As HtmlInputText
    Protected WithEvents PatientSearch As HtmlGenericControl
    Protected WithEvents txtPatientReason As TextBox
    Protected WithEvents UPDpanel As UpdatePanel
    Protected WithEvents Form1 As HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not IsPostBack Then
                ' Default discharge time is the server clock as day/month/year plus a 12-hour time
                ' with an AM/PM designator; the invariant culture keeps that designator and the
                ' separators the same whatever the server culture is.
                txtDate.Value = DateTime.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " " & DateTime.Now.ToString("hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                ' In VB a missing key (Nothing) compares equal to "", so this branch runs only
                ' when a non-empty admission number arrives in the request.
                If Request("IpAdmissNo") <> "" Then

                    IpNo = Request("IpAdmissNo")
                    Me.HdIpno.Value = Request("IpAdmissNo")
                    Dim reason As String

                    ptNo = Request("ptno")
                    mode = "DischargeRequisition"
                    reason = Request("reason")
                    SearchPatient(ptNo, Me.HdIpno.Value, False)
                    ' The reason must match an item of DdlStatus; an unknown value makes the
                    ' setter throw, which the Catch below logs, and the rest of the load is
                    ' skipped.
                    DdlStatus.SelectedValue = reason
                    btDelete.Enabled = False

                    txtPatientNo.Value = ptNo
                End If
                ' This check is independent of the one above, so if both keys arrive both branches
                ' run, and the death-entry values, written last, win.
                If Request("from") = "DeathEntry" Then
                    IpNo = Request("Ipno")
                    Me.HdIpno.Value = Request("Ipno")
                    ptNo = Request("ptno")

                    SearchPatient(ptNo, Me.HdIpno.Value, False)

                    btDelete.Enabled = False
                    txtPatientNo.Value = ptNo
                    ' Status "E" is the death status: it shows the death-date fields further down
                    ' and is locked here so the death-entry caller's choice cannot change.
                    DdlStatus.SelectedValue = "E"
                    DdlStatus.Enabled = False

                End If
                ' hidCdate holds only the date part, with no time, for client-side comparison.
                hidCdate.Value = DateTime.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                If Not Request("FBRequest") = "Y" And tvwDischarge.Nodes.Count > 4 Then
                    ' Runs only on first load and depends on the tree's node order: the fifth
                    ' top-level node is removed unless FBRequest=Y, unless SearchPatient's
                    ' ClearTreeNodes has removed it already.
                    tvwDischarge.Nodes.RemoveAt(4)
                End If
            End If

            ' Runs on every request, postbacks included; only the first row is read, and when no
            ' row comes back the hidden fields keep the values they already posted with.
            _dt = _DischargeEntryBLL.GetIpParamDetails()
            If _dt.Rows.Count > 0 Then
                hfisdeathentry.Value = _dt.Rows(0)("IPC_DEATHDETLS_DISCENTRY").ToString()
                hfgracedays.Value = _dt.Rows(0)("IPN_DAYS").ToString()
            End If
            ' Client scripts are registered again on each request, so the date picker and
            ' death-field visibility are re-applied after every postback.
            _genFun.RunScript(Me, "DrawPicker();", True)

            ' CSS visibility, not display, is used, so the hidden death label and date box still
            ' take up their space in the layout.
            If DdlStatus.SelectedValue = "E" Then
                _genFun.RunScript(Me, " $('#lblDeath').css('visibility', 'visible');", True)
                _genFun.RunScript(Me, " $('#txtDeathDate').css('visibility', 'visible');", True)
            Else
                _genFun.RunScript(Me, " $('#lblDeath').css('visibility', 'hidden');", True)
                _genFun.RunScript(Me, " $('#txtDeathDate').css('visibility', 'hidden');", True)
            End If
            ' Runs after the query-string branches on every request. DdlStatus is unlocked on
            ' postbacks only, so the lock set on the first load (death entry) stands.
            txtDate.Disabled = False
            If IsPostBack Then DdlStatus.Enabled = True
            txtPatientNo.Focus()
            ' Called last, after the date box and status list have been unlocked above.
            EditDelRights()
        Catch ex As Exception
            ' Errors are logged and swallowed, so the page still renders with whatever state was
            ' reached before the failure.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    Protected Sub btPatientSearch_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btPatientSearch.ServerClick
        Try
            ' Empty patient and admission numbers are passed, leaving SearchPatient to work from
            ' what the user typed; the edit flag is False.
            SearchPatient("", "", False)

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")

        End Try

    End Sub
    ''' <summary>
    ''' A node's status code comes from its parent (leaf request) or grandparent (request with child
    ''' nodes). Example: leaf text "1045-..." under a node valued "Ppen" gives hfCancelStatus "N",
    ''' hfPendingStatus "Pending", serial "1045" and the pharmacy loader.
    ''' </summary>
    Protected Sub tvwDischarge_SelectedNodeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tvwDischarge.SelectedNodeChanged
        Try

            Dim strslno As String = ""
            Dim strreqno As String = ""
            Dim strstatus As String = ""
            Dim selectednode As TreeNode
            selectednode = DirectCast(sender, TreeView).SelectedNode
            ' A top-level node selects no request, so the patient summary is shown instead of the
            ' request detail panel.
            If (selectednode.Parent Is Nothing) Then
                PatientDetails.Visible = True
                ptVisit.Visible = False
                Exit Sub

            ElseIf (tvwDischarge.SelectedNode.ChildNodes.Count = 0) Then

                ' A childless node with one of these captions is an empty status group, not a
                ' request.
                If (tvwDischarge.SelectedNode.Text = "Completed" Or tvwDischarge.SelectedNode.Text = "Pending" Or tvwDischarge.SelectedNode.Text = "Cancelled" Or tvwDischarge.SelectedNode.Text = "Requested" Or tvwDischarge.SelectedNode.Text = "Acknowledged" Or tvwDischarge.SelectedNode.Text = "Scheduled") Then
                    PatientDetails.Visible = True
                    ptVisit.Visible = False
                    Exit Sub
                Else
                    strstatus = tvwDischarge.SelectedNode.Parent.Value
                    hfcantext.Value = strstatus

                End If

            Else

                strstatus = tvwDischarge.SelectedNode.Parent.Parent.Value
                hfcantext.Value = strstatus
            End If

            ' Only these four cancelled-group codes set the flag to "Y"; any other code, including
            ' an empty one, gives "N".
            If strstatus = "pcan" Or strstatus = "Mrcan" Or strstatus = "Prcan" Or strstatus = "SrCan" Then
                hfCancelStatus.Value = "Y"
            Else
                hfCancelStatus.Value = "N"
            End If

            ' Scheduled surgeries get their own marker, "SchPending", so client script can treat
            ' them apart from the other pending groups.
            If strstatus = "Ppen" Or strstatus = "Mrpen" Or strstatus = "Prpen" Or strstatus = "Srpen" Or strstatus = "SrReq" Or strstatus = "Srack" Then
                hfPendingStatus.Value = "Pending"
            ElseIf strstatus = "Srsch" Then
                hfPendingStatus.Value = "SchPending"
            Else
                hfPendingStatus.Value = ""
            End If

            If strstatus = "Ph" Or strstatus = "Ppen" Or strstatus = "pcan" Or strstatus = "Pcom" Then
                strreqno = tvwDischarge.SelectedNode.Text.Trim()
                ' The serial is the text before the first hyphen; text with no hyphen is passed
                ' whole.
                strslno = strreqno.Split("-")(0)
                PatientDetails.Visible = False
                ptVisit.Visible = True
                GetPharmacyRequisitionPendingDetails(strslno)

            ElseIf strstatus = "Mr" Or strstatus = "Mrcom" Or strstatus = "Mrpen" Or strstatus = "Mrcan" Then
                strreqno = tvwDischarge.SelectedNode.Text.Trim()
                strslno = strreqno.Split("-")(0)
                PatientDetails.Visible = False
                ptVisit.Visible = True
                GetPharmacyRefundRequisitionPendingDetails(strslno)
            ElseIf strstatus = "Pr" Or strstatus = "Prcom" Or strstatus = "Prpen" Or strstatus = "Prcan" Then
                strreqno = tvwDischarge.SelectedNode.Text.Trim()
                strslno = strreqno.Split("-")(0)
                PatientDetails.Visible = False
                ptVisit.Visible = True

                GetProcedureRequisitionPendingDetails(strslno)
            ElseIf strstatus = "Sr" Or strstatus = "Srcom" Or strstatus = "SrCan" Then

                ' For surgery the roles swap: the parent node's value is the serial, and the text
                ' prefix (kept in strstatus) is passed as the first argument. Example: text
                ' "12-ABC" under a parent valued "77" calls the loader with ("12", "77").
                strslno = tvwDischarge.SelectedNode.Parent.Value
                strreqno = tvwDischarge.SelectedNode.Text.Trim()
                strstatus = strreqno.Split("-")(0)
                PatientDetails.Visible = False
                ptVisit.Visible = True

                GetCompletedSurgeryRequisitionSurgeryDetails(strstatus, strslno)

            ElseIf strstatus = "Srpen" Or strstatus = "SrReq" Then
                strslno = tvwDischarge.SelectedNode.Parent.Value
                strreqno = tvwDischarge.SelectedNode.Text.Trim()
                strstatus = strreqno.Split("-")(0)
                PatientDetails.Visible = False
                ptVisit.Visible = True

                GetCompletedSurgeryRequisitionSurgeryDetails(strstatus, strslno)
            ElseIf strstatus = "Srpen" Or strstatus = "Srack" Then
                strslno = tvwDischarge.SelectedNode.Parent.Value
                strreqno = tvwDischarge.SelectedNode.Text.Trim()
                strstatus = strreqno.Split("-")(0)
                PatientDetails.Visible = False
                ptVisit.Visible = True

                GetCompletedSurgeryRequisitionSurgeryDetails(strstatus, strslno)
            ElseIf strstatus = "Srpen" Or strstatus = "Srsch" Then
                strslno = tvwDischarge.SelectedNode.Parent.Value
                strreqno = tvwDischarge.SelectedNode.Text.Trim()
                strstatus = strreqno.Split("-")(0)
                PatientDetails.Visible = False
                ptVisit.Visible = True

                GetCompletedSurgeryRequisitionSurgeryDetails(strstatus, strslno)
            ElseIf strstatus = "SrCan" Then
                strslno = tvwDischarge.SelectedNode.Parent.Value
                strreqno = tvwDischarge.SelectedNode.Text.Trim()
                strstatus = strreqno.Split("-")(0)
                PatientDetails.Visible = False
                ptVisit.Visible = True

                GetCompletedSurgeryRequisitionSurgeryDetails(strstatus, strslno)

            End If
            ' Re-selecting the node keeps it highlighted after the postback.
            selectednode.Selected = True
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")

        End Try
    End Sub
    Protected Sub btCancel_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCancel.ServerClick
        Try
            Dim strStatus As String = ""
            Dim strslno As String = ""
            Dim strreqno As String = ""

            If tvwDischarge.SelectedNode Is Nothing Then
                _genFun.RunScript(Me, "ShowError('Warning','Please select the item for cancel');", False)
                tvwDischarge.Focus()
                Exit Sub
            ElseIf Not tvwDischarge.SelectedNode Is Nothing Then
                ' A top-level node, or one whose parent is at depth 0, is a category node, not a
                ' request, so nothing is cancelled.
                If tvwDischarge.SelectedNode.Parent Is Nothing OrElse tvwDischarge.SelectedNode.Parent.Depth = 0 Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please select the text for cancel');", False)
                    tvwDischarge.Focus()
                    Exit Sub
                End If
            End If

            If Not tvwDischarge.SelectedNode.Parent.Value = "" Then

                ' These three surgery codes are sent whole; every other code is cut to its first
                ' two characters, so "Ppen" becomes "Pp" and "Mrcan" becomes "Mr".
                If tvwDischarge.SelectedNode.Parent.Value = "SrReq" Or tvwDischarge.SelectedNode.Parent.Value = "Srack" Or tvwDischarge.SelectedNode.Parent.Value = "Srsch" Then
                    strStatus = tvwDischarge.SelectedNode.Parent.Value
                Else
                    strStatus = tvwDischarge.SelectedNode.Parent.Value.Substring(0, 2)
                End If

            End If
            strreqno = tvwDischarge.SelectedNode.Text.Trim()
            ' The request serial is the text before the first hyphen; an empty serial skips the
            ' cancel entirely.
            strslno = strreqno.Split("-")(0)

            If strslno <> "" Then
                ' The session's user code is recorded as the canceller, and the tree is then
                ' rebuilt from the data layer so it shows the new state.
                _DischargeEntryBLL.CancelDischargeRequest(strslno, strStatus, Session("UserCode"))
                BindRequisitionTreeview()

                PatientDetails.Visible = True
                ptVisit.Visible = False
            End If
        Catch ex As Exception
            ' Logs through the application-settings writer with the exception source instead of
            ' the request URL.
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Exception Name: " & ex.Message & " Exception Source : " & ex.Source, Nothing, "", "")

        End Try

    End Sub

    Protected Sub btneditPatient_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btneditPatient.ServerClick
        Try
            Dim dischargeIpNo As String = ""
            Dim strdmcslno As String = ""
            Dim deathslno As String = ""
            Dim patientNo As String = txtPatientSearch.Value
            ' The typed patient number is normalised and written back to the box, so the search
            ' and the later lookups all use the converted form.
            patientNo = New PatientBLL().PatientNumberConvert(patientNo.Trim())
            txtPatientSearch.Value = patientNo
            If txtPatientSearch.Value <> "" Then
                isedit = True

                If isedit = True Then
                    ' The "edit" marker lets client script and later postbacks tell an edit load
                    ' from a fresh search.
                    hfeditpatient.Value = "edit"
                End If

                SearchPatient(txtPatientSearch.Value, IpNo, isedit)
            End If

            ' Runs even when the search box is empty; an empty or "0" result clears the form and
            ' tree, shows a warning and stops before any death or DMC check.
            dischargeIpNo = _DischargeEntryBLL.GettingDischargeIpNo(txtPatientSearch.Value)
            If (dischargeIpNo = "" Or dischargeIpNo = "0") Then
                _genFun.RunScript(Me, "ShowError('Warning','Discharge not found');", False)
                btDelete.Enabled = False
                ClearFields()
                txtPatientNo.Value = ""
                tvwDischarge.Dispose()
                ' Setting a null data source and binding empties the tree before
                ' BindRequisitionTreeview repopulates it.
                tvwDischarge.DataSource = Nothing
                tvwDischarge.DataBind()
                txtPatientNo.Focus()
                BindRequisitionTreeview()
                Exit Sub
            End If

            ' IpNo is re-read from HdIpno after the search, replacing the value that was passed
            ' into SearchPatient.
            IpNo = HdIpno.Value
            deathslno = _DischargeEntryBLL.GetDrSlNoForDeletion(IpNo)
            ' "0" means no death record. A non-zero backlog count shows a warning and stops the
            ' edit.
            If (deathslno.Trim() <> "0") Then
                Dim Transblcklogslno As String = _DischargeEntryBLL.GetTransblcklogCountDetails(IpNo)
                If (Transblcklogslno.Trim() <> "0") Then
                    _genFun.RunScript(Me, "ShowError('Warning','Death Entry Already Started in OP For This Patient, Editing Not Possible');", False)
                    txtPatientNo.Focus()
                    Exit Sub
                End If

            End If


            ' A non-zero DMC serial locks the discharge date, status list and death date and shows
            ' the diagnosis; "0" unlocks all three.
            strdmcslno = _DischargeEntryBLL.GetDmcSlnoForIPPATIENT(txtPatientNo.Value, IpNo)
            If (strdmcslno.Trim() <> "0") Then
                txtDate.Disabled = True
                DdlStatus.Enabled = False
                _genFun.RunScript(Me, " $('#txtDeathDate').attr('disabled', 'disabled');", True)
                _genFun.RunScript(Me, "ShowDiagnosis();", True)

            Else
                txtDate.Disabled = False
                DdlStatus.Enabled = True
                _genFun.RunScript(Me, " $('#txtDeathDate').removeAttr('disabled', 'disabled');", True)
            End If

            ' Closes the jQuery UI dialog that holds the patient search box once the patient has
            ' been loaded.
            _genFun.RunScript(Me, " $(PatientSearch).closest('.ui-dialog-content').dialog('close');", True)
            ' Re-applied at the end because the branches above change which inputs are enabled.
            EditDelRights()
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")

        End Try
    End Sub


End Class
