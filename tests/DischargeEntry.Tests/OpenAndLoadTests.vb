Imports System.Globalization

''' <summary>Opening the page, from a requisition or from death entry, and loading a patient.</summary>
Public Class OpenAndLoadTests

    <Fact>
    Public Sub OpenPage_SetsDischargeDateAndIpParametersAndSaveByAddRight()
        Dim user As New SiteClient("U001")
        ' The shown date is parsed with a fixed 12-hour pattern under the invariant culture, so a
        ' page that renders the date in any other format makes ParseExact throw rather than fail
        ' the range check.
        Dim shown As Date = Date.ParseExact(user.Value("txtDate"), "dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
        ' A ten-minute window around the test's clock allows for the time between the site
        ' rendering the value and this check.
        Assert.InRange(shown, DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(5))
        Assert.Equal("N", user.Value("hfisdeathentry"))
        Assert.Equal("0", user.Value("hfgracedays"))
        Assert.False(user.IsDisabled("btSave"))
        Assert.DoesNotContain("F and B Requisition", user.Page)

        ' U002 gets Save disabled on the same page where U001 has it enabled, so the right follows
        ' the signed-in user and not the query.
        Assert.True(New SiteClient("U002").IsDisabled("btSave"))
        ' SiteClient appends the query after the user on SignIn.ashx; with FBRequest=Y the F and B
        ' Requisition text appears, and it is absent without that key, as checked above.
        Assert.Contains("F and B Requisition", New SiteClient("U001", "FBRequest=Y").Page)
    End Sub

    <Fact>
    Public Sub OpenFromRequisition_LoadsThatAdmissionWithItsStatus()
        Dim user As New SiteClient("U001", "IpAdmissNo=IP0001&ptno=P0001&reason=R")
        Assert.Equal("John Mathew", user.Value("txtPatientName"))
        Assert.Equal("IP0001", user.Value("HdIpno"))
        Assert.Equal("R", user.SelectedStatus())
        ' Delete stays disabled when the page is opened from a requisition, even though an
        ' admission is loaded.
        Assert.True(user.IsDisabled("btDelete"))
    End Sub

    <Fact>
    Public Sub OpenFromDeathEntry_LoadsThatAdmissionAsExpired()
        ' Death entry passes the admission as Ipno, not IpAdmissNo, and marks the source with
        ' from=DeathEntry.
        Dim user As New SiteClient("U001", "from=DeathEntry&Ipno=IP0003&ptno=P0003")
        Assert.Equal("Peter Paul", user.Value("txtPatientName"))
        Assert.Equal("E", user.SelectedStatus())
        Assert.True(user.IsDisabled("DdlStatus"))
        ' The death date's visibility is set by a page script, so the test looks for the script
        ' text rather than a rendered attribute.
        Assert.Contains("$('#txtDeathDate').css('visibility', 'visible');", user.Page)
    End Sub

    <Fact>
    Public Sub LoadPatient_FillsTheAdmissionPanel()
        Dim user As New SiteClient("U001")
        ' The number is posted padded and in lower case; the next assertion shows the page trims
        ' it and upper-cases it to P0001 before loading.
        user.PostBack("btPatientSearch", "txtPatientNo", " p0001 ")
        Assert.Empty(user.Messages())
        Assert.Equal("P0001", user.Value("txtPatientNo"))
        Assert.Equal("John Mathew", user.Value("txtPatientName"))
        Assert.Equal("Mr.", user.Value("txtSalutation"))
        Assert.Equal("12 Palm Street", user.Value("txtAddress1"))
        Assert.Equal("Kochi", user.Value("txtCity"))
        Assert.Equal("APR-0001", user.Value("txtApprovalNo"))
        Assert.Equal("Bed 101", user.Value("txtBed"))
        Assert.Equal("Dr. Meera Nair", user.Value("txtDoctor"))
        ' The expected date is read through the database's pagedate function, so the test follows
        ' whatever format the page uses for dates.
        Assert.Equal(SiteClient.Scalar("select pagedate(ipd_date) from ipadmission where ip_no = 'IP0001'"), user.Value("txtAdmissionDate"))
        Assert.Equal("RM0001", user.Value("HdSlno"))
        ' No pending-request dialog script is emitted for this patient, unlike P0010 below.
        Assert.DoesNotContain("ShowPendingDialog", user.Page)
    End Sub

    <Theory>
    <InlineData("", "Warning: Please enter Patient ID")>
    <InlineData("P9999", "Warning: No such patient is available")>
    <InlineData("P0008", "Warning: Patient not Admitted")>
    Public Sub LoadPatient_RefusesWhatCannotBeDischarged(ByVal patient As String, ByVal message As String)
        Dim user As New SiteClient("U001")
        user.PostBack("btPatientSearch", "txtPatientNo", patient)
        ' The page must raise exactly this one warning, and the name field stays empty, so nothing
        ' was loaded.
        Assert.Equal({message}, user.Messages())
        Assert.Equal("", user.Value("txtPatientName"))
    End Sub

    <Fact>
    Public Sub LoadPatient_WithRecordedDeath_WarnsAndLocksStatusExpired()
        Dim user As New SiteClient("U001")
        user.PostBack("btPatientSearch", "txtPatientNo", "P0009")
        Assert.Equal({"Warning: Patient expired."}, user.Messages())
        Assert.Equal("E", user.SelectedStatus())
        Assert.True(user.IsDisabled("DdlStatus"))
        ' The date shown comes from the death register row DR9001, formatted by pagedate.
        Assert.Equal(SiteClient.Scalar("select pagedate(drd_death) from deathregister where dr_slno = 'DR9001'"), user.Value("txtDeathDate"))
    End Sub

    <Fact>
    Public Sub LoadPatient_WithPendingOpRequest_ShowsThePendingDialog()
        Dim user As New SiteClient("U001")
        user.PostBack("btPatientSearch", "txtPatientNo", "P0010")
        ' The dialog is raised by a script that first sets the alert text and then calls
        ' ShowPendingDialog; the patient is still loaded.
        Assert.Contains("$('#divPendingAlert').text('Patient have pending request from Op, please bill it..');ShowPendingDialog();", user.Page)
        Assert.Equal("Grace Kurian", user.Value("txtPatientName"))
    End Sub

End Class
