Imports System.Web

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' The data of the in-patient discharge entry: the admission, its requests and the discharge
    ''' itself. Lists of requests give the node text in bmc_slno: the serial, "-", then what tells
    ''' the user which request it is.
    ''' </summary>
    Public Class DischargeEntryBLL

        ' Requests of an admission (@p1) that keep it from being discharged.
        Private Const PendingRequestCountSql As String =
            "select (select count(*) from drugreq where ip_no = @p1 and drc_status = 'P' and ((drc_type = 'P' and drc_cancel is distinct from 'C') or (drc_type = 'M' and drc_cancel is distinct from 'Y')))" &
            " + (select count(*) from procreq where ip_no = @p1 and prc_status = 'P' and prc_cancel is distinct from 'C')" &
            " + (select count(*) from surgeryreq s where ip_no = @p1 and (rq_status in ('R', 'A') or (rq_status = 'S' and exists (select 1 from theatrebooking b where b.sr_slno = s.sr_slno and b.tb_cancel = 'N'))))"

#Region "Admission"

        ''' <summary>The IP parameters of the signed-in user's hospital.</summary>
        Public Function GetIpParamDetails() As DataTable
            ' The hospital code comes from the session key HoCode rather than a parameter, so this
            ' call only works inside a web request whose session holds that key. The result is the
            ' ipparam row or rows of that hospital, with the three columns named here.
            Return SqlHelper.ExecuteDataTable("select ipc_deathdetls_discentry, ipn_days, ipc_disbill from ipparam where mh_code = @p1", HttpContext.Current.Session("HoCode"))
        End Function

        ''' <summary>
        ''' The patient is an inner join, so an admission with no patient row returns an empty
        ''' table. Every lookup (salutation, occupation, region, doctor, room category, bed, reason,
        ''' nurse station) is a left join, so a missing code gives a null description instead of
        ''' dropping the row.
        ''' </summary>
        Public Function GetAdmissionDetails(ByVal ipNo As String) As DataTable
            Return SqlHelper.ExecuteDataTable(
                "select a.pt_no, pagedate(a.ipd_date) ipd_date, s.sac_desc, p.sa_code, p.ptc_ptname, p.ptc_loadd1, p.ptc_loadd2, p.ptc_loadd3, p.ptc_loadd4," &
                " o.occ_desc, p.ptc_mobile, d.doc_name, a.do_code, c.rcc_desc, a.rc_code, b.bdc_no, a.bd_code, r.rsc_desc, a.rs_code, a.ip_no, p.ptc_lopin," &
                " n.nsc_desc, a.ns_code, pagedate(a.ipd_disc) ipd_disc, g.rgc_desc, p.ptc_nationality, a.ipc_custapprovalno," &
                " to_char(a.ipd_custapprovaldt, 'DD/MM/YYYY') ipd_custapprovaldt, a.ipc_status, p.ptc_sex, p.ptn_yearage, p.ptn_monthage, p.ptn_dayage, p.re_code" &
                " from ipadmission a join patient p on p.pt_no = a.pt_no left join salutation s on s.sa_code = p.sa_code" &
                " left join occupation o on o.oc_code = p.oc_code left join region g on g.rg_code = p.rg_code left join doctor d on d.do_code = a.do_code" &
                " left join roomcategory c on c.rc_code = a.rc_code left join bed b on b.bd_code = a.bd_code left join admitreason r on r.rs_code = a.rs_code" &
                " left join nursestation n on n.ns_code = a.ns_code where a.ip_no = @p1", ipNo)
        End Function

        ''' <summary>The room allocations of the admission, the latest first.</summary>
        Public Function GetRmallDetails(ByVal ipNo As String) As DataTable
            ' Sorted by occupation date descending, so row 0 is the latest allocation and its
            ' rmc_relesetype shows whether that allocation was released.
            Return SqlHelper.ExecuteDataTable("select rm_slno, rmc_relesetype, pagedate(rmd_occupdate) rmd_occupdate from rmall where ip_no = @p1 order by rmall.rmd_occupdate desc", ipNo)
        End Function

        ''' <summary>How many discharge bills the patient has for admissions from that date on.</summary>
        Public Function GettingBilledStatus(ByVal ptNo As String, ByVal fromDate As Date) As String
            ' Counts only bills with dmc_cancel 'N' that belong to the patient's admissions dated
            ' on or after fromDate; the count comes back as text. Example: two such admissions,
            ' one billed and one whose bill was cancelled, gives "1".
            Return SqlHelper.ExecuteScalar("select count(*) from dischargebill b join ipadmission a on a.ip_no = b.ip_no where a.pt_no = @p1 and a.ipd_date >= @p2 and b.dmc_cancel = 'N'", ptNo, fromDate)
        End Function

        ''' <summary>The patient's latest admission when it is discharged, else "0".</summary>
        Public Function GettingDischargeIpNo(ByVal ptNo As String) As String
            ' Only the latest admission by ipd_date is looked at: if it has no discharge date the
            ' result is '0', even when an earlier admission was discharged. The outer coalesce
            ' turns "no admission at all" into '0' as well.
            Return SqlHelper.ExecuteScalar("select coalesce((select case when ipd_disc is null then '0' else ip_no end from ipadmission where pt_no = @p1 order by ipd_date desc limit 1), '0')", ptNo)
        End Function

#End Region

#Region "Death"

        Public Function GetDeathDate(ByVal ptNo As String) As String
            ' Keyed by patient, the latest death first. There is no coalesce here, unlike
            ' GetDrSlNoForDeletion, so the no-death case is not mapped to "0".
            Return SqlHelper.ExecuteScalar("select pagedate(drd_death) from deathregister where pt_no = @p1 order by drd_death desc limit 1", ptNo)
        End Function

        Public Function GetDeathDateDetails(ByVal ipNo As String) As String
            ' The same lookup as GetDeathDate, but keyed by the admission instead of the patient.
            Return SqlHelper.ExecuteScalar("select pagedate(drd_death) from deathregister where ip_no = @p1 order by drd_death desc limit 1", ipNo)
        End Function

        ''' <summary>The death register serial of the admission, "0" when none.</summary>
        Public Function GetDrSlNoForDeletion(ByVal ipNo As String) As String
            ' When several death rows share the admission, the lowest dr_slno is taken. The
            ' coalesce gives '0' when there are none.
            Return SqlHelper.ExecuteScalar("select coalesce((select dr_slno from deathregister where ip_no = @p1 order by dr_slno limit 1), '0')", ipNo)
        End Function

        ''' <summary>How many of the death entries with that serial were started in OP.</summary>
        Public Function CheckDischargeStartFromOP(ByVal drSlNo As String) As String
            ' Answers "0" when no entry with that serial has drc_source 'OP'. Otherwise it answers
            ' the number of such entries, as text.
            Return SqlHelper.ExecuteScalar("select count(*) from deathregister where dr_slno = @p1 and drc_source = 'OP'", drSlNo)
        End Function

        ''' <summary>How many death entries of the admission were started in OP.</summary>
        Public Function GetTransblcklogCountDetails(ByVal ipNo As String) As String
            ' The same OP-source count as CheckDischargeStartFromOP, but over every death entry of
            ' the admission.
            Return SqlHelper.ExecuteScalar("select count(*) from deathregister where ip_no = @p1 and drc_source = 'OP'", ipNo)
        End Function

