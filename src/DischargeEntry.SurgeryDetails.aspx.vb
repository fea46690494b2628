Imports System.Data.SqlClient
Imports System.Text
Imports Cylaza.Mediware.CAS.SqlDataLayer
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core

Partial Class IP_DischargeEntry

    Inherits System.Web.UI.Page

#Region "Controls"

    ''' <summary>
    ''' Patient, room, bed, doctor, reason and approval inputs. ClearFields blanks each input
    ''' declared in this region, so nothing from the previous patient survives a new search.
    ''' </summary>
    Protected WithEvents txtSalutation As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents hfsacode As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtPatientName As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtAddress1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtAddress2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtAddress3 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtAddress4 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtCity As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtNationality As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtOccupation As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtPincode As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtPhone As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' These are server TextBox controls, so ClearFields resets them through Text, while the Html
    ''' inputs in this region are reset through Value.
    ''' </summary>
    Protected WithEvents txtCategory As System.Web.UI.WebControls.TextBox
    Protected WithEvents hfRoomCategory As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtBed As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBed2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents hfnscode As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtDoctor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtReason As System.Web.UI.WebControls.TextBox
    Protected WithEvents hfreason As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtApprovalNo As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtApprovalDt As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' PatientDetails and ptVisit are shown alternately. SearchPatient shows PatientDetails and
    ''' hides ptVisit, and the empty-result branches of the surgery view below do the same, which
    ''' returns the user to the patient form.
    ''' </summary>
    Protected WithEvents PatientDetails As System.Web.UI.HtmlControls.HtmlGenericControl

#End Region

#Region "User defined Functions"

    ''' <summary>
    ''' Renders one surgery requisition into ptVisit as HTML, chosen by survalue. "Srcom" shows the
    ''' requested and completed-surgery sections, "SrReq" and "Srack" show only the requested
    ''' section, "Srsch" shows the requested and scheduled sections, and "SrCan" shows the requested
    ''' section under a cancelled heading. Any other survalue still runs the three lookups but
    ''' renders nothing. prslno is the key for every lookup.
    ''' </summary>
    Private Sub GetCompletedSurgeryRequisitionSurgeryDetails(Optional ByVal prslno As String = "", Optional ByVal survalue As String = "")
        Try
            Dim dtRequestedDetails As New DataTable
            Dim dtSurgeryDetails As New DataTable
            Dim dtScheduledDetails As New DataTable

            ' One builder collects every section of the chosen branch. Nothing reaches the page
            ' until it is assigned to ptVisit.InnerHtml.
            Dim SBsurgery As New StringBuilder()
            Dim _HospitalDto As HospitalDto
            Dim _hospitalBll As New HospitalBLL()
            Dim _Criteria As New Criteria()
            ' The hospital record is read before the patient-number check. If Retrieve yields
            ' nothing, indexing (0) throws, and the catch ends the method with nothing rendered.
            _HospitalDto = _hospitalBll.Retrieve(_Criteria)(0)
            'get patient details
            _genFun.RunScript(Me, "GetPatientDetails();", True)
            ' An empty patient number stops here with a warning, leaving ptVisit and its
            ' visibility as they were. The GetPatientDetails script above has already been
            ' requested by then.
            If (txtPatientNo.Value = "") Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter patient ID');", False)
                txtPatientNo.Focus()
                Return
            ElseIf Not (txtPatientNo.Value = "") Then
                dtRequestedDetails = _DischargeEntryBLL.GetCompletedSurgeryRequisitionRequestedDetails(prslno.Trim)
                dtSurgeryDetails = _DischargeEntryBLL.GetCompletedSurgeryRequisitionSurgeryDetails(prslno.Trim)
                dtScheduledDetails = _DischargeEntryBLL.GetScheduledSurgeryRequisitionSurgeryDetails(prslno.Trim)
                ' The request number is stored untrimmed in hfcanslno, while the lookups used the
                ' trimmed form. For example, " 123 " is queried as "123" but kept as " 123 ".
                hfcanslno.Value = prslno.ToString()
            End If

            ' Only the requested, acknowledged and scheduled codes get a status word here. The
            ' completed and cancelled branches write their own fixed status text, so requestStatus
            ' stays empty for them.
            Dim requestStatus As String = ""

            If survalue = "SrReq" Then
                requestStatus = "Requested"
            ElseIf survalue = "Srack" Then
                requestStatus = "Acknowledged"
            ElseIf survalue = "Srsch" Then
                requestStatus = "Scheduled"
            End If
            'If Surgery completed then retrieve data

            If survalue = "Srcom" Then
                ' The completed view gives up only when both the request and surgery tables are
                ' empty. With just one of them present, only that section is rendered; for
                ' example, no request row but one surgery row yields only the Surgery Information
                ' section.
                If (dtRequestedDetails.Rows.Count = 0 And dtSurgeryDetails.Rows.Count = 0) Then
                    ' This falls back to the patient form with focus on the patient number.
                    ' ptVisit's earlier InnerHtml is not cleared, only hidden.
                    PatientDetails.Visible = True
                    ptVisit.Visible = False
                    txtPatientNo.Focus()
                    Return
                End If

                ' colnstatus and billno are never given a value in this method, so their cells
                ' render empty and only hold the column layout.
                Dim colnstatus As String = ""
                Dim priority As String = ""
                Dim billno As String = ""

                colnstatus = ""

                ' Priority codes map "L" to Low and "H" to High. Any other code, or a missing
                ' request row, leaves the priority cell empty.
                If dtRequestedDetails.Rows.Count > 0 Then
                    If dtRequestedDetails.Rows(0).Item("SRC_PRIORITY").ToString = "L" Then
                        priority = "Low"
                    ElseIf dtRequestedDetails.Rows(0).Item("SRC_PRIORITY").ToString = "H" Then
                        priority = "High"
                    End If
                End If


                SBsurgery.Append("")


                ' Only the first row of each table is rendered, and any further rows from the
                ' lookup are ignored.
                If dtRequestedDetails.Rows.Count > 0 Then

                    SBsurgery.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Surgery Requisition Details</h1>")
                    SBsurgery.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    SBsurgery.AppendLine("    <thead>")
                    SBsurgery.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> Requested Information</th>")
                    SBsurgery.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    ' The Request# cell shows prslno as passed in, untrimmed, rather than the
                    ' trimmed value used for the lookup.
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td style='text-align: left;'>" & prslno & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Request Date :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("RQ_DATE").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("SRC_DESC").ToString & "</th> <th style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                              "<td style='width:0px;text-align: left;'>Date :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("RQ_SURDATE").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")
                    ' In this branch the status cell is the fixed word Completed, independent of
                    ' requestStatus.
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Status :</td><td style='text-align: left;'>Completed</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Priority :</td><td style='text-align: left;'>" & priority & "</td></tr>")

                    SBsurgery.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("USC_NAME").ToString & "</td> <td style='text-align: left;'>" & billno & "</td>" &
                                                               "</td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("OUC_DESC").ToString & "</td></tr>")

                    SBsurgery.AppendLine("      <tr ><td colspan='8'><div style='width:100%;border: 1px solid;'></div></td></tr>")

                End If
                ' The surgery section takes theater, surgery date, description, hours and doctor
                ' from the first row of the completed-surgery table.
                If dtSurgeryDetails.Rows.Count > 0 Then


                    SBsurgery.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'>Surgery Information</th>")
                    SBsurgery.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    SBsurgery.AppendLine("    <thead>")
                    SBsurgery.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Theater :</td><td style='text-align: left;'>" & dtSurgeryDetails.Rows(0).Item("THC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Surgery Date. :</td><td style='padding-right:139px;text-align: left;'>" & dtSurgeryDetails.Rows(0).Item("SRD_DATE").ToString & "</td></tr>")

                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & dtSurgeryDetails.Rows(0).Item("SRC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Hour :</td><td style='text-align: left;'>" & dtSurgeryDetails.Rows(0).Item("SRN_HOURS").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td  style='text-align: left;'>" & dtSurgeryDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")

                End If
                ' The closing divider row and table end are appended whether one or both sections
                ' were built.
                SBsurgery.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                SBsurgery.AppendLine("        </tbody></table>")

                ' InnerHtml is replaced wholesale, so output from an earlier request never mixes
                ' in. This method does not itself set ptVisit visible.
                ptVisit.InnerHtml = SBsurgery.ToString()
            ElseIf survalue = "SrReq" Or survalue = "Srack" Then
                If (dtRequestedDetails.Rows.Count > 0) Then


                    Dim colnstatus As String = ""
                    Dim priority As String = ""
                    Dim billno As String = ""

                    colnstatus = ""

                    ' Row 0 can be read directly here because this block runs only when the
                    ' request table has rows.
                    If dtRequestedDetails.Rows(0).Item("SRC_PRIORITY").ToString = "L" Then
                        priority = "Low"
                    ElseIf dtRequestedDetails.Rows(0).Item("SRC_PRIORITY").ToString = "H" Then
                        priority = "High"
                    End If


                    SBsurgery.Append("")



                    SBsurgery.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Surgery Requisition Details</h1>")
                    SBsurgery.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    SBsurgery.AppendLine("    <thead>")
                    SBsurgery.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> Requested Information</th>")
                    SBsurgery.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td style='text-align: left;'>" & prslno & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Request Date :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("RQ_DATE").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("SRC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                              "<td style='width:0px;text-align: left;'>Surgery Date :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("RQ_SURDATE").ToString & "</td></tr>")

                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")
                    ' Status shows requestStatus, so "SrReq" renders Requested and "Srack" renders
                    ' Acknowledged.
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Status :</td><td style='text-align: left;'>" & requestStatus & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Priority :</td><td style='text-align: left;'>" & priority & "</td></tr>")

                    SBsurgery.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("USC_NAME").ToString & "</td> <td style='text-align: left;'>" & billno & "</td>" &
                                                               "</td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("OUC_DESC").ToString & "</td></tr>")

                    SBsurgery.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")


                    SBsurgery.AppendLine("        </tbody></table>")

                    ptVisit.InnerHtml = SBsurgery.ToString()
                Else

                    ' Without a request row nothing is rendered for these codes, and the page
                    ' falls back to the patient form as in the empty cases of the other branches.
                    PatientDetails.Visible = True
                    ptVisit.Visible = False
                    txtPatientNo.Focus()
                    Return

                End If
            ElseIf survalue = "Srsch" Then
                ' The scheduled view needs at least one of the request or scheduled tables. With
                ' both empty it returns to the patient form.
                If (dtRequestedDetails.Rows.Count = 0 And dtScheduledDetails.Rows.Count = 0) Then
                    PatientDetails.Visible = True
                    ptVisit.Visible = False
                    txtPatientNo.Focus()
                    Return
                End If

                Dim colnstatus As String = ""
                Dim priority As String = ""
                Dim billno As String = ""

                colnstatus = ""

                If dtRequestedDetails.Rows.Count > 0 Then
                    If dtRequestedDetails.Rows(0).Item("SRC_PRIORITY").ToString = "L" Then
                        priority = "Low"
                    ElseIf dtRequestedDetails.Rows(0).Item("SRC_PRIORITY").ToString = "H" Then
                        priority = "High"
                    End If
                End If


                SBsurgery.Append("")


                'If Surgery Scheduled and prerequisite acknowledged or only Prerequisite acknowledged then retrieve below data

                If dtRequestedDetails.Rows.Count > 0 Then

                    SBsurgery.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Surgery Requisition Details</h1>")
                    SBsurgery.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    SBsurgery.AppendLine("    <thead>")
                    SBsurgery.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> Requested Information</th>")
                    SBsurgery.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    ' In this branch the text values are trimmed before rendering, except the
                    ' surgery date. Leading or trailing spaces from the tables therefore vanish
                    ' here but show in the other branches.
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td style='text-align: left;'>" & prslno & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Request Date :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("RQ_DATE").ToString.Trim & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("SRC_DESC").ToString.Trim & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Surgery Date :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("RQ_SURDATE").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("DOC_NAME").ToString.Trim & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Status :</td><td style='text-align: left;'>" & requestStatus & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Priority :</td><td style='text-align: left;'>" & priority & "</td></tr>")

                    SBsurgery.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("USC_NAME").ToString.Trim & "</td> <td style='text-align: left;'>" & billno & "</td>" &
                                                               "</td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("OUC_DESC").ToString.Trim & "</td></tr>")

                    SBsurgery.AppendLine("      <tr ><th colspan='8'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                End If
                ' The scheduled section reads theater, surgery date, description, booking date,
                ' end date and doctor from the first row of the scheduled table.
                If dtScheduledDetails.Rows.Count > 0 Then


                    SBsurgery.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'>Scheduled Information</th>")
                    SBsurgery.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    SBsurgery.AppendLine("    <thead>")
                    SBsurgery.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Theater :</td><td style='text-align: left;width: 29%'>" & dtScheduledDetails.Rows(0).Item("THC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Surgery Date. :</td><td style='text-align: left;'>" & dtScheduledDetails.Rows(0).Item("TBD_DATE").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td  style='text-align: left;'>" & dtScheduledDetails.Rows(0).Item("SRC_DESC").ToString & "</td></tr>")
                    ' This row pairs BKD_DATE with TBD_ENDDATE as a from/to range.
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Date:</td><td style='text-align: left;'>" & dtScheduledDetails.Rows(0).Item("BKD_DATE").ToString & "</td> <td></td><td style='text-align: left'>To:</td><td style='text-align: left;'>" & dtScheduledDetails.Rows(0).Item("TBD_ENDDATE").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Doctor :</td><td  style='text-align: left;'>" & dtScheduledDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")

                End If
                ' The footer is appended as in the completed branch, even when only one of the two
                ' sections exists.
                SBsurgery.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                SBsurgery.AppendLine("        </tbody></table>")

                ptVisit.InnerHtml = SBsurgery.ToString()

            ElseIf survalue = "SrCan" Then
                ' If Surgery is canceled then retrieve below data
                If (dtRequestedDetails.Rows.Count = 0) Then
                    ' The cancelled view depends only on the request table. With no row it returns
                    ' to the patient form before Rows(0) is read below.
                    PatientDetails.Visible = True
                    ptVisit.Visible = False
                    txtPatientNo.Focus()
                    Return
                End If


                Dim colnstatus As String = ""
                Dim priority As String = ""
                Dim billno As String = ""

                colnstatus = ""

                ' Reading Rows(0) without a count check holds only because of the early return
                ' above.
                If dtRequestedDetails.Rows(0).Item("SRC_PRIORITY").ToString = "L" Then
                    priority = "Low"
                ElseIf dtRequestedDetails.Rows(0).Item("SRC_PRIORITY").ToString = "H" Then
                    priority = "High"
                End If


                SBsurgery.Append("")


                ' The early return guarantees at least one row, so the cancelled markup is always
                ' built once execution reaches here.
                If dtRequestedDetails.Rows.Count > 0 Then

                    ' The heading reads Surgery Cancelled Details and the status is the fixed word
                    ' Cancelled; requestStatus is not used.
                    SBsurgery.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Surgery Cancelled Details</h1>")
                    SBsurgery.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    SBsurgery.AppendLine("    <thead>")
                    SBsurgery.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> Requested Information</th>")
                    SBsurgery.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td style='text-align: left;'>" & prslno & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Request Date:</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("RQ_DATE").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("SRC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Date :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("RQ_SURDATE").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")
                    SBsurgery.AppendLine("      <tr><td style='width:12%;text-align: left;'>Status :</td><td style='text-align: left;'>Cancelled</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Priority :</td><td style='text-align: left;'>" & priority & "</td></tr>")
                    SBsurgery.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("USC_NAME").ToString & "</th> <th style='text-align: left;'>" & billno & "</td>" &
                                                            "</td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & dtRequestedDetails.Rows(0).Item("OUC_DESC").ToString & "</td></tr>")


                    SBsurgery.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                    SBsurgery.AppendLine("        </tbody></table>")

                    ' Here InnerHtml is assigned inside the row check, and after the early return
                    ' that check always passes.
                    ptVisit.InnerHtml = SBsurgery.ToString()
                End If

            End If

        Catch ex As Exception
            ' Any failure, including a column name absent from a table (DataRow.Item throws for
            ' it), is logged and swallowed. ptVisit keeps whatever content it had before the call.
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Exception Name: " & ex.Message & " Exception Source : " & ex.Source)
        End Try
    End Sub
    ''' <summary>
    ''' Empties the leaf lists of tvwDischarge while keeping its fixed category nodes. SearchPatient
    ''' calls it right after ClearFields, so a new patient starts with an empty tree before
    ''' BindRequisitionTreeview fills it. The code assumes a fixed shape: top-level nodes 0 to 3
    ''' each have three children, and node 3's second child has three children of its own.
    ''' </summary>
    Private Sub ClearTreeNodes()
        Try
            ' Indexes are positional, so a node that is missing or moved throws. The catch then
            ' logs it, and every clear after the failing one is skipped.
            tvwDischarge.Nodes(0).ChildNodes(0).ChildNodes.Clear()
            tvwDischarge.Nodes(0).ChildNodes(1).ChildNodes.Clear()
            tvwDischarge.Nodes(0).ChildNodes(2).ChildNodes.Clear()

            tvwDischarge.Nodes(1).ChildNodes(0).ChildNodes.Clear()
            tvwDischarge.Nodes(1).ChildNodes(1).ChildNodes.Clear()
            tvwDischarge.Nodes(1).ChildNodes(2).ChildNodes.Clear()

            tvwDischarge.Nodes(2).ChildNodes(0).ChildNodes.Clear()
            tvwDischarge.Nodes(2).ChildNodes(1).ChildNodes.Clear()
            tvwDischarge.Nodes(2).ChildNodes(2).ChildNodes.Clear()

            tvwDischarge.Nodes(3).ChildNodes(0).ChildNodes.Clear()
            ' Node 3's second child groups three sub-nodes, so their lists are cleared one level
            ' deeper instead of its own.
            tvwDischarge.Nodes(3).ChildNodes(1).ChildNodes(0).ChildNodes.Clear()
            tvwDischarge.Nodes(3).ChildNodes(1).ChildNodes(1).ChildNodes.Clear()
            tvwDischarge.Nodes(3).ChildNodes(1).ChildNodes(2).ChildNodes.Clear()
            tvwDischarge.Nodes(3).ChildNodes(2).ChildNodes.Clear()

            ' Request("FBRequest") looks in the query string, form, cookies and server variables.
            ' Only the exact value "Y" keeps the fifth top-level node and clears its first child's
            ' list.
            If Request("FBRequest") = "Y" Then
                tvwDischarge.Nodes(4).ChildNodes(0).ChildNodes.Clear()
            Else
                ' Otherwise the fifth node is removed from the tree. If there is no node at index
                ' 4 at that point, RemoveAt throws and the catch logs it, after the earlier clears
                ' have already run.
                tvwDischarge.Nodes.RemoveAt(4)
            End If

        Catch ex As Exception
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Exception Name: " & ex.Message & " Exception Source : " & ex.Source)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the patient, admission and discharge inputs to blank. SearchPatient runs it before
    ''' validating, so a rejected patient number leaves an empty form.
    ''' </summary>
    Private Sub ClearFields()
        Try
            txtAdmissionDate.Value = ""
            txtSalutation.Value = ""
            hfsacode.Value = ""
            txtPatientName.Value = ""
            txtAddress1.Value = ""
            txtAddress2.Value = ""
            txtAddress3.Value = ""
            txtAddress4.Value = ""
            txtPhone.Value = ""
            txtNationality.Value = ""
            txtCity.Value = ""
            txtOccupation.Value = ""
            txtDoctor.Text = ""
            hfdocode.Value = ""
            txtCategory.Text = ""
            txtBed.Text = ""
            txtReason.Text = ""
            ' Clearing HdIpno means the pending-request count in SearchPatient can only read an
            ' admission number written after this reset, never one left from the previous patient.
            HdIpno.Value = ""
            txtPincode.Value = ""

            txtCategory.Text = ""
            hfRoomCategory.Value = ""
            txtBed.Text = ""
            hfbdcode.Value = ""
            txtBed2.Text = ""
            hfnscode.Value = ""

            txtReason.Text = ""
            hfreason.Value = ""

            ' txtDate is blanked here, and SearchPatient refills it with the current date and time
            ' only once validation passes.
            txtDate.Value = ""
            ' If selecting "0" throws, the catch ends the method before the death date and
            ' approval fields below are cleared, so this order decides what stays stale.
            DdlStatus.SelectedValue = "0"
            txtDeathDate.Value = ""

            txtApprovalNo.Value = ""
            txtApprovalDt.Value = ""


        Catch ex As Exception
            ' Errors are logged and swallowed, so the caller carries on with a form that may be
            ' only partly cleared.
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Exception Name: " & ex.Message & " Exception Source : " & ex.Source)
        End Try
    End Sub

#End Region

End Class
