Imports System.Data.SqlClient
Imports System.Text
Imports Cylaza.Mediware.CAS.SqlDataLayer
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core

Partial Class IP_DischargeEntry

    Inherits System.Web.UI.Page

#Region "BL Objects Declaration"

#End Region

#Region "Controls"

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
    Protected WithEvents PatientDetails As System.Web.UI.HtmlControls.HtmlGenericControl

#End Region

#Region "User defined Functions"

    Private Sub GetCompletedSurgeryRequisitionSurgeryDetails(Optional ByVal prslno As String = "", Optional ByVal survalue As String = "")
        Try
            Dim dtVisitDetails As New DataTable
            Dim OutDtVisitDetails As New DataTable
            Dim SetVisitDetails As New DataTable
            Dim tmpHTML As String = ""

            Dim VisitPackages As Integer = 0
            Dim ptInfoBll As New PatientQueryBLL()
            Dim ptsearch As New PatientBLL()
            Dim Sttmultibilldiv As New StringBuilder()
            Dim NetAmount As Double = 0.00
            Dim _HospitalDto As New HospitalDto()
            Dim _hospitalBll As New HospitalBLL()
            Dim _Criteria As New Criteria()
            _HospitalDto = _hospitalBll.Retrieve(_Criteria)(0)
            'get patient details
            _genFun.RunScript(Me, "GetPatientDetails();", True)
            If (txtPatientNo.Value = "") Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter patient ID');", False)
                txtPatientNo.Focus()
                Return
            ElseIf Not (txtPatientNo.Value = "") Then
                dtVisitDetails = _DischargeEntryBLL.GetCompletedSurgeryRequisitionRequestedDetails(prslno.Trim)
                OutDtVisitDetails = _DischargeEntryBLL.GetCompletedSurgeryRequisitionSurgeryDetails(prslno.Trim)
                SetVisitDetails = _DischargeEntryBLL.GetScheduledSurgeryRequisitionSurgeryDetails(prslno.Trim)
                hfcanslno.Value = prslno.ToString()
            End If

            Dim statuss As String = ""

            If survalue = "SrReq" Then
                statuss = "Requested"
            ElseIf survalue = "Srack" Then
                statuss = "Acknowledged"
            ElseIf survalue = "Srsch" Then
                statuss = "Scheduled"
            End If
            'If Surgery completed then retrieve data

            If survalue = "Srcom" Then
                If (dtVisitDetails.Rows.Count = 0 And OutDtVisitDetails.Rows.Count = 0) Then
                    PatientDetails.Visible = True
                    ptVisit.Visible = False
                    txtPatientNo.Focus()
                    Return
                End If

                Dim colnstatus As String = ""
                Dim priority As String = ""
                Dim searchResult As String
                Dim billno As String = ""

                colnstatus = ""

                If dtVisitDetails.Rows.Count > 0 Then
                    If dtVisitDetails.Rows(0).Item("SRC_PRIORITY").ToString = "L" Then
                        priority = "Low"
                    ElseIf dtVisitDetails.Rows(0).Item("SRC_PRIORITY").ToString = "H" Then
                        priority = "High"
                    End If
                End If


                Sttmultibilldiv.Append("")

                searchResult = ""

                If dtVisitDetails.Rows.Count > 0 Then

                    Sttmultibilldiv.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Surgery Requisition Details</h1>")
                    Sttmultibilldiv.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    Sttmultibilldiv.AppendLine("    <thead>")
                    Sttmultibilldiv.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> Requested Information</th>")
                    Sttmultibilldiv.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td style='text-align: left;'>" & prslno & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Request Date :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("RQ_DATE").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("SRC_DESC").ToString & "</th> <th style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                              "<td style='width:0px;text-align: left;'>Date :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("RQ_SURDATE").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Status :</td><td style='text-align: left;'>Completed</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Priority :</td><td style='text-align: left;'>" & priority & "</td></tr>")

                    Sttmultibilldiv.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("USC_NAME").ToString & "</td> <td style='text-align: left;'>" & billno & "</td>" &
                                                               "</td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("OUC_DESC").ToString & "</td></tr>")

                    Sttmultibilldiv.AppendLine("      <tr ><td colspan='8'><div style='width:100%;border: 1px solid;'></div></td></tr>")

                End If
                If OutDtVisitDetails.Rows.Count > 0 Then


                    Sttmultibilldiv.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'>Surgery Information</th>")
                    Sttmultibilldiv.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    Sttmultibilldiv.AppendLine("    <thead>")
                    Sttmultibilldiv.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Theater :</td><td style='text-align: left;'>" & OutDtVisitDetails.Rows(0).Item("THC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Surgery Date. :</td><td style='padding-right:139px;text-align: left;'>" & OutDtVisitDetails.Rows(0).Item("SRD_DATE").ToString & "</td></tr>")

                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & OutDtVisitDetails.Rows(0).Item("SRC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Hour :</td><td style='text-align: left;'>" & OutDtVisitDetails.Rows(0).Item("SRN_HOURS").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td  style='text-align: left;'>" & OutDtVisitDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")

                End If
                Sttmultibilldiv.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                Sttmultibilldiv.AppendLine("        </tbody></table>")

                tmpHTML = tmpHTML.Replace("[item List]", Sttmultibilldiv.ToString())
                ptVisit.InnerHtml = Sttmultibilldiv.ToString()
            ElseIf survalue = "SrReq" Or survalue = "Srack" Then
                If (dtVisitDetails.Rows.Count > 0) Then


                    Dim colnstatus As String = ""
                    Dim priority As String = ""
                    Dim searchResult As String
                    Dim billno As String = ""

                    colnstatus = ""

                    If dtVisitDetails.Rows(0).Item("SRC_PRIORITY").ToString = "L" Then
                        priority = "Low"
                    ElseIf dtVisitDetails.Rows(0).Item("SRC_PRIORITY").ToString = "H" Then
                        priority = "High"
                    End If


                    Sttmultibilldiv.Append("")

                    searchResult = ""


                    Sttmultibilldiv.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Surgery Requisition Details</h1>")
                    Sttmultibilldiv.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    Sttmultibilldiv.AppendLine("    <thead>")
                    Sttmultibilldiv.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> Requested Information</th>")
                    Sttmultibilldiv.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td style='text-align: left;'>" & prslno & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Request Date :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("RQ_DATE").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("SRC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                              "<td style='width:0px;text-align: left;'>Surgery Date :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("RQ_SURDATE").ToString & "</td></tr>")

                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Status :</td><td style='text-align: left;'>" & statuss & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Priority :</td><td style='text-align: left;'>" & priority & "</td></tr>")

                    Sttmultibilldiv.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("USC_NAME").ToString & "</td> <td style='text-align: left;'>" & billno & "</td>" &
                                                               "</td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("OUC_DESC").ToString & "</td></tr>")

                    Sttmultibilldiv.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")


                    Sttmultibilldiv.AppendLine("        </tbody></table>")

                    tmpHTML = tmpHTML.Replace("[item List]", Sttmultibilldiv.ToString())
                    ptVisit.InnerHtml = Sttmultibilldiv.ToString()
                Else

                    PatientDetails.Visible = True
                    ptVisit.Visible = False
                    txtPatientNo.Focus()
                    Return

                End If
            ElseIf survalue = "Srsch" Then
                If (dtVisitDetails.Rows.Count = 0 And SetVisitDetails.Rows.Count = 0) Then
                    PatientDetails.Visible = True
                    ptVisit.Visible = False
                    txtPatientNo.Focus()
                    Return
                End If

                Dim colnstatus As String = ""
                Dim priority As String = ""
                Dim searchResult As String
                Dim billno As String = ""

                colnstatus = ""

                If dtVisitDetails.Rows.Count > 0 Then
                    If dtVisitDetails.Rows(0).Item("SRC_PRIORITY").ToString = "L" Then
                        priority = "Low"
                    ElseIf dtVisitDetails.Rows(0).Item("SRC_PRIORITY").ToString = "H" Then
                        priority = "High"
                    End If
                End If


                Sttmultibilldiv.Append("")

                searchResult = ""

                'If Surgery Scheduled and prerequisite acknowledged or only Prerequisite acknowledged then retrieve below data

                If dtVisitDetails.Rows.Count > 0 Then

                    Sttmultibilldiv.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Surgery Requisition Details</h1>")
                    Sttmultibilldiv.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    Sttmultibilldiv.AppendLine("    <thead>")
                    Sttmultibilldiv.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> Requested Information</th>")
                    Sttmultibilldiv.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td style='text-align: left;'>" & prslno & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Request Date :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("RQ_DATE").ToString.Trim & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("SRC_DESC").ToString.Trim & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Surgery Date :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("RQ_SURDATE").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("DOC_NAME").ToString.Trim & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Status :</td><td style='text-align: left;'>" & statuss & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Priority :</td><td style='text-align: left;'>" & priority & "</td></tr>")

                    Sttmultibilldiv.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("USC_NAME").ToString.Trim & "</td> <td style='text-align: left;'>" & billno & "</td>" &
                                                               "</td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("OUC_DESC").ToString.Trim & "</td></tr>")

                    Sttmultibilldiv.AppendLine("      <tr ><th colspan='8'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                End If
                If SetVisitDetails.Rows.Count > 0 Then


                    Sttmultibilldiv.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'>Scheduled Information</th>")
                    Sttmultibilldiv.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    Sttmultibilldiv.AppendLine("    <thead>")
                    Sttmultibilldiv.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Theater :</td><td style='text-align: left;width: 29%'>" & SetVisitDetails.Rows(0).Item("THC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Surgery Date. :</td><td style='text-align: left;'>" & SetVisitDetails.Rows(0).Item("TBD_DATE").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td  style='text-align: left;'>" & SetVisitDetails.Rows(0).Item("SRC_DESC").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Date:</td><td style='text-align: left;'>" & SetVisitDetails.Rows(0).Item("BKD_DATE").ToString & "</td> <td></td><td style='text-align: left'>To:</td><td style='text-align: left;'>" & SetVisitDetails.Rows(0).Item("TBD_ENDDATE").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Doctor :</td><td  style='text-align: left;'>" & SetVisitDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")

                End If
                Sttmultibilldiv.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                Sttmultibilldiv.AppendLine("        </tbody></table>")

                tmpHTML = tmpHTML.Replace("[item List]", Sttmultibilldiv.ToString())
                ptVisit.InnerHtml = Sttmultibilldiv.ToString()

            ElseIf survalue = "SrCan" Then
                ' If Surgery is canceled then retrieve below data
                If (dtVisitDetails.Rows.Count = 0) Then
                    PatientDetails.Visible = True
                    ptVisit.Visible = False
                    txtPatientNo.Focus()
                    Return
                End If


                Dim colnstatus As String = ""
                Dim priority As String = ""
                Dim searchResult As String
                Dim billno As String = ""

                colnstatus = ""

                If dtVisitDetails.Rows(0).Item("SRC_PRIORITY").ToString = "L" Then
                    priority = "Low"
                ElseIf dtVisitDetails.Rows(0).Item("SRC_PRIORITY").ToString = "H" Then
                    priority = "High"
                End If


                Sttmultibilldiv.Append("")

                searchResult = ""

                If dtVisitDetails.Rows.Count > 0 Then

                    Sttmultibilldiv.AppendLine("<h1 style='font-size: 17px;margin-top: 1%;margin-left: 1%;'> Surgery Cancelled Details</h1>")
                    Sttmultibilldiv.AppendLine("        <table id='tblproList' style='width:80%; height:300px;top: expression(this.parentNode.parentNode.parentNode.scrollTop-1);'>")

                    Sttmultibilldiv.AppendLine("    <thead>")
                    Sttmultibilldiv.AppendLine("<th colspan='5' style='font-size: 17px;margin-top: 1%;margin-left: 1%;text-align: center;'> Requested Information</th>")
                    Sttmultibilldiv.AppendLine("      <tr style='background-color :white ;height:20px;border-bottom-color: black;border-bottom-width: .5em;' >")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Request# :</td><td style='text-align: left;'>" & prslno & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Request Date:</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("RQ_DATE").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Surgery :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("SRC_DESC").ToString & "</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Date :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("RQ_SURDATE").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Req. Doctor :</td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("DOC_NAME").ToString & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr><td style='width:12%;text-align: left;'>Status :</td><td style='text-align: left;'>Cancelled</td> <td style='text-align: center;color: red;'>" & colnstatus & "</td>" &
                                               "<td style='width:0px;text-align: left;'>Priority :</td><td style='text-align: left;'>" & priority & "</td></tr>")
                    Sttmultibilldiv.AppendLine("      <tr ><td style='text-align: left;'>Request User : </td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("USC_NAME").ToString & "</th> <th style='text-align: left;'>" & billno & "</td>" &
                                                            "</td><td style='text-align: left;'>Outlet : </td><td style='text-align: left;'>" & dtVisitDetails.Rows(0).Item("OUC_DESC").ToString & "</td></tr>")


                    Sttmultibilldiv.AppendLine("      <tr ><td colspan='5'><div style='width:100%;border: 1px solid;'></div></td></tr>")
                    Sttmultibilldiv.AppendLine("        </tbody></table>")

                    tmpHTML = tmpHTML.Replace("[item List]", Sttmultibilldiv.ToString())
                    ptVisit.InnerHtml = Sttmultibilldiv.ToString()
                End If

            End If

        Catch ex As Exception
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Exception Name: " & ex.Message & " Exception Source : " & ex.Source)
        End Try
    End Sub
    Private Sub ClearTreeNodes()
        Try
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
            tvwDischarge.Nodes(3).ChildNodes(1).ChildNodes(0).ChildNodes.Clear()
            tvwDischarge.Nodes(3).ChildNodes(1).ChildNodes(1).ChildNodes.Clear()
            tvwDischarge.Nodes(3).ChildNodes(1).ChildNodes(2).ChildNodes.Clear()
            tvwDischarge.Nodes(3).ChildNodes(2).ChildNodes.Clear()

            If Request("FBRequest") = "Y" Then
                tvwDischarge.Nodes(4).ChildNodes(0).ChildNodes.Clear()
            Else
                tvwDischarge.Nodes.RemoveAt(4)
            End If

        Catch ex As Exception
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Exception Name: " & ex.Message & " Exception Source : " & ex.Source)
        End Try
    End Sub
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

            txtDate.Value = ""
            DdlStatus.SelectedValue = "0"
            txtDeathDate.Value = ""

            txtApprovalNo.Value = ""
            txtApprovalDt.Value = ""


        Catch ex As Exception
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Exception Name: " & ex.Message & " Exception Source : " & ex.Source)
        End Try
    End Sub

#End Region

End Class
