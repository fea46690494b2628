Imports System.Globalization

''' <summary>Saving a discharge, editing and deleting a saved one, and the status Expired.</summary>
Public Class DischargeTests

    ''' <summary>
    ''' Formats a time the way the page shows its dates, using invariant culture so the slashes and
    ''' the AM/PM marker stay fixed. For example, 14:30 comes out as the date followed by "02:30:00
    ''' PM".
    ''' </summary>
    Private Shared Function PageTime(ByVal time As Date) As String
        Return time.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub Save_DischargesTheAdmissionAndFreesTheBed()
        Dim user As New SiteClient("U001")
        ' The patient is loaded before the save posts back. The save then sends status R together
        ' with the reason.
        user.PostBack("btPatientSearch", "txtPatientNo", "P0017")
        user.PostBack("btnadvsav", "DdlStatus", "R", "hdnreason", "Recovered well")
        Assert.Equal({"Info: Data saved successfully"}, user.Messages())
        Assert.Equal("", user.Value("txtPatientNo"))
        ' The three columns are joined into one string, so a single query checks status R, user
        ' U001 and the reason together, and only on a row that now has a discharge date.
        Assert.Equal("RU001Recovered well", SiteClient.Scalar("select ipc_status || ipc_disus_code || ipc_disreason from ipadmission where ip_no = 'IP0017' and ipd_disc is not null"))
        ' The admission's room rows end differently: RM0017 gets release type D while RM0017A
        ' keeps T, and bed B117 ends with status V.
        Assert.Equal("D", SiteClient.Scalar("select rmc_relesetype from rmall where rm_slno = 'RM0017'"))
        Assert.Equal("T", SiteClient.Scalar("select rmc_relesetype from rmall where rm_slno = 'RM0017A'"))
        Assert.Equal("V", SiteClient.Scalar("select bdc_status from bed where bd_code = 'B117'"))
    End Sub

    <Fact>
    Public Sub Save_Expired_RecordsTheDeath()
        Dim user As New SiteClient("U001")
        user.PostBack("btPatientSearch", "txtPatientNo", "P0014")
        ' The death time is set two hours in the past. PageTime gives it the page's text form, so
        ' it can be compared as a string with the stored date read back through pagedate.
        Dim death As String = PageTime(DateTime.Now.AddHours(-2))
        user.PostBack("btnadvsav", "DdlStatus", "E", "txtDeathDate", death)
        Assert.Equal({"Info: Data saved successfully"}, user.Messages())
        Assert.Equal(death & " Vijay Pillai D01 M", SiteClient.Scalar("select pagedate(drd_death) || ' ' || ptc_ptname || ' ' || drc_addocode || ' ' || drc_sex from deathregister where ip_no = 'IP0014'"))
        Assert.Equal("E", SiteClient.Scalar("select ipc_status from ipadmission where ip_no = 'IP0014'"))
    End Sub

    ''' <summary>
    ''' Each row gives a patient, a status, a time case and the expected start of the one message
    ''' shown. An empty patient skips the loading step.
    ''' </summary>
    <Theory>
    <InlineData("", "R", "", "Warning: Please enter patient ID")>
    <InlineData("P0018", "0", "", "Warning: Please Enter status")>
    <InlineData("P0018", "E", "", "Warning: Please Enter Death Date")>
    <InlineData("P0018", "R", "none", "Warning: Please enter discharge date")>
    <InlineData("P0018", "R", "future", "Warning: Discharge time cannot be future time")>
    <InlineData("P0018", "R", "before room", "Warning: Discharge date should be greater than room occupy date")>
    <InlineData("P0003", "R", "", "Warning: Please cancel pending pharmacy request")>
    <InlineData("P0004", "R", "", "Warning: Billing Already Done. Cannot Edit")>
    <InlineData("P0005", "R", "", "Warning: Divya Menon already started the preparation of discharge bill of this patient. Stop the discharge bill preparation and continue..")>
    Public Sub Save_RefusesWithItsMessage(ByVal patient As String, ByVal status As String, ByVal time As String, ByVal message As String)
        Dim user As New SiteClient("U001")
        If patient <> "" Then user.PostBack("btPatientSearch", "txtPatientNo", patient)
        ' Starts from the discharge time the page filled in and replaces it only for the named
        ' cases: "future" is three hours ahead and "before room" is thirty days back.
        Dim dischargeTime As String = user.Value("txtDate")
        If time = "none" Then dischargeTime = ""
        If time = "future" Then dischargeTime = PageTime(DateTime.Now.AddHours(3))
        If time = "before room" Then dischargeTime = PageTime(DateTime.Now.AddDays(-30))
        user.PostBack("btnadvsav", "DdlStatus", status, "txtDate", dischargeTime)
        ' StartsWith lets a longer message still match, and Single requires exactly one message.
        Assert.StartsWith(message, user.Messages().Single())
        ' An empty result means the refused save left no discharge time in the last hour for this
        ' patient.
        Assert.Equal("", SiteClient.Scalar("select ipd_disc from ipadmission where pt_no = @p1 and ipd_disc > now() - interval '1 hour'", patient))
    End Sub

    <Fact>
    Public Sub SaveAndDelete_BillInPreparation_QuoteInTheUserNameStaysInTheMessage()
        ' The doubled apostrophe is SQL quoting for one quote in the name. Finally restores the
        ' name the other tests expect.
        SiteClient.Scalar("update users set usc_name = 'Divya D''Souza' where us_code = 'U004'")
        Try
            Dim user As New SiteClient("U001")
            user.PostBack("btPatientSearch", "txtPatientNo", "P0005")
            user.PostBack("btnadvsav", "DdlStatus", "R")
            Assert.Contains("ShowError('Warning',' Divya D\u0027Souza already started the preparation", user.Page)
            user.PostBack("btDeletePatient", "hdnreason", "wrong entry")
            Assert.Contains("ShowError('Warning',' Divya D\u0027Souza already started the preparation", user.Page)
        Finally
            SiteClient.Scalar("update users set usc_name = 'Divya Menon' where us_code = 'U004'")
        End Try
    End Sub

    <Fact>
    Public Sub Edit_FindsTheSavedDischargeAndSavesItAgain()
        Dim user As New SiteClient("U001")
        ' Edit loads the patient through the search field rather than the patient box.
        user.PostBack("btneditPatient", "txtPatientSearch", "P0006")
        Assert.Empty(user.Messages())
        Assert.Equal("Lucy George", user.Value("txtPatientName"))
        ' The shown discharge date must match the stored one as formatted by pagedate.
        Assert.Equal(SiteClient.Scalar("select pagedate(ipd_disc) from ipadmission where ip_no = 'IP0006'"), user.Value("txtDate"))
        Assert.Equal("R", user.SelectedStatus())
        Assert.False(user.IsDisabled("btDelete"))
        Assert.Contains("$(PatientSearch).closest('.ui-dialog-content').dialog('close');", user.Page)
        ' Saving again with status Q overwrites the stored status on the same admission.
        user.PostBack("btnadvsav", "DdlStatus", "Q")
        Assert.Equal({"Info: Data saved successfully"}, user.Messages())
        Assert.Equal("Q", SiteClient.Scalar("select ipc_status from ipadmission where ip_no = 'IP0006' and ipd_disc is not null"))
    End Sub

    <Fact>
    Public Sub Edit_RefusesOrWarns()
        Dim user As New SiteClient("U001")
        user.PostBack("btneditPatient", "txtPatientSearch", "P0007")
        ' P0007 still loads but with a warning and Delete disabled. P0003 has no saved discharge.
        ' P0012 loads with the date and status locked and the diagnosis shown.
        Assert.Contains("Warning: Death Entry Already Started in OP For This Patient, Editing Not Possible", user.Messages())
        Assert.True(user.IsDisabled("btDelete"))
        user.PostBack("btneditPatient", "txtPatientSearch", "P0003")
        Assert.Equal({"Warning: Discharge not found"}, user.Messages())
        user.PostBack("btneditPatient", "txtPatientSearch", "P0012")
        Assert.True(user.IsDisabled("txtDate"))
        Assert.True(user.IsDisabled("DdlStatus"))
        Assert.Contains("$('#txtDeathDate').attr('disabled', 'disabled');", user.Page)
        Assert.Contains("ShowDiagnosis();", user.Page)
        ' U002 opens the same discharge that U001 can delete, but gets Delete disabled.
        Dim noRights As New SiteClient("U002")
        noRights.PostBack("btneditPatient", "txtPatientSearch", "P0006")
        Assert.True(noRights.IsDisabled("btDelete"))
    End Sub

    <Fact>
    Public Sub Delete_UndoesTheDischargeAndWritesTheAudit()
        Dim user As New SiteClient("U001")
        user.PostBack("btneditPatient", "txtPatientSearch", "P0016")
        ' The expected audit row joins reason, user, action and machine. The local test client
        ' appears as 127.0.0.1.
        user.PostBack("btDeletePatient", "hdnreason", "Patient's request")
        Assert.Equal({"Info: Discharge deleted successfully"}, user.Messages())
        Assert.Contains("ShowBedStatusDialog();", user.Page)
        ' Deleting clears the discharge date and the room release type, and returns bed B116 to
        ' status O.
        Assert.Equal("", SiteClient.Scalar("select ipd_disc from ipadmission where ip_no = 'IP0016'"))
        Assert.Equal("", SiteClient.Scalar("select rmc_relesetype from rmall where rm_slno = 'RM0016'"))
        Assert.Equal("O", SiteClient.Scalar("select bdc_status from bed where bd_code = 'B116'"))
        Assert.Equal("Patients request U001 C 127.0.0.1", SiteClient.Scalar("select apc_reason || ' ' || us_code || ' ' || apc_action || ' ' || apc_machine from applog where apc_docno = 'IP0016'"))
    End Sub

    <Theory>
    <InlineData("P0012", "Warning: Billing Already Done. Cannot Delete.")>
    <InlineData("P0013", "Warning: Please cancel pending Lab request")>
    <InlineData("P0007", "Warning: Death entry already started in OP for this patient, Cannot Delete")>
    Public Sub Delete_RefusesWithItsMessage(ByVal patient As String, ByVal message As String)
        Dim user As New SiteClient("U001")
        user.PostBack("btneditPatient", "txtPatientSearch", patient)
        user.PostBack("btDeletePatient", "hdnreason", "wrong entry")
        ' Last is used because loading for edit can add its own warning first, as P0007 does.
        Assert.Equal(message, user.Messages().Last())
        ' A refused delete must keep the discharge date and write no audit row for the patient.
        Assert.NotEqual("", SiteClient.Scalar("select ipd_disc from ipadmission where pt_no = @p1", patient))
        Assert.Equal("0", SiteClient.Scalar("select count(*) from applog where pt_no = @p1", patient))
    End Sub

    <Fact>
    Public Sub StatusExpired_ShowsTheDeathDateOrGoesToDeathEntry()
        Dim user As New SiteClient("U001")
        user.PostBack("btPatientSearch", "txtPatientNo", "P0015")
        ' The status change posts back with DdlStatus itself as the event target.
        user.PostBack("DdlStatus", "DdlStatus", "E")
        Assert.Contains("$('#txtDeathDate').css('visibility', 'visible');", user.Page)
        ' For U003 the same choice sends the browser to the Death Entry page instead of showing
        ' the field, so the test checks the redirect location.
        Dim lakeUser As New SiteClient("U003")
        lakeUser.PostBack("btPatientSearch", "txtPatientNo", "P0011")
        lakeUser.PostBack("DdlStatus", "DdlStatus", "E")
        Assert.Equal("/IP/Deathentry.aspx", lakeUser.Location)
    End Sub

End Class
