''' <summary>The requisition tree, a request's details, and cancelling a pending request.</summary>
Public Class RequisitionTreeTests

    <Fact>
    Public Sub LoadPatient_ListsEachRequestUnderItsStatus()
        ' FBRequest=Y is needed here, or the F and B branch (tvwDischarge_4) would not be
        ' rendered.
        Dim user As New SiteClient("U001", "FBRequest=Y")
        user.PostBack("btPatientSearch", "txtPatientNo", "P0002")
        ' Pharmacy, refund, procedure: Completed, Pending, Cancelled.
        Assert.StartsWith("DR1001-", user.NodesUnder("tvwDischarge_0_0").Single())
        ' Node ids run tvwDischarge_category_status, and NodesUnder returns only direct children;
        ' Contains is used where a status node holds more than one request.
        Assert.Contains(user.NodesUnder("tvwDischarge_0_1"), Function(n) n.StartsWith("DR1002-"))
        Assert.StartsWith("DR1003-", user.NodesUnder("tvwDischarge_0_2").First())
        Assert.StartsWith("DR1004-", user.NodesUnder("tvwDischarge_1_0").Single())
        Assert.Contains(user.NodesUnder("tvwDischarge_1_2"), Function(n) n.StartsWith("DR1006-"))
        Assert.StartsWith("PR2001-", user.NodesUnder("tvwDischarge_2_0").Single())
        Assert.Contains(user.NodesUnder("tvwDischarge_2_2"), Function(n) n.StartsWith("PR2003-"))
        ' Surgery: Completed; Pending: Requested, Acknowledged, Scheduled; Cancelled.
        Assert.Equal({"SR3001-Appendectomy"}, user.NodesUnder("tvwDischarge_3_0"))
        ' Pending surgery is split into sub-nodes in the order Requested, Acknowledged, Scheduled,
        ' so _3_1_1 is Acknowledged; surgery nodes carry the surgery name after the dash, hence
        ' exact matches.
        Assert.Equal({"SR3003-Cataract Surgery"}, user.NodesUnder("tvwDischarge_3_1_1"))
        Assert.Contains("SR3005-Tonsillectomy", user.NodesUnder("tvwDischarge_3_2"))
        ' F and B: only the open kitchen order.
        Assert.StartsWith("KOT501 - ", user.NodesUnder("tvwDischarge_4_0").Single())
    End Sub

    <Theory>
    <InlineData("DR1001", "Medicine Requisition Details", "Amoxicillin 250 mg 14")>
    <InlineData("DR1003", "Cancelled", "Cetirizine 10 mg 7")>
    <InlineData("DR1004", "Medicine Refund Requisition Details", "Amoxicillin 250 mg 4")>
    <InlineData("DR1006", "Cancelled", "Ondansetron 4 mg 1")>
    <InlineData("PR2001", "Procedure Requisition Details", "Chest X-Ray 1")>
    <InlineData("PR2003", "Cancelled", "Ultrasound Abdomen 1")>
    <InlineData("SR3001", "Status : Completed", "Theater : Theatre 1")>
    <InlineData("SR3002", "Status : Requested", "Surgery : Hernia Repair")>
    <InlineData("SR3003", "Status : Acknowledged", "Surgery : Cataract Surgery")>
    <InlineData("SR3004", "Status : Scheduled", "Theater : Theatre 2")>
    <InlineData("SR3005", "Surgery Cancelled Details", "Surgery : Tonsillectomy")>
    Public Sub SelectRequest_ShowsItsDetails(ByVal request As String, ByVal heading As String, ByVal line As String)
        ' Details strips the tags of the ptVisit panel and collapses whitespace, so a line such as
        ' "Amoxicillin 250 mg 14" matches across table cells.
        Dim user As New SiteClient("U001")
        user.PostBack("btPatientSearch", "txtPatientNo", "P0002")
        ' SelectNode posts the tree's own postback argument for the first node whose text starts
        ' with the request number.
        user.SelectNode(request)
        Assert.Contains("Request# : " & request, user.Details())
        Assert.Contains(heading, user.Details())
        Assert.Contains(line, user.Details())
    End Sub

    <Fact>
    Public Sub SelectRequest_TellsWhetherItCanBeCancelled()
        Dim user As New SiteClient("U001")
        user.PostBack("btPatientSearch", "txtPatientNo", "P0002")
        user.SelectNode("DR1002")
        ' A pending drug request reports Pending, a scheduled surgery reports SchPending, and a
        ' cancelled request reports an empty value with hfCancelStatus set to Y.
        Assert.Equal("Pending", user.Value("hfPendingStatus"))
        user.SelectNode("SR3004")
        Assert.Equal("SchPending", user.Value("hfPendingStatus"))
        user.SelectNode("DR1003")
        Assert.Equal("", user.Value("hfPendingStatus"))
        Assert.Equal("Y", user.Value("hfCancelStatus"))
    End Sub

    <Fact>
    Public Sub Cancel_WithoutARequestSelected_Warns()
        Dim user As New SiteClient("U001")
        user.PostBack("btPatientSearch", "txtPatientNo", "P0002")
        user.PostBack("btCancel")
        Assert.Equal({"Warning: Please select the item for cancel"}, user.Messages())
        ' Selecting the status node Completed selects something that is not a request, which gives
        ' a different warning from having nothing selected.
        user.SelectNode("Completed")
        user.PostBack("btCancel")
        Assert.Equal({"Warning: Please select the text for cancel"}, user.Messages())
    End Sub

    <Theory>
    <InlineData("DR1009", "tvwDischarge_0_2", "select drc_cancel || drc_cancelus_code from drugreq where dr_slno = 'DR1009'", "CU001")>
    <InlineData("DR1010", "tvwDischarge_1_2", "select drc_cancel || drc_cancelus_code from drugreq where dr_slno = 'DR1010'", "YU001")>
    <InlineData("PR2005", "tvwDischarge_2_2", "select prc_cancel || prc_cancelus_code from procreq where pr_slno = 'PR2005'", "CU001")>
    <InlineData("SR3006", "tvwDischarge_3_2", "select rq_status || rqc_cancelus_code from surgeryreq where sr_slno = 'SR3006'", "CU001")>
    <InlineData("SR3007", "tvwDischarge_3_2", "select rq_status || tb_cancel from surgeryreq join theatrebooking using (sr_slno) where sr_slno = 'SR3007'", "CY")>
    Public Sub Cancel_PendingRequest_MovesItUnderCancelled(ByVal request As String, ByVal cancelledNode As String, ByVal recorded As String, ByVal expected As String)
        Dim user As New SiteClient("U001")
        ' Cancelling writes to the database, and this uses patient P0015, whose requests the other
        ' tests do not read.
        user.PostBack("btPatientSearch", "txtPatientNo", "P0015")
        user.SelectNode(request)
        user.PostBack("btCancel")
        ' A successful cancel raises no message, and the request reappears under its category's
        ' Cancelled node.
        Assert.Empty(user.Messages())
        Assert.Contains(user.NodesUnder(cancelledNode), Function(n) n.StartsWith(request & "-"))
        ' Each query joins two columns with ||, for example cancel flag C followed by canceller
        ' U001 gives CU001, and Scalar returns that as text.
        Assert.Equal(expected, SiteClient.Scalar(recorded))
    End Sub

End Class
