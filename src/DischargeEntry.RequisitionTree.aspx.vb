' Supports a discharge entry page by reading an inpatient's admission row into a DeathEntryDto and
' by filling the tvwDischarge tree with requisition numbers grouped by category and status. Both
' methods key their queries on HdIpno.Value, and both go through _DischargeEntryBLL. Results pass
' through the shared _dt field, which each query overwrites. BindRequisitionTreeview also leaves
' identifiers from the first returned row in the hidden fields hfdrslno and hfbmcslno, so later
' page code can read them. Each method catches its own exceptions and logs them rather than
' rethrowing.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.SqlDataLayer
Imports Cylaza.Mediware.CAS.Core

Partial Class IP_DischargeEntry
    Inherits System.Web.UI.Page
#Region "Page Functions"
    ''' <summary>
    ''' Builds the DTO from two lookups: GetRmallDetails(IpNo) supplies only HdSlno, and
    ''' GetAdmissionDetails(HdIpno.Value) supplies everything else. When the admission query returns
    ''' no rows, a fresh DTO with no fields set is returned.
    ''' </summary>
    Private Function LoadPatientDetails() As DeathEntryDto
        Dim tDeathEntryDto As DeathEntryDto
        Dim _admissionDate As String
        Try
            tDeathEntryDto = New DeathEntryDto()
            ' Starts empty, so a NULL IPD_DATE skips the date conversion below and leaves DRD_DATE
            ' unset.
            _admissionDate = ""
            ' Only the first row is read, and only when the query returned one. HdSlno keeps its
            ' previous value otherwise.
            _dt = _DischargeEntryBLL.GetRmallDetails(IpNo)
            If _dt.Rows.Count > 0 Then
                ' IIf evaluates both operands, so the row value is always read, but only the
                ' DBNull test decides the result: a NULL column becomes "" and any other value is
                ' stored as returned.
                HdSlno.Value = IIf(IsDBNull(_dt.Rows(0)("RM_SLNO")), "", _dt.Rows(0)("RM_SLNO"))
            End If
            _dt = _DischargeEntryBLL.GetAdmissionDetails(HdIpno.Value)
            If _dt.Rows.Count > 0 Then
                tDeathEntryDto.PT_NO = IIf(IsDBNull(_dt.Rows(0)("PT_NO")), "", _dt.Rows(0)("PT_NO"))
                ' The admission timestamp is read as a string so that it can be parsed below with
                ' an explicit day-first, 12-hour format.
                _admissionDate = IIf(IsDBNull(_dt.Rows(0)("IPD_DATE")), "", _dt.Rows(0)("IPD_DATE"))
                If Not _admissionDate = "" Then
                    ' Parses with day/month/year order plus hh and tt (AM/PM), so a string in
                    ' month-first or 24-hour form will not match this format. The shared
                    ' patientdate field receives the result.
                    _genFun.ConvertToDate(_admissionDate, patientdate, "dd/MM/yyyy hh:mm:ss tt")
                    ' DRD_DATE takes the admission value here, before patientdate is reused for
                    ' the death date further down.
                    tDeathEntryDto.DRD_DATE = patientdate
                End If
                tDeathEntryDto.SA_CODE = IIf(IsDBNull(_dt.Rows(0)("SA_CODE")), "", _dt.Rows(0)("SA_CODE"))
                tDeathEntryDto.PTC_PTNAME = IIf(IsDBNull(_dt.Rows(0)("PTC_PTNAME")), "", _dt.Rows(0)("PTC_PTNAME"))
                tDeathEntryDto.PTC_LOADD1 = IIf(IsDBNull(_dt.Rows(0)("PTC_LOADD1")), "", _dt.Rows(0)("PTC_LOADD1"))
                tDeathEntryDto.PTC_LOADD2 = IIf(IsDBNull(_dt.Rows(0)("PTC_LOADD2")), "", _dt.Rows(0)("PTC_LOADD2"))
                tDeathEntryDto.PTC_LOADD3 = IIf(IsDBNull(_dt.Rows(0)("PTC_LOADD3")), "", _dt.Rows(0)("PTC_LOADD3"))
                tDeathEntryDto.PTC_LOADD4 = IIf(IsDBNull(_dt.Rows(0)("PTC_LOADD4")), "", _dt.Rows(0)("PTC_LOADD4"))
                ' The admitting doctor is read from the DO_CODE column but stored under the DRC_
                ' prefixed property.
                tDeathEntryDto.DRC_ADDOCODE = IIf(IsDBNull(_dt.Rows(0)("DO_CODE")), "", _dt.Rows(0)("DO_CODE"))
                tDeathEntryDto.BD_CODE = IIf(IsDBNull(_dt.Rows(0)("BD_CODE")), "", _dt.Rows(0)("BD_CODE"))
                tDeathEntryDto.IP_No = IIf(IsDBNull(_dt.Rows(0)("IP_NO")), "", _dt.Rows(0)("IP_NO"))
                tDeathEntryDto.PTC_LOADD4 = IIf(IsDBNull(_dt.Rows(0)("PTC_LOADD4")), "", _dt.Rows(0)("PTC_LOADD4"))
                ' The sex value comes from the PTC_SEX column and lands in DRC_SEX.
                tDeathEntryDto.DRC_SEX = IIf(IsDBNull(_dt.Rows(0)("PTC_SEX")), "", _dt.Rows(0)("PTC_SEX"))
                ' Age parts fall back to "" when NULL, in the same way as the text columns.
                tDeathEntryDto.PTN_YEARAGE = IIf(IsDBNull(_dt.Rows(0)("PTN_YEARAGE")), "", _dt.Rows(0)("PTN_YEARAGE"))
                tDeathEntryDto.PTN_MONTHAGE = IIf(IsDBNull(_dt.Rows(0)("PTN_MONTHAGE")), "", _dt.Rows(0)("PTN_MONTHAGE"))
                tDeathEntryDto.PTN_DAYAGE = IIf(IsDBNull(_dt.Rows(0)("PTN_DAYAGE")), "", _dt.Rows(0)("PTN_DAYAGE"))
                tDeathEntryDto.RE_CODE = IIf(IsDBNull(_dt.Rows(0)("RE_CODE")), "", _dt.Rows(0)("RE_CODE"))
                ' Reuses patientdate for the death date taken from the txtDeathDate control, using
                ' the same format. From here on, patientdate no longer holds the admission date.
                _genFun.ConvertToDate(txtDeathDate.Value, patientdate, "dd/MM/yyyy hh:mm:ss tt")
                ' The admission date on the form is parsed straight into DRD_ADMN. It is separate
                ' from the DRD_DATE value that came from the database.
                _genFun.ConvertToDate(txtAdmissionDate.Value, tDeathEntryDto.DRD_ADMN, "dd/MM/yyyy hh:mm:ss tt")
                ' The hospital and user codes come from session state, so they are Nothing if the
                ' session lacks those keys.
                tDeathEntryDto.DRC_MHCODE = Session("HoCode")
                tDeathEntryDto.UserCode = Session("UserCode")
                tDeathEntryDto.DRD_DEATH = patientdate

            End If
            ' The Return is reached only when the code above runs without an exception.
            Return tDeathEntryDto
        Catch ex As Exception
            ' After logging, the function ends without a Return, so the caller receives Nothing
            ' and must check for it.
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodInfo.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Function


#End Region

#Region "Treeview binding for Requisition"

    ''' <summary>
    ''' Walks the existing tree and, for each category node and status child it finds, runs the
    ''' matching query and appends one leaf per row. The branch is chosen by the parent's Value and
    ''' the child's Text. The leaf is added by fixed index, so the markup order must match:
    ''' categories Ph, Mr, Pr, Sr, Fr at 0 to 4, and statuses Completed, Pending, Cancelled at 0 to
    ''' 2.
    ''' </summary>
    Private Sub BindRequisitionTreeview()
        Try
            ' None of the adds below check for an existing leaf, so earlier leaves must be removed
            ' first, or a rebind would show every requisition twice.
            ClearTreeNodes()
            ' The New instances are only placeholders, because each For Each replaces these
            ' variables with nodes from the tree.
            Dim _parentTreenode, _statusTreenode, _surgeryStatusTreenode As New TreeNode()
            ' Leaves are added to the grandchildren's collections, not to the Nodes or ChildNodes
            ' collections being enumerated, so adding during the loops does not disturb the
            ' enumeration.
            For Each _parentTreenode In Me.tvwDischarge.Nodes
                For Each _statusTreenode In _parentTreenode.ChildNodes
                    ' Pharmacy requisitions. Each status makes its own query, and the leaf text
                    ' and value are both the bmc_slno column.
                    If _parentTreenode.Value = "Ph" Then
                        If _statusTreenode.Text = "Completed" Then
                            _dt = _DischargeEntryBLL.GetCompletedPharmacyRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                ' hfdrslno holds DR_SLNO from the first row only. Every later
                                ' non-empty pharmacy or refund query overwrites it, so it ends up
                                ' holding the value from the last non-empty one in tree order.
                                hfdrslno.Value = _dt.Rows(0).Item("DR_SLNO").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    ' Uses the fixed path Nodes(0).ChildNodes(0), not
                                    ' _statusTreenode. If the markup order differs from the text
                                    ' checks, rows land under the wrong status.
                                    Me.tvwDischarge.Nodes(0).ChildNodes(0).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        ElseIf _statusTreenode.Text = "Pending" Then
                            _dt = _DischargeEntryBLL.GetPendingPharmacyRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                hfdrslno.Value = _dt.Rows(0).Item("DR_SLNO").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(0).ChildNodes(1).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        ElseIf _statusTreenode.Text = "Cancelled" Then
                            _dt = _DischargeEntryBLL.GetCancelledPharmacyRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                hfdrslno.Value = _dt.Rows(0).Item("DR_SLNO").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(0).ChildNodes(2).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        End If
                    End If
                    ' Refund requisitions under the second top node follow the same pattern as
                    ' pharmacy, including the overwrite of hfdrslno.
                    If _parentTreenode.Value = "Mr" Then
                        If _statusTreenode.Text = "Completed" Then
                            _dt = _DischargeEntryBLL.GetCompletedPharmacyRefundRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                hfdrslno.Value = _dt.Rows(0).Item("DR_SLNO").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(1).ChildNodes(0).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        ElseIf _statusTreenode.Text = "Pending" Then
                            _dt = _DischargeEntryBLL.GetPendingPharmacyRefundRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                hfdrslno.Value = _dt.Rows(0).Item("DR_SLNO").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(1).ChildNodes(1).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        ElseIf _statusTreenode.Text = "Cancelled" Then
                            _dt = _DischargeEntryBLL.GetCancelledPharmacyRefundRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                hfdrslno.Value = _dt.Rows(0).Item("DR_SLNO").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(1).ChildNodes(2).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        End If
                    End If
                    ' Procedure requisitions fill hfbmcslno from a separate bmc_slno1 column,
                    ' while the leaves still use bmc_slno.
                    If _parentTreenode.Value = "Pr" Then
                        If _statusTreenode.Text = "Completed" Then
                            _dt = _DischargeEntryBLL.GetCompletedProcedureRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                hfbmcslno.Value = _dt.Rows(0).Item("bmc_slno1").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(2).ChildNodes(0).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        ElseIf _statusTreenode.Text = "Pending" Then
                            _dt = _DischargeEntryBLL.GetPendingProcedureRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                hfbmcslno.Value = _dt.Rows(0).Item("bmc_slno1").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(2).ChildNodes(1).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        ElseIf _statusTreenode.Text = "Cancelled" Then
                            _dt = _DischargeEntryBLL.GetCancelledProcedureRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                hfbmcslno.Value = _dt.Rows(0).Item("bmc_slno1").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(2).ChildNodes(2).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        End If
                    End If
                    ' Surgery requisitions fill hfbmcslno from SR_SLNO. A later non-empty
                    ' procedure or surgery query overwrites the value left by an earlier one.
                    If _parentTreenode.Value = "Sr" Then
                        If _statusTreenode.Text = "Completed" Then
                            _dt = _DischargeEntryBLL.GetCompletedSurgeryRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                hfbmcslno.Value = _dt.Rows(0).Item("SR_SLNO").ToString()
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(3).ChildNodes(0).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        ElseIf (_statusTreenode.Text = "Pending") Then
                            ' Surgery Pending has a third level, with Requested, Acknowledged and
                            ' Scheduled at child indexes 0, 1 and 2 under Nodes(3).ChildNodes(1).
                            For Each _surgeryStatusTreenode In _statusTreenode.ChildNodes
                                If (_surgeryStatusTreenode.Text = "Requested") Then
                                    _dt = _DischargeEntryBLL.GetPendingRequestedSurgeryRequisitionDetails(HdIpno.Value)
                                    If _dt.Rows.Count > 0 Then
                                        hfbmcslno.Value = _dt.Rows(0).Item("SR_SLNO").ToString()
                                        For Each _dr As DataRow In _dt.Rows
                                            Dim _requisitionNode As New TreeNode
                                            _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                            _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                            Me.tvwDischarge.Nodes(3).ChildNodes(1).ChildNodes(0).ChildNodes.Add(_requisitionNode)
                                        Next
                                    End If
                                ElseIf (_surgeryStatusTreenode.Text = "Acknowledged") Then
                                    _dt = _DischargeEntryBLL.GetPendingAcknoledgedSurgeryRequisitionDetails(HdIpno.Value)
                                    If _dt.Rows.Count > 0 Then
                                        hfbmcslno.Value = _dt.Rows(0).Item("SR_SLNO").ToString()
                                        For Each _dr As DataRow In _dt.Rows
                                            Dim _requisitionNode As New TreeNode
                                            _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                            _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                            Me.tvwDischarge.Nodes(3).ChildNodes(1).ChildNodes(1).ChildNodes.Add(_requisitionNode)
                                        Next
                                    End If
                                ElseIf (_surgeryStatusTreenode.Text = "Scheduled") Then
                                    _dt = _DischargeEntryBLL.GetPendingScheduledSurgeryRequisitionDetails(HdIpno.Value)
                                    'Leave out cancelled surgeries
                                    If _dt.Select("TB_CANCEL='N'", "SR_SLNO").Length > 0 Then
                                        _dt = _dt.Select("TB_CANCEL='N'", "SR_SLNO").CopyToDataTable()
                                    Else
                                        ' With no uncancelled rows, clearing the table makes the
                                        ' count check below fail, so no Scheduled leaves are added
                                        ' and hfbmcslno is left as it was.
                                        _dt.Clear()
                                    End If
                                    If _dt.Rows.Count > 0 Then
                                        hfbmcslno.Value = _dt.Rows(0).Item("SR_SLNO").ToString()
                                        For Each _dr As DataRow In _dt.Rows
                                            Dim _requisitionNode As New TreeNode
                                            _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                            _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                            Me.tvwDischarge.Nodes(3).ChildNodes(1).ChildNodes(2).ChildNodes.Add(_requisitionNode)
                                        Next
                                    End If
                                End If
                            Next
                        ElseIf (_statusTreenode.Text = "Cancelled") Then
                            ' Cancelled surgeries add leaves only; unlike the other surgery
                            ' branches, they do not update hfbmcslno.
                            _dt = _DischargeEntryBLL.GetCancelledSurgeryRequisitionDetails(HdIpno.Value)
                            If _dt.Rows.Count > 0 Then
                                For Each _dr As DataRow In _dt.Rows
                                    Dim _requisitionNode As New TreeNode
                                    _requisitionNode.Text = _dr.Item("bmc_slno").ToString
                                    _requisitionNode.Value = _dr.Item("bmc_slno").ToString
                                    Me.tvwDischarge.Nodes(3).ChildNodes(2).ChildNodes.Add(_requisitionNode)
                                Next
                            End If
                        End If
                    End If
                    ' Request() looks up the key across query string, form, cookies and server
                    ' variables. The food and beverage branch runs only when FBRequest is exactly
                    ' "Y", so otherwise that category stays empty.
                    If Request("FBRequest") = "Y" Then

                        If _parentTreenode.Value = "Fr" Then
                            ' Only a Pending status is filled for this category. Any other status
                            ' child under it stays empty.
                            If _statusTreenode.Text = "Pending" Then
                                _dt = _DischargeEntryBLL.GetPendingFandBRequisitionDetails(HdIpno.Value)
                                If _dt.Rows.Count > 0 Then
                                    For Each _dr As DataRow In _dt.Rows
                                        Dim _requisitionNode As New TreeNode
                                        ' Leaf text shows the KOT number and date joined by " - ",
                                        ' while the value keeps only the number, so a selected
                                        ' leaf identifies the KOT by number.
                                        _requisitionNode.Text = _dr.Item("KOTNO").ToString & " - " & _dr.Item("KOTDATE").ToString
                                        _requisitionNode.Value = _dr.Item("KOTNO").ToString
                                        Me.tvwDischarge.Nodes(4).ChildNodes(0).ChildNodes.Add(_requisitionNode)
                                    Next
                                End If
                            End If
                        End If
                    End If

                Next
            Next
            ' Expands every level so that all added leaves are visible without clicking.
            Me.tvwDischarge.ExpandAll()
            Exit Sub
        Catch ex As Exception
            ' Logs through _appSetting rather than _genFun, tagged with the page file name. Leaves
            ' added before the exception stay in the tree.
            _appSetting.SaveTextToFile("DischargeEntry.aspx.vb ; Method Name : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & ", Exception Name: " & ex.Message & " Exception Source : " & ex.Source, Nothing, "", "")
        End Try
    End Sub

#End Region

End Class
