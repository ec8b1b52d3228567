Imports System.IO

''' <summary>Opening the page signed in, changing the hospital, and errors on the way.</summary>
Public Class OpenPageTests
    Private ReadOnly _site As New SiteClient

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from a freshly reset
    ''' database.
    ''' </summary>
    Public Sub New()
        Database.Reset()
    End Sub

    <Fact>
    Public Sub OpenShowsEveryListAndStoredValue()
        ' Signs in to hospital H01 with theatre outlet T01; the outlet row checks below follow
        ' from T01.
        _site.SignIn("H01", "T01")
        _site.Send("TheatreParameter.aspx")

        Assert.Equal("H01", _site.Value("DRPhospital"))
        ' The placeholder comes first, then the hospital's theatre outlets; the default outlet
        ' list holds the same options.
        Assert.Equal({"--Select--", "Main Theatre", "Cardiac Theatre", "Eye Theatre"}, _site.Options("DRPoutlet"))
        Assert.Equal(_site.Options("DRPoutlet"), _site.Options("DRPdfltOutlet"))
        Assert.Equal("T02", _site.Value("DRPdfltOutlet"))
        Assert.Equal("7", _site.Value("txtQueryBackDays"))
        Assert.Equal("3", _site.Value("txtBlockBackDays"))
        Assert.Equal({"--Select--", "Central Lab", "Pathology Lab"}, _site.Options("DRPlab"))
        Assert.Equal({"--Select--", "Main Pharmacy", "Theatre Pharmacy"}, _site.Options("DRPPharmacy"))
        Assert.Equal({"--Select--", "Main Counter", "Theatre Counter"}, _site.Options("DRPpharmacyCounter"))
        Assert.Equal({"--Select--", "Lab Counter A", "Lab Counter B"}, _site.Options("DRPLabCounter"))
        Assert.Equal({"MS01", "MS02"}, _site.RowValues("rptStores", "rptStoreCode"))
        Assert.Equal({"on", "on"}, _site.RowValues("rptStores", "chkDMaking"))
        ' Stored outlet rows come in ns_key order, T01 under key 1 and T02 under key 2.
        Assert.Equal({"T01", "T02"}, _site.RowValues("rptOutletInfo", "hidOutlet"))
        Assert.Equal({"PC01", "PC02"}, _site.RowValues("rptOutletInfo", "hidPharmacyCounterCode"))
        Assert.Equal({"15", "10"}, _site.RowValues("rptOutletInfo", "hidIdleTime"))
        ' The signed-in outlet's row.
        Assert.Equal("T01", _site.Value("DRPoutlet"))
        Assert.Equal("L01", _site.Value("DRPlab"))
        Assert.Equal("Y", _site.Value("DRPsurgery"))
        ' Surgery-request, approval, alert, SMS, wait-time, fee and display settings.
        Assert.Equal("Y", _site.Value("drpregistration"))
        Assert.Equal("N", _site.Value("drppaymenttype"))
        Assert.Equal("Y", _site.Value("ddlSurgonApr"))
        Assert.Equal("Y", _site.Value("ddlSurgAvlAlert"))
        Assert.Equal("Y", _site.Value("ddlEMGSMSSur"))
        Assert.Equal("Y", _site.Value("ddlStenClosur"))
        ' The approval wait time in hours, stored in mhn_pendresouraprvlhrs.
        Assert.Equal("24", _site.Value("ddlAprTiming"))
        Assert.Equal("Y", _site.Value("ddlSurgeryFee"))
        Assert.Equal("N", _site.Value("ddlShowBookingType"))
        ' The fee text box shows the service description while the hidden fields carry the code.
        Assert.Equal("Surgeon Consultation Fee", _site.Value("txtSurgeonFee"))
        Assert.Equal("SV02", _site.Value("hidAnesthesiologistFeeCode"))
        Assert.Equal("Anesthesia Gas Charges", _site.Value("hidAnesthesiaChargesDesc"))
        Assert.Empty(_site.Messages())
    End Sub

    <Fact>
    Public Sub ChangingTheHospitalReloadsEveryListAndSetting()
        _site.SignIn("H01", "T01")
        _site.Send("TheatreParameter.aspx")

        ' Posts back as if the hospital list changed to H02, with no other field altered.
        _site.PostBack("DRPhospital", New Dictionary(Of String, String) From {{"DRPhospital", "H02"}})

        Assert.Equal("H02", _site.Value("DRPhospital"))
        Assert.Equal({"--Select--", "Riverside Day Surgery"}, _site.Options("DRPdfltOutlet"))
        ' H02 stores no default outlet or day counts, so these come back empty.
        Assert.Equal("", _site.Value("DRPdfltOutlet"))
        Assert.Equal("", _site.Value("txtQueryBackDays"))
        Assert.Equal({"--Select--", "Riverside Lab"}, _site.Options("DRPlab"))
        Assert.Equal({"--Select--", "Riverside Pharmacy"}, _site.Options("DRPPharmacy"))
        Assert.Equal({"--Select--", "Riverside Counter"}, _site.Options("DRPpharmacyCounter"))
        Assert.Equal({"--Select--", "Riverside Lab Counter"}, _site.Options("DRPLabCounter"))
        ' H02 has no ns_param rows, so the outlet table is empty.
        Assert.Empty(_site.RowValues("rptOutletInfo", "hidOutlet"))
        Assert.Equal("N", _site.Value("drpregistration"))
        Assert.Equal("Y", _site.Value("drppaymenttype"))
        Assert.Equal("N", _site.Value("ddlSurgonApr"))
        Assert.Equal("12", _site.Value("ddlAprTiming"))
        Assert.Equal("N", _site.Value("ddlSurgeryFee"))
        Assert.Equal("Y", _site.Value("ddlShowBookingType"))
        Assert.Equal("", _site.Value("txtSurgeonFee"))
        Assert.Equal("", _site.Value("hidSurgeonFeeCode"))
    End Sub

    <Fact>
    Public Sub HospitalWithoutTheatreOutletsEmptiesBothOutletLists()
        ' Removing T11 leaves H02 with no theatre outlet, so each outlet list keeps only its
        ' placeholder.
        Database.Query("DELETE FROM outlet WHERE ou_code = 'T11'")
        _site.SignIn("H01", "T01")
        _site.Send("TheatreParameter.aspx")

        _site.PostBack("DRPhospital", New Dictionary(Of String, String) From {{"DRPhospital", "H02"}})

        Assert.Equal({"--Select--"}, _site.Options("DRPoutlet"))
        Assert.Equal({"--Select--"}, _site.Options("DRPdfltOutlet"))
    End Sub

    <Fact>
    Public Sub NullApprovalFlagLeavesTheLaterSettingsLoaded()
        ' The column must first accept NULL before the flag can be set to it; the page must still
        ' load without a message, show N, and show the settings read after it.
        Database.Query("ALTER TABLE hospital ALTER COLUMN mhc_anaesthaprovalreqd DROP NOT NULL; " &
                       "UPDATE hospital SET mhc_anaesthaprovalreqd = NULL WHERE mh_code = 'H01'")
        _site.SignIn("H01", "T01")
        _site.Send("TheatreParameter.aspx")

        Assert.Empty(_site.Messages())
        Assert.Equal("N", _site.Value("ddlAnthApr"))
        Assert.Equal("Y", _site.Value("ddlSurgonApr"))
        Assert.Equal("24", _site.Value("ddlAprTiming"))
        Assert.Equal("Surgeon Consultation Fee", _site.Value("txtSurgeonFee"))
    End Sub

    <Fact>
    Public Sub DatabaseErrorIsLoggedAndThePageStillRenders()
        ' Only the text written during this test is checked, so the log's length beforehand is
        ' kept and skipped when the log is read below.
        Dim log = Path.Combine(Database.Root, "src", "App_Data", "TheatreParameter.log")
        Dim before = If(File.Exists(log), New FileInfo(log).Length, 0)
        _site.SignIn("H01", "T01")
        ' With fee_service renamed, the approval and fee query fails, since it joins that table.
        Database.Query("ALTER TABLE fee_service RENAME TO fee_service_gone")
        Try
            _site.Send("TheatreParameter.aspx")
        Finally
            ' Finally restores the table even when the request throws, so later tests see it.
            Database.Query("ALTER TABLE fee_service_gone RENAME TO fee_service")
        End Try

        Assert.Contains("Warning: Unable to retrieve saved info", _site.Messages())
        ' The default outlet still loads, as its query does not touch fee_service.
        Assert.Equal("T02", _site.Value("DRPdfltOutlet"))
        Dim written = File.ReadAllText(log).Substring(CInt(before))
        ' AddToLogFile writes the message and then the exception, whose text names the missing
        ' table.
        Assert.Contains("Method : FormParameter", written)
        Assert.Contains("fee_service", written)
    End Sub

    <Fact>
    Public Sub PageWithoutSignInGoesToTheSignInPage()
        ' No SignIn here, so the request is sent on to the sign-in page.
        _site.Send("TheatreParameter.aspx")

        Assert.Contains("Sign in (stand-in)", _site.Html)
    End Sub
End Class
