''' <summary>Save, the outlet row editor and the medical store list.</summary>
Public Class SaveTests
    Private ReadOnly _site As New SiteClient

    ''' <summary>
    ''' Each test starts from a reset database and H01's page already opened as the signed-in user
    ''' of outlet T01.
    ''' </summary>
    Public Sub New()
        Database.Reset()
        _site.SignIn("H01", "T01")
        _site.Send("TheatreParameter.aspx")
    End Sub

    <Fact>
    Public Sub SaveStoresEveryChangedSetting()
        ' Changes fourteen fields; the surgeon fee is not among them and keeps SV01.
        _site.PostBack("btSave", New Dictionary(Of String, String) From {
            {"DRPdfltOutlet", "T03"}, {"txtQueryBackDays", "14"}, {"txtBlockBackDays", "5"},
            {"drpregistration", "N"}, {"drppaymenttype", "Y"}, {"ddlAnthApr", "Y"}, {"ddlSurgonApr", "N"},
            {"ddlNursAvlAlert", "Y"}, {"ddlEMGSMSNurs", "Y"}, {"ddlStenClosur", "N"}, {"ddlShowOtherdetl", "Y"},
            {"ddlAprTiming", "48"}, {"ddlSurgeryFee", "C"}, {"DRPoutletChange", "Y"}})

        Assert.Contains("Info: Parameter saved successfully", _site.Messages())
        ' A second client opens the page afresh, so the values checked come from the database
        ' rather than from this page's state.
        Dim fresh As New SiteClient
        fresh.SignIn("H01", "T01")
        fresh.Send("TheatreParameter.aspx")
        Assert.Equal("T03", fresh.Value("DRPdfltOutlet"))
        Assert.Equal("14", fresh.Value("txtQueryBackDays"))
        Assert.Equal("5", fresh.Value("txtBlockBackDays"))
        Assert.Equal("N", fresh.Value("drpregistration"))
        Assert.Equal("Y", fresh.Value("drppaymenttype"))
        Assert.Equal("Y", fresh.Value("ddlAnthApr"))
        Assert.Equal("N", fresh.Value("ddlSurgonApr"))
        Assert.Equal("Y", fresh.Value("ddlNursAvlAlert"))
        Assert.Equal("Y", fresh.Value("ddlEMGSMSNurs"))
        Assert.Equal("N", fresh.Value("ddlStenClosur"))
        Assert.Equal("Y", fresh.Value("ddlShowOtherdetl"))
        Assert.Equal("48", fresh.Value("ddlAprTiming"))
        Assert.Equal("C", fresh.Value("ddlSurgeryFee"))
        Assert.Equal("SV01", fresh.Value("hidSurgeonFeeCode"))
        ' Database.Query joins a row's columns with a bar: default outlet T03, query-back 14,
        ' block 5, change-outlet Y, registration N, payment type Y, anaesthesiologist approval Y,
        ' scrub nurse check Y, sternal N, other details Y, hours 48, fee type C, surgeon fee SV01.
        Assert.Equal("T03|14|5|Y|N|Y|Y|Y|N|Y|48|C|SV01",
            Database.Query("SELECT mhc_def_thoucode, mhn_theatquerybackdays, mhn_theateditblockdays, mhc_thchangeoutlet, " &
                           "mhc_theatenablepatientreg, mhc_theatpaytype, mhc_anaesthaprovalreqd, mhc_chkscrupnurseavailabiliity, " &
                           "mhc_sternalenable, mhc_thsreqotherdetails, mhn_pendresouraprvlhrs, mhc_allowsummarysurgfee, mhc_surgeonfee " &
                           "FROM hospital WHERE mh_code = 'H01'"))
        ' H02 keeps its 12 hours, since the UPDATE matches H01 alone.
        Assert.Equal("12", Database.Query("SELECT mhn_pendresouraprvlhrs FROM hospital WHERE mh_code = 'H02'"))
    End Sub

    <Fact>
    Public Sub ClearedFeeAndDefaultOutletStoreNone()
        ' An emptied default outlet and surgeon fee, and an anaesthesia charge of a single space,
        ' are posted.
        _site.PostBack("btSave", New Dictionary(Of String, String) From {
            {"DRPdfltOutlet", ""}, {"txtSurgeonFee", ""}, {"txtAnesthesiaCharges", " "}})

        Assert.Contains("Info: Parameter saved successfully", _site.Messages())
        ' Empty values store NULL, shown as nothing between the bars; the anaesthesiologist fee,
        ' not posted, keeps SV02.
        Assert.Equal("||SV02|", Database.Query("SELECT mhc_def_thoucode, mhc_surgeonfee, mhc_anaesthfee, mhc_anaesthcharge FROM hospital WHERE mh_code = 'H01'"))
        Assert.Equal("", _site.Value("txtSurgeonFee"))
    End Sub

    <Fact>
    Public Sub FailedSaveStoresNothing()
        ' The second outlet row's hidden outlet is set to an unknown code; its UPDATE is rejected
        ' and takes the earlier change to 30 days down with it.
        _site.PostBack("btSave", New Dictionary(Of String, String) From {
            {"txtQueryBackDays", "30"}, {"rptOutletInfo$ctl02$hidOutlet", "NOPE"}})

        Assert.Contains("Error: Save Failed", _site.Messages())
        ' Still 7, as the transaction was never committed.
        Assert.Equal("7", Database.Query("SELECT mhn_theatquerybackdays FROM hospital WHERE mh_code = 'H01'"))
    End Sub

    <Fact>
    Public Sub UpdateListAddsARowThatSaveStoresWithANewKey()
        ' Fills the row editor for T03 and adds it to the list without storing it.
        _site.PostBack("btnUpdateInfo", New Dictionary(Of String, String) From {
            {"DRPoutlet", "T03"}, {"DRPPharmacy", "P02"}, {"DRPpharmacyCounter", "PC01"}, {"DRPlab", "L02"},
            {"DRPLabCounter", "C01"}, {"DRPsurgery", "N"}, {"txtIdleTime", "25"}})

        Assert.Contains("Info: List updated and ready to save", _site.Messages())
        Assert.Equal({"T01", "T02", "T03"}, _site.RowValues("rptOutletInfo", "hidOutlet"))
        ' The new row has no key yet, which marks it for INSERT on save.
        Assert.Equal({"1", "2", ""}, _site.RowValues("rptOutletInfo", "hidNSkey"))
        Assert.Equal({"Y", "N", "N"}, _site.RowValues("rptOutletInfo", "hidShowRate"))
        ' The editor is cleared once the row is added.
        Assert.Equal("", _site.Value("DRPoutlet"))
        Assert.Equal("", _site.Value("DRPPharmacy"))
        Assert.Equal("", _site.Value("txtIdleTime"))

        _site.PostBack("btSave")

        Assert.Contains("Info: Parameter saved successfully", _site.Messages())
        ' Stored with the next key, 3, under the signed-in hospital, with idle time 25 as an
        ' integer.
        Assert.Equal("3|H01|P02|PC01|L02|C01|N|25", Database.Query(
            "SELECT ns_key, mh_code, ph_code, pc_code, ou_labcode, cn_code, tc_needthrate, nsn_idletime FROM ns_param WHERE ou_code = 'T03'"))
    End Sub

    <Fact>
    Public Sub UpdateListWarnsWithoutAnOutletOrForOneAlreadyListed()
        _site.PostBack("btnUpdateInfo", New Dictionary(Of String, String) From {{"DRPoutlet", ""}})
        Assert.Contains("Warning: No outlet selected", _site.Messages())

        ' T02 already has a row, so the add is refused and its idle time stays 10.
        _site.PostBack("btnUpdateInfo", New Dictionary(Of String, String) From {{"DRPoutlet", "T02"}, {"txtIdleTime", "99"}})
        Assert.Contains("Warning: Settings for selected outlet already added", _site.Messages())
        Assert.Equal({"15", "10"}, _site.RowValues("rptOutletInfo", "hidIdleTime"))
    End Sub

    <Fact>
    Public Sub EditedRowIsReplacedInPlaceAndSavedUnderItsKey()
        ' An image button posts its click as name.x and name.y; ctl02 is the second row of the
        ' repeater, T02 under key 2.
        _site.PostBack("", New Dictionary(Of String, String) From {{"rptOutletInfo$ctl02$imgEdit.x", "4"}, {"rptOutletInfo$ctl02$imgEdit.y", "4"}})

        Assert.Equal("T02", _site.Value("DRPoutlet"))
        Assert.Equal("P02", _site.Value("DRPPharmacy"))
        Assert.Equal("PC02", _site.Value("DRPpharmacyCounter"))
        Assert.Equal("L02", _site.Value("DRPlab"))
        Assert.Equal("N", _site.Value("DRPsurgery"))
        Assert.Equal("10", _site.Value("txtIdleTime"))
        ' The hidden key tells the next update to replace row 2 rather than add one.
        Assert.Equal("2", _site.Value("hidEditNSKey"))

        ' The emptied idle time is stored as NULL on save.
        _site.PostBack("btnUpdateInfo", New Dictionary(Of String, String) From {{"DRPlab", "L01"}, {"DRPsurgery", "Y"}, {"txtIdleTime", ""}})

        Assert.Equal({"T01", "T02"}, _site.RowValues("rptOutletInfo", "hidOutlet"))
        Assert.Equal({"1", "2"}, _site.RowValues("rptOutletInfo", "hidNSkey"))
        Assert.Equal({"L01", "L01"}, _site.RowValues("rptOutletInfo", "hidLabOutletCode"))
        Assert.Equal("", _site.Value("hidEditNSKey"))

        _site.PostBack("btSave")

        ' The row keeps key 2, and its NULL idle time shows as nothing after the last bar.
        Assert.Equal("2|T02|L01|Y|", Database.Query("SELECT ns_key, ou_code, ou_labcode, tc_needthrate, nsn_idletime FROM ns_param WHERE ns_key = 2"))
        ' Still two rows, since the edit updated rather than inserted.
        Assert.Equal("2", Database.Query("SELECT count(*) FROM ns_param"))
    End Sub

    <Fact>
    Public Sub EditingTheSecondUnsavedRowLoadsAndReplacesThatRow()
        ' A fourth theatre outlet, T04, is added and the page reopened so the outlet list offers
        ' it.
        Database.Query("INSERT INTO outlet VALUES ('T04', 'Neuro Theatre', 'T', 'H01')")
        _site.Send("TheatreParameter.aspx")
        _site.PostBack("btnUpdateInfo", New Dictionary(Of String, String) From {{"DRPoutlet", "T03"}, {"txtIdleTime", "20"}})
        _site.PostBack("btnUpdateInfo", New Dictionary(Of String, String) From {{"DRPoutlet", "T04"}, {"txtIdleTime", "30"}})

        ' Edits the fourth row, the second one not yet stored, which has no key to find it by.
        _site.PostBack("", New Dictionary(Of String, String) From {{"rptOutletInfo$ctl04$imgEdit.x", "4"}, {"rptOutletInfo$ctl04$imgEdit.y", "4"}})

        Assert.Equal("T04", _site.Value("DRPoutlet"))
        Assert.Equal("30", _site.Value("txtIdleTime"))

        _site.PostBack("btnUpdateInfo", New Dictionary(Of String, String) From {{"txtIdleTime", "35"}})

        Assert.Equal({"T01", "T02", "T03", "T04"}, _site.RowValues("rptOutletInfo", "hidOutlet"))
        ' Only the edited row takes 35; the first unsaved row keeps 20.
        Assert.Equal({"15", "10", "20", "35"}, _site.RowValues("rptOutletInfo", "hidIdleTime"))
    End Sub

    <Fact>
    Public Sub EditedRowTakesAnotherOutletOnlyWhenNoRowHasIt()
        _site.PostBack("", New Dictionary(Of String, String) From {{"rptOutletInfo$ctl02$imgEdit.x", "4"}, {"rptOutletInfo$ctl02$imgEdit.y", "4"}})

        ' While row 2 is being edited, choosing T01, which row 1 already has, is refused and both
        ' rows stay as they were.
        _site.PostBack("btnUpdateInfo", New Dictionary(Of String, String) From {{"DRPoutlet", "T01"}})

        Assert.Contains("Warning: Settings for selected outlet already added", _site.Messages())
        Assert.Equal({"T01", "T02"}, _site.RowValues("rptOutletInfo", "hidOutlet"))
        Assert.Equal({"1", "2"}, _site.RowValues("rptOutletInfo", "hidNSkey"))

        ' T03 is in no row, so row 2 takes it and keeps key 2.
        _site.PostBack("btnUpdateInfo", New Dictionary(Of String, String) From {{"DRPoutlet", "T03"}})

        Assert.Equal({"T01", "T03"}, _site.RowValues("rptOutletInfo", "hidOutlet"))
        Assert.Equal({"1", "2"}, _site.RowValues("rptOutletInfo", "hidNSkey"))

        _site.PostBack("btSave")

        ' Rows are joined by a line feed; key 2 is now stored with T03.
        Assert.Equal("1|T01" & vbLf & "2|T03", Database.Query("SELECT ns_key, ou_code FROM ns_param ORDER BY ns_key"))
    End Sub

    <Fact>
    Public Sub AddedStoreIsListedCheckedAndUncheckedStoreLeavesOnSave()
        ' The picker's hidden field carries the chosen store's code, MS03, alongside its name.
        _site.PostBack("btnMSadd", New Dictionary(Of String, String) From {
            {"txtMSname", "Cardiac Store"}, {"txtMSnameHideList", "MS03"}, {"txtMSnameActiveList", "Cardiac Store"}})

        Assert.Equal({"MS01", "MS02", "MS03"}, _site.RowValues("rptStores", "rptStoreCode"))
        Assert.Equal({"on", "on", "on"}, _site.RowValues("rptStores", "chkDMaking"))
        Assert.Contains("Cardiac Store", _site.Html)
        Assert.Equal("", _site.Value("txtMSname"))

        ' Posting Nothing for the second store's checkbox sends it unticked.
        _site.PostBack("btSave", New Dictionary(Of String, String) From {{"rptStores$ctl02$chkDMaking", Nothing}})

        Assert.Contains("Info: Parameter saved successfully", _site.Messages())
        ' Save empties the store table and writes only ticked stores, so MS02 is gone.
        Assert.Equal("MS01" & vbLf & "MS03", Database.Query("SELECT st_code FROM th_medical_store ORDER BY st_code"))
        Assert.Equal({"MS01", "MS03"}, _site.RowValues("rptStores", "rptStoreCode"))
    End Sub

    <Fact>
    Public Sub StoreAddRefusesEmptyInputAndAStoreAlreadyListed()
        _site.PostBack("btnMSadd", New Dictionary(Of String, String) From {{"txtMSname", ""}})
        ' The message text, with its two spaces, is matched exactly.
        Assert.Contains("Warning: Please  select a medical store", _site.Messages())

        _site.PostBack("btnMSadd", New Dictionary(Of String, String) From {
            {"txtMSname", "Central Medical Store"}, {"txtMSnameHideList", "MS01"}, {"txtMSnameActiveList", "Central Medical Store"}})
        ' MS01 is already listed, so the add is refused and the list is unchanged.
        Assert.Contains("Error: Entered store already added", _site.Messages())
        Assert.Equal({"MS01", "MS02"}, _site.RowValues("rptStores", "rptStoreCode"))
    End Sub
End Class