#End Region

#Region "Bills and bed"

        Public Function CheckIsBilled(ByVal ipNo As String) As DataTable
            ' An empty table means the admission has no discharge bill with dmc_cancel 'N'.
            ' Cancelled bills are ignored.
            Return SqlHelper.ExecuteDataTable("select dmc_slno from dischargebill where ip_no = @p1 and dmc_cancel = 'N'", ipNo)
        End Function

        ''' <summary>Who is preparing the discharge bill of the admission, if anyone.</summary>
        Public Function CheckIsBilledByUser(ByVal ipNo As String) As DataTable
            ' The users table is an inner join, so a null ipc_disbillprocess_uscode, or a code
            ' with no user, gives no rows. An empty table therefore means nobody holds the bill.
            Return SqlHelper.ExecuteDataTable("select a.ipc_disbillprocess_uscode, u.usc_name from ipadmission a join users u on u.us_code = a.ipc_disbillprocess_uscode where a.ip_no = @p1", ipNo)
        End Function

        ''' <summary>The discharge bill serial of the patient's admission, "0" when not billed.</summary>
        Public Function GetDmcSlnoForIPPATIENT(ByVal ptNo As String, ByVal ipNo As String) As String
            ' Both the patient and the admission must match, and only bills with dmc_cancel 'N'
            ' count. The limit 1 has no order, so if several bills qualify, which serial comes
            ' back is not fixed.
            Return SqlHelper.ExecuteScalar("select coalesce((select b.dmc_slno from dischargebill b join ipadmission a on a.ip_no = b.ip_no where a.pt_no = @p1 and b.ip_no = @p2 and b.dmc_cancel = 'N' limit 1), '0')", ptNo, ipNo)
        End Function

        ''' <summary>The bed cleaning requests of the admission, the latest first.</summary>
        Public Function GetCleaningStatus(ByVal ipNo As String) As DataTable
            ' Ordered by req_no descending, so row 0 is the most recent cleaning request and its
            ' req_status.
            Return SqlHelper.ExecuteDataTable("select req_status, req_no from bedcleaning where ip_no = @p1 order by req_no desc", ipNo)
        End Function

#End Region

#Region "Requisition lists"

        Private Function DrugRequisitions(ByVal ipNo As String, ByVal reqType As String, ByVal cancelFlag As String, ByVal status As String) As DataTable
            ' An empty status selects the cancelled requisitions, those whose drc_cancel equals
            ' the cancel flag. Any other status selects requisitions not cancelled with that
            ' drc_status. "is distinct from" treats a null drc_cancel as not cancelled, so
            ' untouched rows stay in the pending and completed lists. @p4 is always passed, even
            ' when the cancelled filter does not use it.
            Dim filter As String = If(status = "", "drc_cancel = @p3", "drc_cancel is distinct from @p3 and drc_status = @p4")
            ' Only one of the two fixed filter strings is spliced into the SQL; the values
            ' themselves stay as parameters. The node text is the serial, "-", the outlet
            ' description ('' when there is no outlet), a space and the date in DD/MM/YYYY. For
            ' example, serial 42 with outlet Main gives "42-Main " followed by the date.
            Return SqlHelper.ExecuteDataTable("select r.dr_slno, r.dr_slno || '-' || coalesce(o.ouc_desc, '') || ' ' || to_char(r.drd_date, 'DD/MM/YYYY') bmc_slno" &
                " from drugreq r left join outlet o on o.ou_code = r.ou_code where r.ip_no = @p1 and r.drc_type = @p2 and " & filter & " order by r.dr_slno", ipNo, reqType, cancelFlag, status)
        End Function

        ''' <summary>
        ''' Pharmacy requisitions are drc_type 'P' and use cancel flag 'C'. That is the same flag
        ''' CancelDischargeRequest writes for status Pp.
        ''' </summary>
        Public Function GetCompletedPharmacyRequisitionDetails(ByVal ipNo As String) As DataTable
            Return DrugRequisitions(ipNo, "P", "C", "C")
        End Function

        Public Function GetPendingPharmacyRequisitionDetails(ByVal ipNo As String) As DataTable
            Return DrugRequisitions(ipNo, "P", "C", "P")
        End Function

        ''' <summary>
        ''' The empty status makes DrugRequisitions list the requisitions with drc_cancel 'C',
        ''' whatever their drc_status.
        ''' </summary>
        Public Function GetCancelledPharmacyRequisitionDetails(ByVal ipNo As String) As DataTable
            Return DrugRequisitions(ipNo, "P", "C", "")
        End Function

        ''' <summary>
        ''' Refunds are drc_type 'M' and use cancel flag 'Y'. That is the same flag
        ''' CancelDischargeRequest writes for status Mr.
        ''' </summary>
        Public Function GetCompletedPharmacyRefundRequisitionDetails(ByVal ipNo As String) As DataTable
            Return DrugRequisitions(ipNo, "M", "Y", "C")
        End Function

        Public Function GetPendingPharmacyRefundRequisitionDetails(ByVal ipNo As String) As DataTable
            Return DrugRequisitions(ipNo, "M", "Y", "P")
        End Function

        ''' <summary>
        ''' With the empty status this lists the refund requisitions whose drc_cancel is 'Y'.
        ''' </summary>
        Public Function GetCancelledPharmacyRefundRequisitionDetails(ByVal ipNo As String) As DataTable
            Return DrugRequisitions(ipNo, "M", "Y", "")
        End Function

        Private Function ProcedureRequisitions(ByVal ipNo As String, ByVal status As String) As DataTable
            ' Procedures always use the literal cancel flag 'C'. An empty status lists the
            ' cancelled procedures; any other status lists the non-cancelled ones with that
            ' prc_status, and in the cancelled case @p2 goes unused.
            Dim filter As String = If(status = "", "r.prc_cancel = 'C'", "r.prc_cancel is distinct from 'C' and r.prc_status = @p2")
            ' Two columns come back: bmc_slno1 holds the bare serial, and bmc_slno holds the
            ' display text built as in DrugRequisitions.
            Return SqlHelper.ExecuteDataTable("select r.pr_slno bmc_slno1, r.pr_slno || '-' || coalesce(o.ouc_desc, '') || ' ' || to_char(r.prd_date, 'DD/MM/YYYY') bmc_slno" &
                " from procreq r left join outlet o on o.ou_code = r.ou_code where r.ip_no = @p1 and " & filter & " order by r.pr_slno", ipNo, status)
        End Function

        Public Function GetCompletedProcedureRequisitionDetails(ByVal ipNo As String) As DataTable
            Return ProcedureRequisitions(ipNo, "C")
        End Function

        Public Function GetPendingProcedureRequisitionDetails(ByVal ipNo As String) As DataTable
            Return ProcedureRequisitions(ipNo, "P")
        End Function

        Public Function GetCancelledProcedureRequisitionDetails(ByVal ipNo As String) As DataTable
            ' The empty status selects the procedures whose prc_cancel is 'C'.
            Return ProcedureRequisitions(ipNo, "")
        End Function

        Private Function SurgeryRequisitions(ByVal ipNo As String, ByVal status As String) As DataTable
            ' Surgeries have no separate cancel column; the list is filtered only by rq_status.
            ' The wrappers below pass D, R, A and C, while status 'S' is handled by
            ' GetPendingScheduledSurgeryRequisitionDetails.
            Return SqlHelper.ExecuteDataTable("select sr_slno, sr_slno || '-' || coalesce(src_desc, '') bmc_slno from surgeryreq where ip_no = @p1 and rq_status = @p2 order by sr_slno", ipNo, status)
        End Function

        Public Function GetCompletedSurgeryRequisitionDetails(ByVal ipNo As String) As DataTable
            ' Completed surgeries are rq_status 'D', the same status that
            ' GetCompletedSurgeryRequisitionSurgeryDetails requires.
            Return SurgeryRequisitions(ipNo, "D")
        End Function

        Public Function GetPendingRequestedSurgeryRequisitionDetails(ByVal ipNo As String) As DataTable
            Return SurgeryRequisitions(ipNo, "R")
        End Function

        Public Function GetPendingAcknoledgedSurgeryRequisitionDetails(ByVal ipNo As String) As DataTable
            Return SurgeryRequisitions(ipNo, "A")
        End Function

        Public Function GetCancelledSurgeryRequisitionDetails(ByVal ipNo As String) As DataTable
            ' Cancelled surgeries are rq_status 'C', which CancelDischargeRequest sets for the Sr
            ' statuses.
            Return SurgeryRequisitions(ipNo, "C")
        End Function

        ''' <summary>Scheduled surgeries, one row a theatre booking, with its TB_CANCEL flag.</summary>
        Public Function GetPendingScheduledSurgeryRequisitionDetails(ByVal ipNo As String) As DataTable
            ' Because of the left join, a surgery with several bookings appears once per booking.
            ' A surgery with no booking appears once, with tb_cancel reported as 'N' through the
            ' coalesce, so to a caller it looks the same as one with an active booking.
            Return SqlHelper.ExecuteDataTable("select s.sr_slno, s.sr_slno || '-' || coalesce(s.src_desc, '') bmc_slno, coalesce(b.tb_cancel, 'N') tb_cancel" &
                " from surgeryreq s left join theatrebooking b on b.sr_slno = s.sr_slno where s.ip_no = @p1 and s.rq_status = 'S' order by s.sr_slno", ipNo)
        End Function

        Public Function GetPendingFandBRequisitionDetails(ByVal ipNo As String) As DataTable
            ' Lists the food and beverage orders (kot) whose kotc_status is 'P', in kotno order.
            Return SqlHelper.ExecuteDataTable("select kotno, pagedate(kotdate) kotdate from kot where ip_no = @p1 and kotc_status = 'P' order by kotno", ipNo)
        End Function

#End Region

#Region "Request details"

        ''' <summary>A pharmacy requisition with its item lines.</summary>
        Public Function GetPharmacyRequisitionPendingDetails(ByVal drSlNo As String) As DataTable
            ' Pharmacy requisitions are drc_type 'P'. A serial that belongs to a refund
            ' requisition returns no rows here.
            Return DrugRequisitionLines(drSlNo, "P")
        End Function

        Public Function GetPharmacyRefundRequisitionPendingDetails(ByVal drSlNo As String) As DataTable
            ' Refunds are drc_type 'M', so the same serial can only match one of these two
            ' methods.
            Return DrugRequisitionLines(drSlNo, "M")
        End Function

        Private Function DrugRequisitionLines(ByVal drSlNo As String, ByVal reqType As String) As DataTable
            ' The lines table is an inner join, so a requisition without item lines returns an
            ' empty table. The header columns (cancel flag, outlet, date, user) repeat on every
            ' line row.
            Return SqlHelper.ExecuteDataTable("select r.drc_cancel, o.ouc_phname phname, pagedate(r.drd_date) drd_date, u.usc_name, o.ouc_desc, d.bmc_slno, d.medname, d.drn_qty" &
                " from drugreq r join drugreqdet d on d.dr_slno = r.dr_slno left join outlet o on o.ou_code = r.ou_code left join users u on u.us_code = r.us_code" &
                " where r.dr_slno = @p1 and r.drc_type = @p2 order by d.bmc_slno", drSlNo, reqType)
        End Function

        Public Function GetProcedureRequisitionPendingDetails(ByVal prSlNo As String) As DataTable
            ' Works like DrugRequisitionLines, with one row per item line and the header columns
            ' repeated, but without any type filter.
            Return SqlHelper.ExecuteDataTable("select r.prc_cancel, o.ouc_phname phname, pagedate(r.prd_date) prd_date, u.usc_name, o.ouc_desc, d.bmc_slno, d.medname, d.prn_qty" &
                " from procreq r join procreqdet d on d.pr_slno = r.pr_slno left join outlet o on o.ou_code = r.ou_code left join users u on u.us_code = r.us_code" &
                " where r.pr_slno = @p1 order by d.bmc_slno", prSlNo)
        End Function

        ''' <summary>What was requested for a surgery.</summary>
        Public Function GetCompletedSurgeryRequisitionRequestedDetails(ByVal srSlNo As String) As DataTable
            ' No status filter and only left joins, so any surgery serial that exists gives one
            ' row, with null names where the doctor, user or outlet is missing.
            Return SqlHelper.ExecuteDataTable("select s.src_priority, pagedate(s.rq_date) rq_date, s.src_desc, pagedate(s.rq_surdate) rq_surdate, d.doc_name, u.usc_name, o.ouc_desc" &
                " from surgeryreq s left join doctor d on d.do_code = s.do_code left join users u on u.us_code = s.us_code left join outlet o on o.ou_code = s.ou_code" &
                " where s.sr_slno = @p1", srSlNo)
        End Function

        ''' <summary>The surgery done, in the theatre it was booked in.</summary>
        Public Function GetCompletedSurgeryRequisitionSurgeryDetails(ByVal srSlNo As String) As DataTable
            ' Rows come back only once the surgery is done (rq_status 'D'). Only bookings with
            ' tb_cancel 'N' are joined, and the doctor comes from that booking, or from the
            ' request when there is no active booking. More than one active booking gives more
            ' than one row.
            Return SqlHelper.ExecuteDataTable("select t.thc_desc, pagedate(s.srd_date) srd_date, s.src_desc, s.srn_hours, d.doc_name" &
                " from surgeryreq s left join theatrebooking b on b.sr_slno = s.sr_slno and b.tb_cancel = 'N' left join theatre t on t.th_code = b.th_code" &
                " left join doctor d on d.do_code = coalesce(b.do_code, s.do_code) where s.sr_slno = @p1 and s.rq_status = 'D'", srSlNo)
        End Function

        ''' <summary>The theatre booking of a scheduled surgery.</summary>
        Public Function GetScheduledSurgeryRequisitionSurgeryDetails(ByVal srSlNo As String) As DataTable
            ' The booking is an inner join limited to tb_cancel 'N', so a scheduled surgery whose
            ' bookings were all cancelled returns an empty table.
            Return SqlHelper.ExecuteDataTable("select t.thc_desc, pagedate(b.tbd_date) tbd_date, s.src_desc, pagedate(b.bkd_date) bkd_date, pagedate(b.tbd_enddate) tbd_enddate, d.doc_name" &
                " from theatrebooking b join surgeryreq s on s.sr_slno = b.sr_slno left join theatre t on t.th_code = b.th_code left join doctor d on d.do_code = b.do_code" &
                " where b.sr_slno = @p1 and b.tb_cancel = 'N'", srSlNo)
        End Function

#End Region

#Region "Checks before a discharge"

        ''' <summary>The admission's pharmacy requisitions not completed, cancelled ones too (DRC_CANCEL "C").</summary>
        Public Function GetPendingPharmacyRequestDetails(ByVal ipNo As String) As DataTable
            ' Unlike PendingRequestCountSql, this keeps the cancelled requisitions, so a caller
            ' must check drc_cancel before treating a row as blocking.
            Return SqlHelper.ExecuteDataTable("select dr_slno, drc_cancel from drugreq where ip_no = @p1 and drc_type = 'P' and drc_status = 'P'", ipNo)
        End Function

        ''' <summary>The admission's refund requisitions not completed, cancelled ones too (DRC_CANCEL "Y").</summary>
        Public Function GetPendingPharmacyRefundRequestDetails(ByVal ipNo As String) As DataTable
            ' Refunds likewise keep the cancelled ones, where drc_cancel is 'Y'.
            Return SqlHelper.ExecuteDataTable("select dr_slno, drc_cancel from drugreq where ip_no = @p1 and drc_type = 'M' and drc_status = 'P'", ipNo)
        End Function

        ''' <summary>The admission's procedure requisitions still pending.</summary>
        Public Function GetPendingProcedureRequestDetails(ByVal ipNo As String) As DataTable
            ' Cancelled procedures are already filtered out, so prc_cancel in these rows is never
            ' 'C'.
            Return SqlHelper.ExecuteDataTable("select pr_slno, prc_cancel from procreq where ip_no = @p1 and prc_status = 'P' and prc_cancel is distinct from 'C'", ipNo)
        End Function

        ''' <summary>The admission's surgery requests not done, one row a theatre booking.</summary>
        Public Function GetPendingSurgeryRequestDetails(ByVal ipNo As String) As DataTable
            ' The filter takes every status other than 'D', including cancelled ('C') and
            ' scheduled ('S') surgeries, with one row per booking and 'N' when there is no
            ' booking. Callers must read rq_status and tb_cancel to know what still blocks a
            ' discharge.
            Return SqlHelper.ExecuteDataTable("select s.sr_slno, s.rq_status, coalesce(b.tb_cancel, 'N') tb_cancel from surgeryreq s left join theatrebooking b on b.sr_slno = s.sr_slno" &
                " where s.ip_no = @p1 and s.rq_status <> 'D'", ipNo)
        End Function

#End Region

#Region "Changes"

        ''' <summary>
        ''' Cancels a pending request for the status code of its tree node: Pp pharmacy, Mr refund,
        ''' Pr procedure, Sr / SrReq / Srack / Srsch surgery (its theatre booking too). True when a
        ''' request was cancelled.
        ''' </summary>
        Public Function CancelDischargeRequest(ByVal slNo As String, ByVal status As String, ByVal userCode As String) As Boolean
            Dim sql As String
            ' Each branch touches only a request that is still pending. The pharmacy, refund and
            ' procedure branches also require the cancel column to be null, so a second call on
            ' the same serial changes nothing and returns False.
            Select Case status
                Case "Pp"
                    sql = "update drugreq set drc_cancel = 'C', drc_cancelus_code = @p2 where dr_slno = @p1 and drc_type = 'P' and drc_status = 'P' and drc_cancel is null"
                Case "Mr"
                    sql = "update drugreq set drc_cancel = 'Y', drc_cancelus_code = @p2 where dr_slno = @p1 and drc_type = 'M' and drc_status = 'P' and drc_cancel is null"
                Case "Pr"
                    sql = "update procreq set prc_cancel = 'C', prc_cancelus_code = @p2 where pr_slno = @p1 and prc_status = 'P' and prc_cancel is null"
                Case "Sr", "SrReq", "Srack", "Srsch"
                    ' PostgreSQL runs every data-modifying WITH clause to completion in one
                    ' snapshot, so b cannot see s's update except through its returning list. That
                    ' is why b picks its bookings from s: a request that was not in R, A or S
                    ' keeps its bookings.
                    sql = "with s as (update surgeryreq set rq_status = 'C', rqc_cancelus_code = @p2 where sr_slno = @p1 and rq_status in ('R', 'A', 'S') returning sr_slno)," &
                          " b as (update theatrebooking set tb_cancel = 'Y' where sr_slno in (select sr_slno from s)) select count(*) from s"
                Case Else
                    ' An unknown status code returns False without any database call.
                    Return False
            End Select
            ' The single-update branches are wrapped so they also return a row count. The surgery
            ' branch already begins with "with" and counts s itself, so it is left as it is.
            If Not sql.StartsWith("with") Then
                sql = "with u as (" & sql & " returning 1) select count(*) from u"
            End If
            ' Any count above 0 means a request was cancelled. Example: status Pp on a serial
            ' whose drc_cancel is already 'C' updates no row, so the count is "0" and the result
            ' is False.
            Return SqlHelper.ExecuteScalar(sql, slNo, userCode) <> "0"
        End Function

        ''' <summary>
        ''' Discharges the admission, or with isEdit changes its saved discharge: date, status,
        ''' doctor, user and reason go on the admission, its room allocation is released with type
        ''' "D" and the bed is freed; status "E" records the death from the DTO. Answers "" when
        ''' saved, "D" for a time in the future, "P" while requests are pending, "N" when there was
        ''' no such admission to change.
        ''' </summary>
        Public Function SaveDischargeEntry(ByVal death As DeathEntryDto, ByVal status As String, ByVal userCode As String, ByVal ipNo As String, ByVal rmSlNo As String,
                                           ByVal dischargeDate As Date, ByVal doCode As String, ByVal bdCode As String, ByVal hoCode As String, ByVal isEdit As Boolean,
                                           ByVal ptNo As String, ByVal reason As String) As String
            ' Compared with the server's local clock. A discharge time even slightly ahead of it
            ' returns "D" before the database is queried.
            If dischargeDate > DateTime.Now Then
                Return "D"
            End If
            ' The count covers pending pharmacy requisitions not cancelled with 'C', refunds not
            ' cancelled with 'Y', pending procedures, surgeries still requested or acknowledged,
            ' and scheduled surgeries with an active booking. Any non-zero total stops the save
            ' with "P". A scheduled surgery whose bookings are all cancelled does not count.
            If SqlHelper.ExecuteScalar(PendingRequestCountSql, ipNo) <> "0" Then
                Return "P"
            End If
            ' A default DTO lets the argument list read death fields unconditionally. For statuses
            ' other than 'E', dr inserts nothing, so those values are never stored.
            If death Is Nothing Then
                death = New DeathEntryDto
            End If
            ' adm changes the admission only when the hospital and patient match and the saved
            ' discharge state equals isEdit: a first discharge needs ipd_disc null with isEdit
            ' False, and an edit needs a discharge with isEdit True. If adm matches nothing, rm,
            ' bd and dr change nothing either. rm releases open allocations and rewrites the date
            ' of ones already released with 'D'. dr skips the insert when the admission already
            ' has a death row, so editing an expired discharge adds no duplicate.
            Dim saved As String = SqlHelper.ExecuteScalar(
                "with adm as (update ipadmission set ipd_disc = @p2, ipc_status = @p3, ipc_disdocode = @p4, ipc_disus_code = @p5, ipc_disreason = @p6" &
                "   where ip_no = @p1 and mh_code = @p7 and pt_no = @p9 and (ipd_disc is not null) = @p10 returning ip_no)," &
                " rm as (update rmall set rmc_relesetype = 'D', rmd_reldate = @p2 where ip_no in (select ip_no from adm) and (rmc_relesetype is null or rmc_relesetype = 'D'))," &
                " bd as (update bed set bdc_status = 'V' where bd_code = @p8 and exists (select 1 from adm))," &
                " dr as (insert into deathregister (pt_no, ip_no, sa_code, ptc_ptname, ptc_loadd1, ptc_loadd2, ptc_loadd3, ptc_loadd4, drc_addocode, bd_code, drc_sex," &
                "   ptn_yearage, ptn_monthage, ptn_dayage, re_code, drd_date, drd_admn, drd_death, drc_mhcode, us_code)" &
                "   select @p9, @p1, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p8, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p7, @p5" &
                "   where @p3 = 'E' and exists (select 1 from adm) and not exists (select 1 from deathregister where ip_no = @p1))" &
                " select count(*) from adm",
                ipNo, dischargeDate, status, doCode, userCode, reason, hoCode, bdCode, ptNo, isEdit,
                death.SA_CODE, death.PTC_PTNAME, death.PTC_LOADD1, death.PTC_LOADD2, death.PTC_LOADD3, death.PTC_LOADD4, death.DRC_ADDOCODE, death.DRC_SEX,
                death.PTN_YEARAGE, death.PTN_MONTHAGE, death.PTN_DAYAGE, death.RE_CODE, death.DRD_DATE, death.DRD_ADMN, death.DRD_DEATH)
            ' A count of 1 is success and is reported as "". Any other count reports "N" and
            ' leaves the database unchanged.
            Return If(saved = "1", "", "N")
        End Function

        ''' <summary>
        ''' Undoes the discharge of the admission: it is current again, its room allocation open and
        ''' the bed occupied; the audit record is written. True when done.
        ''' </summary>
        Public Function DeleteDischargeEntry(ByVal userCode As String, ByVal ipNo As String, ByVal slNo As String, ByVal bdCode As String, ByVal hoCode As String,
                                             ByVal ptNo As String, ByVal log As ApplogDto) As Boolean
            ' The update only applies when the admission matches the hospital and patient and is
            ' currently discharged. Only allocations released with 'D' are reopened, and the bed
            ' and audit row change only when adm did. The audit row takes the patient and hospital
            ' from ptNo and hoCode, and its user from log.US_CODE or, when that is Nothing,
            ' userCode. log must not be Nothing, because its members are read while the arguments
            ' are built. Death register rows are left in place.
            Dim deleted As String = SqlHelper.ExecuteScalar(
                "with adm as (update ipadmission set ipd_disc = null, ipc_status = null, ipc_disdocode = null, ipc_disus_code = null, ipc_disreason = null" &
                "   where ip_no = @p1 and mh_code = @p2 and pt_no = @p3 and ipd_disc is not null returning ip_no)," &
                " rm as (update rmall set rmc_relesetype = null, rmd_reldate = null where ip_no in (select ip_no from adm) and rmc_relesetype = 'D')," &
                " bd as (update bed set bdc_status = 'O' where bd_code = @p4 and exists (select 1 from adm))," &
                " lg as (insert into applog (apc_module, apc_docno, apc_type, apc_before, apc_action, apc_after, pt_no, us_code, apc_reason, apc_mhcode, apc_machine, apc_osuser, apc_modulefrom)" &
                "   select @p5, @p6, @p7, @p8, @p9, @p10, @p3, @p11, @p12, @p2, @p13, @p14, @p15 where exists (select 1 from adm))" &
                " select count(*) from adm",
                ipNo, hoCode, ptNo, bdCode, log.APC_MODULE, log.APC_DOCNO, log.APC_TYPE, log.APC_BEFORE, log.APC_ACTION, log.APC_AFTER, If(log.US_CODE, userCode),
                log.APC_REASON, log.APC_MACHINE, log.APC_OSUSER, log.APC_MODULEFROM)
            ' True only when exactly one admission was reopened. Otherwise nothing was changed.
            Return deleted = "1"
        End Function

#End Region

    End Class

End Namespace
