' SearchPatient resets the discharge form, normalizes the patient number and, for a new entry
' only, checks it in turn for being empty, for being an unknown OP number and for having no
' admission. Each failed check shows a client-side warning and stops. Passing all checks loads the
' admission, binds the requisition tree and warns about pending requests. SearchPatient sets
' hfeditpatient to "save" for new entries, and EditDelRights reads that field to decide whether
' Save or Delete is governed by the user's rights. Both methods log exceptions instead of raising
' them.
Imports Cylaza.Sysatro.CAS.SqlDataLayer
Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain
Imports System.Web
Imports System.Text
Imports System.Web.HttpContext
Imports System.Reflection
Imports System.Net.Mail
Imports System.Globalization
Partial Public Class IP_DischargeEntry
    Inherits System.Web.UI.Page


    Protected WithEvents btSave As Global.System.Web.UI.HtmlControls.HtmlInputSubmit

#Region "Custom Functions"
    Private Sub SearchPatient(Optional ByVal ptno As String = "", Optional ByVal ipno As String = "", Optional ByVal isedit As Boolean = False)
        Try
            ClearFields()
            ClearTreeNodes()
            ptVisit.Visible = False
            PatientDetails.Visible = True

            ' A passed ptno overrides the textbox; otherwise the textbox's own value is converted
            ' in place, so every later check reads the normalized txtPatientNo.
            If ptno <> "" Then
                ptno = New PatientBLL().PatientNumberConvert(ptno.Trim)
                txtPatientNo.Value = ptno
            Else
                txtPatientNo.Value = New PatientBLL().PatientNumberConvert(txtPatientNo.Value.Trim)
            End If

            Dim regBLL As New RegistrationBLL()
            Dim ipadtBLL As New IPAdmissionBLL
            Dim billedstatus As String = ""
            ' Edit mode skips all validation and goes straight to loading; new entries are marked
            ' "save" for EditDelRights.
            If isedit = False Then
                hfeditpatient.Value = "save"
                Dim reqdate As Date
                _genFun.ConvertToDate(txtPatientNo.Value, reqdate, "dd/MM/yyyy")
                billedstatus = _DischargeEntryBLL.GettingBilledStatus(txtPatientNo.Value, reqdate)

                ' This test runs after conversion, so it checks the converted value rather than
                ' the raw input.
                If txtPatientNo.Value = "" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Please enter Patient ID');", False)
                    txtPatientNo.Focus()
                    txtPatientNo.Value = ""
                    txtPatientNo.Disabled = False
                    Exit Sub
                End If

                Dim validop As String = ""
                validop = regBLL.CheckValidOpNumber(txtPatientNo.Value)
                ' CheckValidOpNumber returns a string, and both "False" and "0" are treated as
                ' patient not found.
                If validop = "False" Or validop = "0" Then
                    _genFun.RunScript(Me, "ShowError('Warning','No such patient is available');", False)
                    txtPatientNo.Focus()
                    txtPatientNo.Value = ""
                    txtPatientNo.Disabled = False
                    Exit Sub
                End If

                Dim validIp As String
                validIp = ipadtBLL.VaildateIpNumberDuplication(txtPatientNo.Value, Session("HoCode"))
                ' A "Y" result is treated as not admitted; unlike the earlier failures, the
                ' textbox is left in its current enabled state.
                If validIp = "Y" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Patient not Admitted');", False)
                    txtPatientNo.Focus()
                    txtPatientNo.Value = ""
                    Exit Sub
                End If
            End If
            ' Builds "dd/MM/yyyy hh:mm:ss tt" on a 12-hour clock with AM/PM, using the invariant
            ' culture so separators do not follow the server locale.
            txtDate.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " " & Date.Now.ToString("hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)

            LoadData(ipno)
            BindRequisitionTreeview()
            Dim pendingCount As Integer
            ' Counts pending requests of kind "D" for this patient and the number held in HdIpno;
            ' any count above zero shows the dialog instead of focusing the date.
            pendingCount = ipadtBLL.GetPendingRequestCount(Me.txtPatientNo.Value, Me.HdIpno.Value, "D")
            If pendingCount > 0 Then
                _genFun.RunScript(Me, "$('#divPendingAlert').text('Patient have pending request from Op, please bill it..');ShowPendingDialog();", False)
            Else
                txtDate.Focus()
            End If
            _genFun.RunScript(Me, "DrawPicker();", True)
        Catch ex As Exception
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & MethodBase.GetCurrentMethod().Name & ", Exception Name: " & ex.Message & " Exception Source : " & ex.Source, Nothing, "", "")
        End Try
    End Sub
    Private Sub EditDelRights()
        Try
            Dim menuBll As MenuBLL = New MenuBLL()
            Dim ds As DataTable = New DataTable()
            ds = menuBll.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "IP", "S", "")

            Dim urdto As New UserRightsDto
            Dim usp As New UserProfileDAL

            ' Rights are looked up for module "IP" and page "DISCHARGEENTRY" under the session's
            ' user and hospital codes.
            urdto = usp.GetUserRightsByUniqueid(Session("UserCode"), "IP", "DISCHARGEENTRY", Session("HoCode"))
            ' Each call changes only one button: Delete in edit mode, Save otherwise.
            If hfeditpatient.Value = "edit" Then
                If urdto.Delete = True Then
                    btDelete.Enabled = True
                Else
                    btDelete.Enabled = False
                End If
            Else
                If urdto.Add = True Then
                    btSave.Disabled = False
                Else
                    btSave.Disabled = True
                End If
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
#End Region

End Class
