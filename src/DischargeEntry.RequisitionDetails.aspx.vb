' Builds a read-only HTML summary of one pending requisition (pharmacy, pharmacy refund or
' procedure) and writes it into the ptVisit container. Each of the three methods takes the same
' path: it asks the client to run GetPatientDetails, stops while txtPatientNo is blank, fetches
' the requisition lines from _DischargeEntryBLL, takes the header values from the first line and
' then emits one table row per line. All three write to the same page fields phname, ddate, usname
' and outlname, to the hidden field hfcanslno and to ptVisit, so the method that ran last decides
' what the page shows. Exceptions are not rethrown; they are written to a text log and the
' container keeps its earlier content.
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Web.HttpServerUtility
Imports System.DateTime
Imports System.Text
Imports System.Web

Imports Cylaza.Sysatro.CAS.SqlDataLayer
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Web.UI

Partial Class IP_DischargeEntry
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Target container for all three methods; each assignment to its InnerHtml replaces the whole
    ''' earlier summary rather than appending to it.
    ''' </summary>
    Protected WithEvents ptVisit As System.Web.UI.HtmlControls.HtmlGenericControl

#Region "Get Pharmacy Requisition Pending Details"
    ''' <summary>
    ''' Renders the pharmacy requisition identified by slno. An empty slno is passed on to the
    ''' lookup as an empty string, so the result depends entirely on what _DischargeEntryBLL returns
    ''' for it.
    ''' </summary>
    Private Sub GetPharmacyRequisitionPendingDetails(Optional ByVal slno As String = "")
        Try
            Dim dtpending As New DataTable
            Dim i As Integer = 0

            Dim SBpending As New StringBuilder

            Dim dtHosInfo As HospitalDto
            Dim hBll As New HospitalBLL
            Dim cri As New Criteria

            ' Takes the first element of the retrieved hospital list; if the lookup fails or
            ' returns nothing to index, the exception goes to the Catch below and ptVisit is left
            ' unchanged.
            dtHosInfo = hBll.Retrieve(cri)(0)

            ' Queued before the patient-ID check, so the client-side GetPatientDetails call is
            ' registered even when the method exits early for a blank ID.
            _genFun.RunScript(Me, "GetPatientDetails();", True)

            ' Guard: with no patient ID the user gets a warning, focus returns to the ID box and
            ' no lookup or rendering happens.
            If txtPatientNo.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter patient ID');", False)
                txtPatientNo.Focus()
                Exit Sub
            End If

            If Me.txtPatientNo.Value <> "" Then
                ' The lookup uses the trimmed number, so "  1234 " and "1234" fetch the same
                ' requisition.
                dtpending = _DischargeEntryBLL.GetPharmacyRequisitionPendingDetails(slno.Trim())
                ' Stores slno exactly as passed (untrimmed) in the hidden field, so a later
                ' postback can see which requisition is on screen.
                hfcanslno.Value = slno
            End If

            Dim sts As String = ""
            Dim denied As String = ""

            SBpending.Append("")
            If dtpending.Rows.Count > 0 Then
                ' The DBNull test comes first because converting DBNull straight to String throws;
                ' a null flag becomes "".
                sts = IIf(IsDBNull(dtpending.Rows(0).Item("DRC_CANCEL")), "", dtpending.Rows(0).Item("DRC_CANCEL"))
                ' Only the flag "C" is translated; any other non-null flag is shown as stored,
                ' e.g. "N" appears as "N" in the status cell.
                If sts = "C" Then
                    sts = "Cancelled"
                End If
                ' These page fields are assigned only when at least one line came back; for an
                ' empty result they keep whatever values an earlier call left in them.
                phname = dtpending.Rows(0).Item("phname").ToString
                ddate = dtpending.Rows(0).Item("DRD_DATE").ToString
                usname = dtpending.Rows(0).Item("USC_NAME").ToString
                outlname = dtpending.Rows(0).Item("OUC_DESC").ToString
            End If

            ' The heading and header rows are written whether or not lines were found, so an empty
            ' result still shows the frame with blank or earlier values.
            SBpending.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Medicine Requisition Details</h1>")
            ' Every database value inserted into the markup goes through HtmlEncode, so characters
            ' such as < or & in a name appear as text instead of changing the page structure.
            SBpending.AppendLine("<h2 colspan='3' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> " & HttpUtility.HtmlEncode(phname) & "</h2>")
            SBpending.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")
            SBpending.AppendLine("    <thead>")
            SBpending.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
            ' The status cell sits between the request number and the date; for a cancelled
            ' requisition it shows "Cancelled" in red.
            SBpending.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td text-align: left;>" & HttpUtility.HtmlEncode(slno) & "</td> <td style='text-align: center;color: red;'>" & HttpUtility.HtmlEncode(sts) & "</td><td style='width:0px;text-align: left;'>Request Date. :</td><td style='text-align: left;'>" & HttpUtility.HtmlEncode(ddate) & "</td></tr>")
            SBpending.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & HttpUtility.HtmlEncode(usname) & "</td> <td style='text-align: left;'>" & denied & "</td></td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & HttpUtility.HtmlEncode(outlname) & "</td></tr>")
            SBpending.AppendLine("      <tr ><td colspan='8'><div style='width:100%;border: 1px solid;'></div></td></tr>")

            SBpending.AppendLine("        <td align='left' style='width:2px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Sl#</td>")
            SBpending.AppendLine("        <td  align='left' style='width:5px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Bill#</td>")
            SBpending.AppendLine("        <td  align='left' style='width:5px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Medicine Name</td>")
            SBpending.AppendLine("        <td  align='left' style='width:5px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Qty</td>")
            SBpending.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
            SBpending.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
            SBpending.AppendLine("      </tr>")

            SBpending.AppendLine("     </thead>")
            SBpending.AppendLine("     <tbody >")
            ' The body is filled only when lines exist; the header values above were read from the
            ' first line, on the assumption that every line shares them.
            If dtpending.Rows.Count > 0 Then
                For Each row As DataRow In dtpending.Rows
                    ' The counter is raised before it is written, so numbering starts at 1: three
                    ' lines give serials 1, 2 and 3.
                    i = i + 1
                    SBpending.AppendLine("<tr>")
                    SBpending.AppendLine("<td style='width:2px;text-align:left;'>" & i & "</td>")
                    ' Convert.ToString turns a DBNull cell into an empty string, so missing bill
                    ' numbers or quantities render as empty cells instead of failing.
                    SBpending.AppendLine("<td style='width:5px;text-align:left;color: red;'>" & HttpUtility.HtmlEncode(Convert.ToString(row("BMC_SLNO"))) & "</td>")
                    SBpending.AppendLine("<td style='width:300px;text-align:left;color: red;'>" & HttpUtility.HtmlEncode(Convert.ToString(row("MEDNAME"))) & "</td>")
                    SBpending.AppendLine("<td style='width:100px;text-align:left;'>" & HttpUtility.HtmlEncode(Convert.ToString(row("DRN_QTY"))) & "</td>")
                    SBpending.AppendLine("</tr>")
                Next
                ' The closing separator rule is added only after at least one line, so an empty
                ' result ends right after the column headings.
                SBpending.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                SBpending.AppendLine("        </tbody></table>")
                ptVisit.InnerHtml = SBpending.ToString
            Else
                ' Empty result: the table is closed with no body rows and the frame is still
                ' placed in ptVisit.
                SBpending.AppendLine("        </tbody></table>")
                ptVisit.InnerHtml = SBpending.ToString
            End If
        Catch ex As Exception
            ' The log entry names the running method through reflection, so the same text
            ' identifies which of the three methods failed; the exception is swallowed and the
            ' page continues.
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & _
                              MethodInfo.GetCurrentMethod().Name + ", Exception Name: " & _
                              ex.Message & " Exception Source : " & ex.Source, Nothing, "", "")
        End Try
    End Sub
#End Region

    '#10422
#Region "Get Pharmacy Refund Requisition Pending Details"
    ''' <summary>
    ''' Same rendering as the pharmacy requisition, but for refund requisitions, fetched through the
    ''' refund lookup on _DischargeEntryBLL.
    ''' </summary>
    Private Sub GetPharmacyRefundRequisitionPendingDetails(Optional ByVal slno As String = "")
        Try
            Dim dtpending As New DataTable
            Dim i As Integer = 0

            Dim SBpending As New StringBuilder

            Dim dtHosInfo As HospitalDto
            Dim hBll As New HospitalBLL
            Dim cri As New Criteria

            dtHosInfo = hBll.Retrieve(cri)(0)

            _genFun.RunScript(Me, "GetPatientDetails();", True)

            If txtPatientNo.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter patient ID');", False)
                txtPatientNo.Focus()
                Exit Sub
            End If

            If Me.txtPatientNo.Value <> "" Then
                ' Same trimmed lookup and untrimmed hidden-field value as the pharmacy version;
                ' hfcanslno is shared, so it ends up holding whichever number was shown last.
                dtpending = _DischargeEntryBLL.GetPharmacyRefundRequisitionPendingDetails(slno.Trim())
                hfcanslno.Value = slno
            End If

            Dim sts As String = ""
            Dim denied As String = ""

            SBpending.Append("")
            If dtpending.Rows.Count > 0 Then
                ' Null flags become "" for the same reason as in the pharmacy method.
                sts = IIf(IsDBNull(dtpending.Rows(0).Item("DRC_CANCEL")), "", dtpending.Rows(0).Item("DRC_CANCEL"))
                ' Unlike the pharmacy requisition, the refund flag "Y" marks cancellation; a
                ' refund line flagged "C" would show the raw letter "C".
                If sts = "Y" Then
                    sts = "Cancelled"
                End If
                phname = dtpending.Rows(0).Item("phname").ToString
                ddate = dtpending.Rows(0).Item("DRD_DATE").ToString
                usname = dtpending.Rows(0).Item("USC_NAME").ToString
                outlname = dtpending.Rows(0).Item("OUC_DESC").ToString
            End If

            ' The heading text is the only visible difference from the pharmacy layout; columns
            ' and styles match, so changes to one layout usually need mirroring in the other.
            SBpending.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Medicine Refund Requisition Details</h1>")
            SBpending.AppendLine("<h2 colspan='3' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> " & HttpUtility.HtmlEncode(phname) & "</h2>")
            SBpending.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")
            SBpending.AppendLine("    <thead>")
            SBpending.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
            SBpending.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td text-align: left;>" & HttpUtility.HtmlEncode(slno) & "</td> <td style='text-align: center;color: red;'>" & HttpUtility.HtmlEncode(sts) & "</td><td style='width:0px;text-align: left;'>Request Date. :</td><td style='text-align: left;'>" & HttpUtility.HtmlEncode(ddate) & "</td></tr>")
            SBpending.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & HttpUtility.HtmlEncode(usname) & "</td> <td style='text-align: left;'>" & denied & "</td></td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & HttpUtility.HtmlEncode(outlname) & "</td></tr>")
            SBpending.AppendLine("      <tr ><td colspan='8'><div style='width:100%;border: 1px solid;'></div></td></tr>")

            SBpending.AppendLine("        <td align='left' style='width:2px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Sl#</td>")
            SBpending.AppendLine("        <td  align='left' style='width:5px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Bill#</td>")
            SBpending.AppendLine("        <td  align='left' style='width:5px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Medicine Name</td>")
            SBpending.AppendLine("        <td  align='left' style='width:5px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Qty</td>")
            SBpending.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
            SBpending.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
            SBpending.AppendLine("      </tr>")

            SBpending.AppendLine("     </thead>")
            SBpending.AppendLine("     <tbody >")
            ' Lines are numbered from 1 in the order the lookup returns them; no sorting happens
            ' here.
            If dtpending.Rows.Count > 0 Then
                For Each row As DataRow In dtpending.Rows
                    i = i + 1
                    SBpending.AppendLine("<tr>")
                    SBpending.AppendLine("<td style='width:2px;text-align:left;'>" & i & "</td>")
                    SBpending.AppendLine("<td style='width:5px;text-align:left;color: red;'>" & HttpUtility.HtmlEncode(Convert.ToString(row("BMC_SLNO"))) & "</td>")
                    SBpending.AppendLine("<td style='width:300px;text-align:left;color: red;'>" & HttpUtility.HtmlEncode(Convert.ToString(row("MEDNAME"))) & "</td>")
                    SBpending.AppendLine("<td style='width:100px;text-align:left;'>" & HttpUtility.HtmlEncode(Convert.ToString(row("DRN_QTY"))) & "</td>")
                    SBpending.AppendLine("</tr>")
                Next
                SBpending.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                SBpending.AppendLine("        </tbody></table>")
                ptVisit.InnerHtml = SBpending.ToString
            Else
                SBpending.AppendLine("        </tbody></table>")
                ptVisit.InnerHtml = SBpending.ToString
            End If
        Catch ex As Exception
            ' Logged and swallowed like the other methods, leaving ptVisit with whatever it held
            ' before this call.
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & _
                              MethodInfo.GetCurrentMethod().Name + ", Exception Name: " & _
                              ex.Message & " Exception Source : " & ex.Source, Nothing, "", "")
        End Try
    End Sub
#End Region


#Region "Get Procedure Requisition Pending Details"
    ''' <summary>
    ''' Renders the procedure requisition identified by prslno, reading the procedure-specific
    ''' columns PRD_DATE, PRC_CANCEL and PRN_QTY instead of the pharmacy ones.
    ''' </summary>
    Private Sub GetProcedureRequisitionPendingDetails(Optional ByVal prslno As String = "")
        Try
            Dim dtpendingProc As New DataTable
            Dim i As Integer = 0

            Dim SBpending As New StringBuilder

            Dim dtHosInfo As HospitalDto
            Dim hBll As New HospitalBLL
            Dim cri As New Criteria
            ' True when the procedure lookup returned Nothing; both the header read and the body
            ' loop are skipped in that case instead of touching a missing table.
            Dim isDatatable As Boolean
            dtHosInfo = hBll.Retrieve(cri)(0)

            _genFun.RunScript(Me, "GetPatientDetails();", True)

            If txtPatientNo.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter patient ID');", False)
                txtPatientNo.Focus()
                Exit Sub
            End If

            If Me.txtPatientNo.Value <> "" Then
                ' The trimmed number is used for the lookup, and the raw prslno is stored in the
                ' shared hidden field.
                dtpendingProc = _DischargeEntryBLL.GetProcedureRequisitionPendingDetails(prslno.Trim())
                hfcanslno.Value = prslno
            End If

            Dim sts As String = ""
            Dim denied As String = ""

            ' Checked here because this lookup may return Nothing; without the check, reading Rows
            ' would throw and the whole summary would be lost to the Catch.
            isDatatable = IsNothing(dtpendingProc)
            If Not isDatatable Then
                If dtpendingProc.Rows.Count > 0 Then
                    phname = dtpendingProc.Rows(0).Item("phname").ToString
                    ddate = dtpendingProc.Rows(0).Item("PRD_DATE").ToString
                    usname = dtpendingProc.Rows(0).Item("USC_NAME").ToString
                    outlname = dtpendingProc.Rows(0).Item("OUC_DESC").ToString
                    ' The DBNull test avoids a cast failure; the result is then normalised below.
                    sts = IIf(IsDBNull(dtpendingProc.Rows(0).Item("PRC_CANCEL")), "", dtpendingProc.Rows(0).Item("PRC_CANCEL"))
                    ' Unlike the two pharmacy methods, any flag other than "C" is cleared, so the
                    ' status cell is either "Cancelled" or empty, never a raw code.
                    If sts = "C" Then
                        sts = "Cancelled"

                    Else
                        sts = ""
                    End If

                End If

            End If

            SBpending.Append("")
            ' Reset right before use, so the cell after the user name is always empty in this
            ' layout.
            denied = ""
            SBpending.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Procedure Requisition Details</h1>")
            SBpending.AppendLine("<h2 colspan='3' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> " & HttpUtility.HtmlEncode(phname) & "</h2>")
            SBpending.AppendLine("        <table id='tblproList' style='width:80%; top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")
            SBpending.AppendLine("    <thead>")
            SBpending.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
            SBpending.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td text-align: left;>" & HttpUtility.HtmlEncode(prslno) & "</th> <td style='text-align: center;color: red;'>" & HttpUtility.HtmlEncode(sts) & "</td><td style='width:0px;text-align: left;'>Request Date :</td><td style='text-align: left;'>" & HttpUtility.HtmlEncode(ddate) & "</td></tr>")
            SBpending.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & HttpUtility.HtmlEncode(usname) & "</th> <td style='text-align: left;'>" & denied & "</th></td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & HttpUtility.HtmlEncode(outlname) & "</td></tr>")
            SBpending.AppendLine("      <tr ><td colspan='8'><div style='width:100%;border: 1px solid;'></div></td></tr>")

            SBpending.AppendLine("        <td align='left' style='width:2px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Sl#</td>")
            SBpending.AppendLine("        <td  align='left' style='width:5px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Bill#</td>")
            SBpending.AppendLine("        <td  align='left' style='width:5px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Medicine Name</v>")
            SBpending.AppendLine("        <td  align='left' style='width:5px;color:black;padding-top: .5em; padding-bottom: .5em;border-bottom-color: black;border-bottom-width: .5em;'>Qty</v>")
            SBpending.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
            SBpending.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
            SBpending.AppendLine("      </tr>")

            SBpending.AppendLine("     </thead>")
            SBpending.AppendLine("     <tbody >")
            ' Three outcomes: no table (Nothing) and an empty table both close the table without
            ' body rows; only a table with lines gets numbered rows and a closing separator.
            If Not isDatatable Then
                If dtpendingProc.Rows.Count > 0 Then
                    For Each row As DataRow In dtpendingProc.Rows
                        i = i + 1
                        SBpending.AppendLine("<tr>")
                        SBpending.AppendLine("<td style='width:2px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & i & "</td>")
                        SBpending.AppendLine("<td style='width:5px;text-align:left;padding-top: .5em; padding-bottom: .5em;color: red;'>" & HttpUtility.HtmlEncode(Convert.ToString(row("BMC_SLNO"))) & "</td>")
                        SBpending.AppendLine("<td style='width:300px;text-align:left;padding-top: .5em; padding-bottom: .5em;color: red;'>" & HttpUtility.HtmlEncode(Convert.ToString(row("MEDNAME"))) & "</td>")
                        ' Quantity comes from PRN_QTY; the cell layout otherwise matches the
                        ' pharmacy rows, with extra vertical padding on each cell.
                        SBpending.AppendLine("<td style='width:100px;text-align:left;padding-top: .5em; padding-bottom: .5em;'>" & HttpUtility.HtmlEncode(Convert.ToString(row("PRN_QTY"))) & "</td>")
                        SBpending.AppendLine("</tr>")
                    Next
                    SBpending.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                    SBpending.AppendLine("        </tbody></table>")
                    ptVisit.InnerHtml = SBpending.ToString
                Else
                    SBpending.AppendLine("        </tbody></table>")
                    ptVisit.InnerHtml = SBpending.ToString
                End If
            Else
                ' Reached when the lookup returned Nothing; the heading and header rows, filled
                ' from earlier page-field values, are still shown.
                SBpending.AppendLine("        </tbody></table>")
                ptVisit.InnerHtml = SBpending.ToString
            End If
        Catch ex As Exception
            ' Logged with the method name and swallowed, like the other two methods.
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & _
                              MethodInfo.GetCurrentMethod().Name + ", Exception Name: " & _
                              ex.Message & " Exception Source : " & ex.Source, Nothing, "", "")
        End Try
    End Sub
#End Region

End Class
