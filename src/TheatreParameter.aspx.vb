' Serves the theatre parameter page: it fills hospital, outlet, lab, pharmacy and counter lists,
' the medical store and per-outlet repeaters, and the hospital-wide request, approval, alert and
' fee flags, then saves them back through TheaterBLL. On first load GetHospitals selects the
' session hospital, then LoadBaseInfo runs FillCombo before FormParameter, since both load by
' DRPhospital.SelectedValue and FormParameter selects codes in lists FillCombo binds. The two
' repeaters are edited in the page only: btnMSadd, rptOutletInfo_ItemCommand and btnUpdateInfo
' rebuild a DataTable from each repeater's item controls, change it and rebind, with hidEditOutlet
' and hidEditNSKey carrying edit state between postbacks. btSave gathers everything into one
' THParameterDto, saves it under the selected hospital and reloads. Each handler catches its own
' exceptions, logs them and shows a message through a client script.
Imports System.Web
Imports System.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core

Partial Class Theatre_TheatreParameter
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Helper used by every method of the page for the session check, exception logging and
    ''' client-side message scripts; a new one is created with each page instance.
    ''' </summary>
    Dim _genFn As New GenFunction

    ''' <summary>
    ''' The session check runs before the Try, so anything it throws is not caught here. Binding
    ''' happens only on the first request; on postbacks the controls keep their values through view
    ''' state and the handlers below work on those.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        _genFn.CheckSession()
        Try

            If Not Page.IsPostBack Then

                ' Blanked so no NS key is carried into btnUpdateInfo before an edit command sets
                ' one.
                hidEditNSKey.Value = ""
                ' GetHospitals must come first, because FillCombo and FormParameter both load by
                ' the hospital it selects.
                GetHospitals()
                LoadBaseInfo()

            End If

        Catch ex As Exception
            ' GetCurrentMethod inside the catch names the enclosing method, so the log line shows
            ' where the failure happened next to the request URL.
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Warning', 'Proper loading failed ');", False)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the hospital list with its description shown and its code as the value, then selects
    ''' the hospital held in the session.
    ''' </summary>
    Public Sub GetHospitals()

        Try

            Dim _theatreBll As New TheaterBLL
            Dim _dtHoCode As DataTable

            _dtHoCode = _theatreBll.GetHospitals()
            ' An empty result leaves any earlier items in place rather than clearing the list.
            If _dtHoCode.Rows.Count > 0 Then
                DRPhospital.Items.Clear()
                DRPhospital.DataSource = _dtHoCode
                DRPhospital.DataTextField = "MHC_DESC"
                DRPhospital.DataValueField = "MH_CODE"
                DRPhospital.DataBind()
            End If

            ' A session code that is not among the bound items makes this setter throw; the catch
            ' logs it and shows a warning, and the list keeps its first item selected, so
            ' LoadBaseInfo then loads for that hospital.
            DRPhospital.SelectedValue = CType(Session.Item("HoCode"), String)


        Catch ex As Exception
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Warning', 'Unable Retrieve Hospitals ');", False)
        End Try
    End Sub

    ''' <summary>
    ''' Called on first load, after a successful save and on a hospital change. FillCombo must run
    ''' first: FormParameter selects outlet and lab codes in DRPoutlet and DRPlab, which only hold
    ''' those codes once FillCombo has bound them for the selected hospital.
    ''' </summary>
    Public Sub LoadBaseInfo()
        FillCombo()
        FormParameter()
    End Sub

    ''' <summary>
    ''' Rebinds the lookup lists and both repeaters, most of them by the selected hospital, and
    ''' selects stored hospital-level values. Most lists get a '--Select--' item with an empty value
    ''' at index 0, which the handlers treat as no choice by testing SelectedIndex against 0. Every
    ''' step shares one Try, so an exception at any step skips all later steps and leaves those
    ''' controls as they were.
    ''' </summary>
    Private Sub FillCombo()

        Try

            Dim _dtblDefaultOutlet As DataTable
            Dim _TheatreBll As New TheaterBLL
            Dim _DtblOutlets As DataTable

            ' The "T" result feeds both DRPoutlet, used for per-outlet settings, and
            ' DRPdfltOutlet, the hospital default; the "L" result further down feeds DRPlab.
            _DtblOutlets = _TheatreBll.Getoutlets("T", DRPhospital.SelectedValue)

            If _DtblOutlets.Rows.Count > 0 Then
                DRPoutlet.Items.Clear()
                DRPoutlet.DataSource = _DtblOutlets
                DRPoutlet.DataTextField = "OUC_DESC"
                DRPoutlet.DataValueField = "OU_CODE"
                DRPoutlet.DataBind()
                ' The placeholder is inserted after DataBind, because binding replaces the list's
                ' items and would drop one inserted earlier.
                DRPoutlet.Items.Insert(0, New ListItem("--Select--", ""))

                DRPdfltOutlet.Items.Clear()
                DRPdfltOutlet.DataSource = _DtblOutlets
                DRPdfltOutlet.DataTextField = "OUC_DESC"
                DRPdfltOutlet.DataValueField = "OU_CODE"
                DRPdfltOutlet.DataBind()
                DRPdfltOutlet.Items.Insert(0, New ListItem("--Select--", ""))

                ' Read with the hospital code trimmed, unlike the outlet calls above, which pass
                ' SelectedValue as it is.
                _dtblDefaultOutlet = _TheatreBll.DefaultOutlet(Trim(DRPhospital.SelectedValue))

                If _dtblDefaultOutlet.Rows.Count > 0 Then

                    'default outlet
                    If Not IsDBNull(_dtblDefaultOutlet.Rows(0)("MHC_DEF_THOUCODE")) Then
                        ' A stored default code that is not among the bound outlets makes this
                        ' assignment throw, and the catch then skips the lab, store, outlet,
                        ' pharmacy, counter and request steps below.
                        DRPdfltOutlet.SelectedValue = Trim(_dtblDefaultOutlet.Rows(0)("MHC_DEF_THOUCODE").ToString)
                    Else
                        DRPdfltOutlet.SelectedIndex = 0
                    End If

                    'Block back days
                    If Not IsDBNull(_dtblDefaultOutlet.Rows(0)("MHN_THEATEDITBLOCKDAYS")) Then
                        ' Stored as text; btSave reads the field back through Val, so a blank
                        ' field is saved as 0.
                        txtBlockBackDays.Value = Trim(_dtblDefaultOutlet.Rows(0)("MHN_THEATEDITBLOCKDAYS").ToString)
                    Else
                        txtBlockBackDays.Value = ""
                    End If

                    'Query back days
                    If Not IsDBNull(_dtblDefaultOutlet.Rows(0)("MHN_THEATQUERYBACKDAYS")) Then
                        txtQueryBackDays.Value = Trim(_dtblDefaultOutlet.Rows(0)("MHN_THEATQUERYBACKDAYS").ToString)
                    Else
                        txtQueryBackDays.Value = ""
                    End If

                Else

                    DRPdfltOutlet.SelectedIndex = 0
                    txtBlockBackDays.Value = ""
                    txtQueryBackDays.Value = ""

                End If

            Else
                ' With no outlets, both lists are reduced to the placeholder alone, so their
                ' SelectedIndex is 0 and the handlers treat them as unset.
                DRPoutlet.Items.Clear()
                DRPoutlet.Items.Insert(0, New ListItem("--Select--", ""))
                DRPdfltOutlet.Items.Clear()
                DRPdfltOutlet.Items.Insert(0, New ListItem("--Select--", ""))
            End If
            _DtblOutlets = _TheatreBll.Getoutlets("L", DRPhospital.SelectedValue)

            If _DtblOutlets.Rows.Count > 0 Then
                DRPlab.Items.Clear()
                DRPlab.DataSource = _DtblOutlets
                DRPlab.DataTextField = "OUC_DESC"
                DRPlab.DataValueField = "OU_CODE"
                DRPlab.DataBind()
                DRPlab.Items.Insert(0, New ListItem("--Select--", ""))

            Else
                DRPlab.Items.Clear()
                DRPlab.Items.Insert(0, New ListItem("--Select--", ""))
            End If

            'Load Medical stores 
            _DtblOutlets = _TheatreBll.GetExistingMedicalStores()

            ' Stores are read without a hospital code. Binding Nothing when the result is empty
            ' clears items left from an earlier binding, which the repeater would otherwise
            ' recreate from view state.
            If _DtblOutlets.Rows.Count > 0 Then
                rptStores.DataSource = _DtblOutlets
                rptStores.DataBind()
            Else
                rptStores.DataSource = Nothing
                rptStores.DataBind()
            End If

            'Nurse Params table load

            _DtblOutlets = _TheatreBll.GetOutletWiseDetails(DRPhospital.SelectedValue)
            ' This binding is the starting point that btnUpdateInfo and btSave later read back,
            ' item by item, from the repeater's hidden fields.
            If _DtblOutlets.Rows.Count > 0 Then
                rptOutletInfo.DataSource = _DtblOutlets
                rptOutletInfo.DataBind()
            Else
                rptOutletInfo.DataSource = Nothing
                rptOutletInfo.DataBind()
            End If


            'Pharmacy Counter

            _DtblOutlets = _TheatreBll.GetPharmacies(DRPhospital.SelectedValue)

            If _DtblOutlets.Rows.Count > 0 Then
                DRPPharmacy.Items.Clear()
                DRPPharmacy.DataSource = _DtblOutlets
                DRPPharmacy.DataTextField = "PHC_NAME"
                DRPPharmacy.DataValueField = "PH_CODE"
                DRPPharmacy.DataBind()
                ' As with the pharmacy and lab counter lists, an empty result still leaves the
                ' placeholder, so index 0 is valid whenever btnUpdateInfo or the edit handler
                ' resets these lists.
                DRPPharmacy.Items.Insert(0, New ListItem("--Select--", ""))
            Else
                DRPPharmacy.Items.Clear()
                DRPPharmacy.Items.Insert(0, New ListItem("--Select--", ""))
            End If

            Dim dtbPharmacyCounter As DataTable

            dtbPharmacyCounter = _TheatreBll.GetPHCounters(DRPhospital.SelectedValue)

            If dtbPharmacyCounter.Rows.Count > 0 Then
                DRPpharmacyCounter.Items.Clear()
                DRPpharmacyCounter.DataSource = dtbPharmacyCounter
                DRPpharmacyCounter.DataTextField = "PCC_DESC"
                DRPpharmacyCounter.DataValueField = "phCode"
                DRPpharmacyCounter.DataBind()
                DRPpharmacyCounter.Items.Insert(0, New ListItem("--Select--", ""))
            Else
                DRPpharmacyCounter.Items.Clear()
                DRPpharmacyCounter.Items.Insert(0, New ListItem("--Select--", ""))
            End If

            'Lab Counter


            _DtblOutlets = _TheatreBll.GetBLCounters(DRPhospital.SelectedValue)

            If _DtblOutlets.Rows.Count > 0 Then
                DRPLabCounter.Items.Clear()
                DRPLabCounter.DataSource = _DtblOutlets
                DRPLabCounter.DataTextField = "CNC_DESC"
                DRPLabCounter.DataValueField = "CN_CODE"
                DRPLabCounter.DataBind()
                DRPLabCounter.Items.Insert(0, New ListItem("--Select--", ""))
            Else
                DRPLabCounter.Items.Clear()
                DRPLabCounter.Items.Insert(0, New ListItem("--Select--", ""))
            End If

            'Surgery request parameters

            _dtblDefaultOutlet = _TheatreBll.GetsurgreqparmList(Trim(DRPhospital.SelectedValue))

            ' Only non-null columns are applied. A null one leaves that list's current selection,
            ' which after a hospital change is still the one shown for the previous hospital; with
            ' no row at all, all five lists keep their selections.
            If _dtblDefaultOutlet.Rows.Count > 0 Then

                If Not IsDBNull(_dtblDefaultOutlet.Rows(0)("MHC_THEATENABLEPATIENTREG")) Then
                    drpregistration.SelectedValue = Trim(_dtblDefaultOutlet.Rows(0)("MHC_THEATENABLEPATIENTREG").ToString)
                End If

                If Not IsDBNull(_dtblDefaultOutlet.Rows(0)("MHC_THEATANAESTREQ")) Then
                    drpAnesthesiologist.SelectedValue = Trim(_dtblDefaultOutlet.Rows(0)("MHC_THEATANAESTREQ").ToString)
                End If

                If Not IsDBNull(_dtblDefaultOutlet.Rows(0)("MHC_THALLOWNONCONFIRMSURGREQ")) Then
                    ddlNonConfirmed.SelectedValue = Trim(_dtblDefaultOutlet.Rows(0)("MHC_THALLOWNONCONFIRMSURGREQ").ToString)
                End If
                If Not IsDBNull(_dtblDefaultOutlet.Rows(0)("MHC_THEATDIAGREQ")) Then
                    drpDiagnosis.SelectedValue = Trim(_dtblDefaultOutlet.Rows(0)("MHC_THEATDIAGREQ").ToString)
                End If
                If Not IsDBNull(_dtblDefaultOutlet.Rows(0)("MHC_THEATPAYTYPE")) Then
                    drppaymenttype.SelectedValue = Trim(_dtblDefaultOutlet.Rows(0)("MHC_THEATPAYTYPE").ToString)
                End If

            End If

        Catch ex As Exception
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Warning', 'Unable Retrieve Outlets ');", False)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the store chosen in the store picker to the medical store repeater without saving. The
    ''' repeater keeps no data source across postbacks, so its rows, with their checkbox states, are
    ''' first copied from each item's controls into a DataTable; then the new store is appended and
    ''' the table rebound. Serial numbers are renumbered from 1 in display order: with three stores
    ''' listed, the new one gets 4.
    ''' </summary>
    Protected Sub btnMSadd_ServerClick(sender As Object, e As System.EventArgs) Handles btnMSadd.ServerClick

        Try

            Dim _dtblMedStores As New DataTable
            Dim _dRowMedStores As DataRow
            Dim serialno As Integer

            serialno = 0
            _dtblMedStores.Columns.Add("SLno")
            _dtblMedStores.Columns.Add("ST_CODE")
            _dtblMedStores.Columns.Add("PSC_DESC")
            _dtblMedStores.Columns.Add("Checked")

            ' Stays empty unless the add completes; each early exit below leaves it empty.
            ViewState("Added") = ""

            ' Only the visible name box is tested for emptiness; the store code actually added
            ' comes from txtMSnameHideList.
            If txtMSname.Value = "" Then
                _genFn.RunScript(Me, "ShowError('Warning','Please  select a medical store');", True)
                txtMSname.Focus()
                Exit Sub
            Else

                With rptStores

                    _dtblMedStores.Clear()

                    For i As Integer = 0 To .Items.Count - 1

                        _dRowMedStores = _dtblMedStores.NewRow()

                        serialno = serialno + 1

                        _dRowMedStores("SLno") = serialno
                        ' Code, label text and checkbox are read from controls in the repeater's
                        ' item template; if FindControl finds no control by that name, the cast
                        ' gives Nothing and the property access throws into the catch.
                        _dRowMedStores("ST_CODE") = CType(.Items(i).FindControl("rptStoreCode"), HtmlControls.HtmlInputHidden).Value
                        _dRowMedStores("PSC_DESC") = CType(.Items(i).FindControl("lblStore"), WebControls.Label).Text

                        If CType(.Items(i).FindControl("chkDMaking"), HtmlControls.HtmlInputCheckBox).Checked = True Then
                            _dRowMedStores("Checked") = True
                        Else
                            _dRowMedStores("Checked") = False
                        End If


                        _dtblMedStores.Rows.Add(_dRowMedStores)

                    Next

                End With


                'Add new medical store to table

                If _dtblMedStores.Select("ST_CODE='" & txtMSnameHideList.Value & "'").Count() = 0 Then

                    ' The duplicate test is by store code, so re-adding a listed store is refused
                    ' whether or not its box is ticked.
                    _dRowMedStores = _dtblMedStores.NewRow()
                    serialno = serialno + 1
                    _dRowMedStores("SlNo") = serialno

                Else
                    _genFn.RunScript(Me, "ShowError('Error','Entered store already added');", True)
                    txtMSname.Focus()
                    Exit Sub
                End If

                _dRowMedStores("ST_CODE") = txtMSnameHideList.Value
                _dRowMedStores("PSC_DESC") = txtMSnameActiveList.Value
                ' A newly added store starts ticked, so btSave includes it unless the user unticks
                ' it.
                _dRowMedStores("Checked") = True

                If _dtblMedStores.Select("ST_CODE='" & txtMSnameHideList.Value & "'").Count() = 0 Then
                    _dtblMedStores.Rows.Add(_dRowMedStores)
                End If

                ' Marks every row as unchanged before the table is handed to the repeater as its
                ' data source.
                _dtblMedStores.AcceptChanges()

                With rptStores

                    rptStores.DataSource = _dtblMedStores
                    rptStores.DataBind()

                End With

                ViewState("Added") = "Y"

                ' Only the name box is cleared; the hidden code and active-list fields keep their
                ' values.
                txtMSname.Value = ""


                txtMSname.Focus()

            End If

        Catch ex As Exception
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Warning', 'Unable to add Medical Store ');", False)
        End Try

    End Sub

    ''' <summary>
    ''' Selects saved values for the session outlet's parameters and for the hospital's approval,
    ''' alert, SMS and fee settings in controls that FillCombo has already filled. It also sets the
    ''' save mode in hidIEmode: 'E' when a stored NS key exists and 'I' otherwise, and btSave passes
    ''' that mode on unchanged.
    ''' </summary>
    Public Sub FormParameter()

        Try

            Dim dtblParameters, dtblApprovals As DataTable
            Dim _TheatreBll As New TheaterBLL

            dtblParameters = _TheatreBll.RetrieveParameters(Session.Item("OutletCode"))
            ' The settings are those of the selected hospital, which btSave saves them under. The
            ' outlet parameters above are keyed by the session outlet code alone, not by the
            ' selected hospital.
            dtblApprovals = _TheatreBll.RetrieveApprovalBookingAlertParameters(DRPhospital.SelectedValue)

            ' With a row present, the lab and rate lists fall back to their placeholder when the
            ' stored value is null or, for the rate, anything other than Y or N; DRPoutlet keeps
            ' its current selection when OU_CODE is null.
            If dtblParameters.Rows.Count > 0 Then

                If Not IsDBNull(dtblParameters.Rows(0)("NS_KEY")) Then
                    hidNSkey.Value = Trim(dtblParameters.Rows(0)("NS_KEY").ToString)
                    hidIEmode.Value = "E"
                Else
                    hidIEmode.Value = "I"
                End If

                If Not IsDBNull(dtblParameters.Rows(0)("OU_CODE")) Then
                    DRPoutlet.SelectedValue = Trim(dtblParameters.Rows(0)("OU_CODE").ToString)
                End If

                If Not IsDBNull(dtblParameters.Rows(0)("OU_LABCODE")) Then
                    DRPlab.SelectedValue = Trim(dtblParameters.Rows(0)("OU_LABCODE").ToString)
                Else
                    DRPlab.SelectedIndex = 0
                End If

                If Not IsDBNull(dtblParameters.Rows(0)("TC_NEEDTHRATE")) Then
                    If Trim(dtblParameters.Rows(0)("TC_NEEDTHRATE").ToString) = "Y" Then
                        DRPsurgery.SelectedValue = "Y"
                    ElseIf Trim(dtblParameters.Rows(0)("TC_NEEDTHRATE").ToString) = "N" Then
                        DRPsurgery.SelectedValue = "N"
                    Else
                        DRPsurgery.SelectedIndex = 0
                    End If
                Else
                    DRPsurgery.SelectedIndex = 0
                End If

                ' FillCombo does not touch DRPoutletChange, so its placeholder is added here; the
                ' FindByValue guard stops a second one being inserted when LoadBaseInfo runs
                ' again. The list is then reset to the placeholder, so btSave sends no
                ' outlet-change status unless the user picks Y or N again.
                If DRPoutletChange.Items.FindByValue("") Is Nothing Then DRPoutletChange.Items.Insert(0, New ListItem("--Select--", ""))
                DRPoutletChange.SelectedIndex = 0

            Else

                hidIEmode.Value = "I"
                If DRPoutletChange.Items.FindByValue("") Is Nothing Then DRPoutletChange.Items.Insert(0, New ListItem("--Select--", ""))
                ' FillCombo normally leaves a placeholder in DRPlab, so this guard adds one only
                ' when FillCombo failed before reaching the lab list.
                If DRPlab.Items.FindByValue("") Is Nothing Then DRPlab.Items.Insert(0, New ListItem("--Select--", ""))
                DRPlab.SelectedIndex = 0
                DRPoutletChange.SelectedIndex = 0
                DRPsurgery.SelectedIndex = 0

            End If

            ' Each flag is applied only when its text is exactly Y or N (or C for the surgery
            ' fee). A null column reads as an empty string through ToString, and for it or any
            ' other value the list keeps what it showed before.
            If dtblApprovals.Rows.Count > 0 Then

                If dtblApprovals.Rows(0)("MHC_ANAESTHAPROVALREQD").ToString = "N" Then
                    ddlAnthApr.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_ANAESTHAPROVALREQD").ToString = "Y" Then
                    ddlAnthApr.SelectedValue = "Y"
                End If

                If dtblApprovals.Rows(0)("MHC_SURGEONAPROVALREQD").ToString = "N" Then
                    ddlSurgonApr.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_SURGEONAPROVALREQD").ToString = "Y" Then
                    ddlSurgonApr.SelectedValue = "Y"
                End If


                If dtblApprovals.Rows(0)("MHC_EQUIPMENTAPROVALREQD").ToString = "N" Then
                    ddlEquiptApr.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_EQUIPMENTAPROVALREQD").ToString = "Y" Then
                    ddlEquiptApr.SelectedValue = "Y"
                End If
                If dtblApprovals.Rows(0)("MHC_CHKANAESTHAVAILABILIITY").ToString = "N" Then
                    ddlAnthAvlAlert.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_CHKANAESTHAVAILABILIITY").ToString = "Y" Then
                    ddlAnthAvlAlert.SelectedValue = "Y"
                End If

                If dtblApprovals.Rows(0)("MHC_CHKCIRNURSEAVAILABILIITY").ToString = "N" Then
                    ddlCircularAvlAlert.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_CHKCIRNURSEAVAILABILIITY").ToString = "Y" Then
                    ddlCircularAvlAlert.SelectedValue = "Y"
                End If


                If dtblApprovals.Rows(0)("MHC_CHKEQUIPAVAILABILIITY").ToString = "N" Then
                    ddlEquiptAvlAlert.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_CHKEQUIPAVAILABILIITY").ToString = "Y" Then
                    ddlEquiptAvlAlert.SelectedValue = "Y"
                End If

                If dtblApprovals.Rows(0)("MHC_CHKSCRUPNURSEAVAILABILIITY").ToString = "N" Then
                    ddlNursAvlAlert.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_CHKSCRUPNURSEAVAILABILIITY").ToString = "Y" Then
                    ddlNursAvlAlert.SelectedValue = "Y"
                End If


                If dtblApprovals.Rows(0)("MHC_CHKSURGEONAVAILABILIITY").ToString = "N" Then
                    ddlSurgAvlAlert.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_CHKSURGEONAVAILABILIITY").ToString = "Y" Then
                    ddlSurgAvlAlert.SelectedValue = "Y"
                End If

                If dtblApprovals.Rows(0)("MHC_ERSMSTOANESTH").ToString = "N" Then
                    ddlEMGSMSAnt.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_ERSMSTOANESTH").ToString = "Y" Then
                    ddlEMGSMSAnt.SelectedValue = "Y"
                End If

                If dtblApprovals.Rows(0)("MHC_ERSMSTONURSE").ToString = "N" Then
                    ddlEMGSMSNurs.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_ERSMSTONURSE").ToString = "Y" Then
                    ddlEMGSMSNurs.SelectedValue = "Y"
                End If


                If dtblApprovals.Rows(0)("MHC_ERSMSTOSURGEON").ToString = "N" Then
                    ddlEMGSMSSur.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_ERSMSTOSURGEON").ToString = "Y" Then
                    ddlEMGSMSSur.SelectedValue = "Y"
                End If


                If dtblApprovals.Rows(0)("MHC_CIRCULNSAPROVALREQD").ToString = "N" Then
                    ddlCirNusApr.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_CIRCULNSAPROVALREQD").ToString = "Y" Then
                    ddlCirNusApr.SelectedValue = "Y"
                End If

                If dtblApprovals.Rows(0)("MHC_SCRUPNSAPROVALREQD").ToString = "N" Then
                    ddlSubNusApr.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_SCRUPNSAPROVALREQD").ToString = "Y" Then
                    ddlSubNusApr.SelectedValue = "Y"
                End If


                If dtblApprovals.Rows(0)("MHC_STERNALENABLE").ToString = "N" Then
                    ddlStenClosur.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_STERNALENABLE").ToString = "Y" Then
                    ddlStenClosur.SelectedValue = "Y"
                End If
                If Not IsDBNull(dtblApprovals.Rows(0)("MHN_PENDRESOURAPRVLHRS")) Then
                    ' The value is assigned straight from the column, so a stored number that is
                    ' not among the list's items throws, and the catch skips the fee and display
                    ' settings after it.
                    ddlAprTiming.SelectedValue = dtblApprovals.Rows(0)("MHN_PENDRESOURAPRVLHRS")
                End If



                ' A fee is shown only when both its code and its description are present; if
                ' either is null, all three controls are cleared and btSave then sends an empty
                ' fee code. The description is kept in a hidden field as well as the visible box.
                If Not IsDBNull(dtblApprovals.Rows(0)("SurgeronFeeCode")) And Not IsDBNull(dtblApprovals.Rows(0)("SurgeronFeeDesc")) Then

                    txtSurgeonFee.Value = dtblApprovals.Rows(0)("SurgeronFeeDesc")
                    hidSurgeonFeeDesc.Value = dtblApprovals.Rows(0)("SurgeronFeeDesc")
                    hidSurgeonFeeCode.Value = dtblApprovals.Rows(0)("SurgeronFeeCode")

                Else

                    txtSurgeonFee.Value = ""
                    hidSurgeonFeeDesc.Value = ""
                    hidSurgeonFeeCode.Value = ""

                End If


                If Not IsDBNull(dtblApprovals.Rows(0)("AnesthesiologistFeeCode")) And Not IsDBNull(dtblApprovals.Rows(0)("AnesthesiologistFeeDesc")) Then

                    txtAnesthesiologistFee.Value = dtblApprovals.Rows(0)("AnesthesiologistFeeDesc")
                    hidAnesthesiologistFeeDesc.Value = dtblApprovals.Rows(0)("AnesthesiologistFeeDesc")
                    hidAnesthesiologistFeeCode.Value = dtblApprovals.Rows(0)("AnesthesiologistFeeCode")

                Else

                    txtAnesthesiologistFee.Value = ""
                    hidAnesthesiologistFeeDesc.Value = ""
                    hidAnesthesiologistFeeCode.Value = ""

                End If


                If Not IsDBNull(dtblApprovals.Rows(0)("AnesthesiaFeeCode")) And Not IsDBNull(dtblApprovals.Rows(0)("AnesthesiaFeeDesc")) Then

                    txtAnesthesiaCharges.Value = dtblApprovals.Rows(0)("AnesthesiaFeeDesc")
                    hidAnesthesiaChargesDesc.Value = dtblApprovals.Rows(0)("AnesthesiaFeeDesc")
                    hidAnesthesiaChargesCode.Value = dtblApprovals.Rows(0)("AnesthesiaFeeCode")

                Else

                    txtAnesthesiaCharges.Value = ""
                    hidAnesthesiaChargesDesc.Value = ""
                    hidAnesthesiaChargesCode.Value = ""

                End If

                If dtblApprovals.Rows(0)("MHC_ALLOWSUMMARYSURGFEE").ToString = "N" Then
                    ddlSurgeryFee.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_ALLOWSUMMARYSURGFEE").ToString = "Y" Then
                    ddlSurgeryFee.SelectedValue = "Y"
                ElseIf dtblApprovals.Rows(0)("MHC_ALLOWSUMMARYSURGFEE").ToString = "C" Then
                    ddlSurgeryFee.SelectedValue = "C"
                End If

                If dtblApprovals.Rows(0)("MHC_THSREQADMNTYPE").ToString = "N" Then
                    ddlShowBookingType.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_THSREQADMNTYPE").ToString = "Y" Then
                    ddlShowBookingType.SelectedValue = "Y"
                End If

                If dtblApprovals.Rows(0)("MHC_THSREQOTHERDETAILS").ToString = "N" Then
                    ddlShowOtherdetl.SelectedValue = "N"
                ElseIf dtblApprovals.Rows(0)("MHC_THSREQOTHERDETAILS").ToString = "Y" Then
                    ddlShowOtherdetl.SelectedValue = "Y"
                End If

            End If

        Catch ex As Exception
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Warning', 'Unable to retrieve saved info ');", False)
        End Try



    End Sub

    ''' <summary>
    ''' Gathers every setting on the page into one THParameterDto and saves it under the selected
    ''' hospital. The store and per-outlet lists are taken from the repeaters as they stand,
    ''' including rows added or edited through btnMSadd and btnUpdateInfo, which exist only in the
    ''' page until this save.
    ''' </summary>
    Protected Sub btSave_Click(sender As System.Object, e As System.EventArgs) Handles btSave.Click

        Try

            Dim _theatreParameterDto As New THParameterDto
            Dim _medstoreList As New List(Of MedicalStoresInTHParameterDto)
            Dim _nurseParamList As New List(Of NurseparamInTHParameterDto)
            Dim _surgreqList As New List(Of SurgeryRequestparamDto)

            'Saving Outlet Info
            Dim _theatreBll As New TheaterBLL

            ' hidIEmode holds the mode FormParameter chose from the stored NS key; nothing on the
            ' editing paths changes it.
            _theatreParameterDto.IEmode = hidIEmode.Value
            _theatreParameterDto.DefaultOutlet = DRPdfltOutlet.SelectedValue
            ' Val reads the leading number and ignores the rest, giving 0 for blank or non-numeric
            ' text: '15' and '15 days' both give 15, and '' gives 0.
            _theatreParameterDto.QueryBackDays = Val(Trim(txtQueryBackDays.Value))
            _theatreParameterDto.BlockBackDays = Val(Trim(txtBlockBackDays.Value))

            ' Here and for each Y/N list below, the DTO property is set only for Y or N; the
            ' placeholder or any other value leaves it at its default.
            If DRPoutletChange.SelectedValue = "Y" Then
                _theatreParameterDto.changeOutletStatus = "Y"
            ElseIf DRPoutletChange.SelectedValue = "N" Then
                _theatreParameterDto.changeOutletStatus = "N"
            End If

            'Saving Medical stores selected

            With rptStores

                For i As Integer = 0 To .Items.Count - 1

                    ' Only ticked stores are sent; an unticked store is left out of the list, not
                    ' sent with a flag.
                    If CType(.Items(i).FindControl("chkDMaking"), HtmlControls.HtmlInputCheckBox).Checked = True Then

                        Dim _medstokDto As New MedicalStoresInTHParameterDto

                        _medstokDto.Store = CType(.Items(i).FindControl("rptStoreCode"), HtmlControls.HtmlInputHidden).Value
                        _medstoreList.Add(_medstokDto)

                    End If

                Next

            End With

            'Saving Nurse Params

            With rptOutletInfo

                ' Every per-outlet row is sent with the codes from its hidden fields; the display
                ' names the repeater also holds are not put into the DTO.
                For i As Integer = 0 To .Items.Count - 1

                    Dim _nurseParamDto As New NurseparamInTHParameterDto

                    _nurseParamDto.NsKey = CType(.Items(i).FindControl("hidNSkey"), HtmlControls.HtmlInputHidden).Value
                    _nurseParamDto.Outlet = CType(.Items(i).FindControl("hidOutlet"), HtmlControls.HtmlInputHidden).Value
                    _nurseParamDto.Pharmacy = CType(.Items(i).FindControl("hidPharmacyOutletCode"), HtmlControls.HtmlInputHidden).Value
                    _nurseParamDto.Pcounter = CType(.Items(i).FindControl("hidPharmacyCounterCode"), HtmlControls.HtmlInputHidden).Value
                    _nurseParamDto.Lab = CType(.Items(i).FindControl("hidLabOutletCode"), HtmlControls.HtmlInputHidden).Value
                    _nurseParamDto.Lcounter = CType(.Items(i).FindControl("hidLabCounterCode"), HtmlControls.HtmlInputHidden).Value
                    _nurseParamDto.showSR = CType(.Items(i).FindControl("hidShowRate"), HtmlControls.HtmlInputHidden).Value
                    _nurseParamDto.idleTime = CType(.Items(i).FindControl("hidIdleTime"), HtmlControls.HtmlInputHidden).Value

                    _nurseParamList.Add(_nurseParamDto)

                Next

            End With

            ' The hospital-wide request, approval, alert, SMS and fee flags go into a single
            ' SurgeryRequestparamDto, sent as a one-item list.
            Dim _SurgeryReqestDto As New SurgeryRequestparamDto

            If drpregistration.SelectedValue = "Y" Then
                _SurgeryReqestDto.EnableRegistration = "Y"
            ElseIf drpregistration.SelectedValue = "N" Then
                _SurgeryReqestDto.EnableRegistration = "N"
            End If

            If drpAnesthesiologist.SelectedValue = "Y" Then
                _SurgeryReqestDto.Anesthesiologistreq = "Y"
            ElseIf drpAnesthesiologist.SelectedValue = "N" Then
                _SurgeryReqestDto.Anesthesiologistreq = "N"
            End If

            If ddlNonConfirmed.SelectedValue = "Y" Then
                _SurgeryReqestDto.AllowNonConfirmedRqst = "Y"
            ElseIf ddlNonConfirmed.SelectedValue = "N" Then
                _SurgeryReqestDto.AllowNonConfirmedRqst = "N"
            End If

            If drpDiagnosis.SelectedValue = "Y" Then
                _SurgeryReqestDto.Diagnosistreq = "Y"
            ElseIf drpDiagnosis.SelectedValue = "N" Then
                _SurgeryReqestDto.Diagnosistreq = "N"
            End If

            If drppaymenttype.SelectedValue = "Y" Then
                _SurgeryReqestDto.ShowPaymenttype = "Y"
            ElseIf drppaymenttype.SelectedValue = "N" Then
                _SurgeryReqestDto.ShowPaymenttype = "N"
            End If

            If ddlSurgAvlAlert.SelectedValue = "Y" Then
                _SurgeryReqestDto.AlertAvlSurgeon = "Y"
            ElseIf ddlSurgAvlAlert.SelectedValue = "N" Then
                _SurgeryReqestDto.AlertAvlSurgeon = "N"
            End If
            If ddlAnthAvlAlert.SelectedValue = "Y" Then
                _SurgeryReqestDto.AlertAvlAnth = "Y"
            ElseIf ddlAnthAvlAlert.SelectedValue = "N" Then
                _SurgeryReqestDto.AlertAvlAnth = "N"
            End If
            If ddlCircularAvlAlert.SelectedValue = "Y" Then
                _SurgeryReqestDto.AlertAvlCircular = "Y"
            ElseIf ddlCircularAvlAlert.SelectedValue = "N" Then
                _SurgeryReqestDto.AlertAvlCircular = "N"
            End If
            If ddlEquiptAvlAlert.SelectedValue = "Y" Then
                _SurgeryReqestDto.AlertAvlEquipt = "Y"
            ElseIf ddlEquiptAvlAlert.SelectedValue = "N" Then
                _SurgeryReqestDto.AlertAvlEquipt = "N"
            End If
            If ddlNursAvlAlert.SelectedValue = "Y" Then
                _SurgeryReqestDto.AlertAvlScruNurse = "Y"
            ElseIf ddlNursAvlAlert.SelectedValue = "N" Then
                _SurgeryReqestDto.AlertAvlScruNurse = "N"
            End If
            If ddlSurgonApr.SelectedValue = "Y" Then
                _SurgeryReqestDto.AproSurgeon = "Y"
            ElseIf ddlSurgonApr.SelectedValue = "N" Then
                _SurgeryReqestDto.AproSurgeon = "N"
            End If
            If ddlAnthApr.SelectedValue = "Y" Then
                _SurgeryReqestDto.AproAnth = "Y"
            ElseIf ddlAnthApr.SelectedValue = "N" Then
                _SurgeryReqestDto.AproAnth = "N"
            End If
            If ddlEquiptApr.SelectedValue = "Y" Then
                _SurgeryReqestDto.AproEquipt = "Y"
            ElseIf ddlEquiptApr.SelectedValue = "N" Then
                _SurgeryReqestDto.AproEquipt = "N"
            End If
            If ddlCirNusApr.SelectedValue = "Y" Then
                _SurgeryReqestDto.AproCirNurse = "Y"
            ElseIf ddlCirNusApr.SelectedValue = "N" Then
                _SurgeryReqestDto.AproCirNurse = "N"
            End If
            If ddlSubNusApr.SelectedValue = "Y" Then
                _SurgeryReqestDto.AproScrubNurse = "Y"
            ElseIf ddlSubNusApr.SelectedValue = "N" Then
                _SurgeryReqestDto.AproScrubNurse = "N"
            End If

            If ddlEMGSMSAnt.SelectedValue = "Y" Then
                _SurgeryReqestDto.EMGSMSAnth = "Y"
            ElseIf ddlEMGSMSAnt.SelectedValue = "N" Then
                _SurgeryReqestDto.EMGSMSAnth = "N"
            End If

            If ddlEMGSMSSur.SelectedValue = "Y" Then
                _SurgeryReqestDto.EMGSMSSurgeon = "Y"
            ElseIf ddlEMGSMSSur.SelectedValue = "N" Then
                _SurgeryReqestDto.EMGSMSSurgeon = "N"
            End If

            If ddlEMGSMSNurs.SelectedValue = "Y" Then
                _SurgeryReqestDto.EMGSMSNurse = "Y"
            ElseIf ddlEMGSMSNurs.SelectedValue = "N" Then
                _SurgeryReqestDto.EMGSMSNurse = "N"
            End If

            If ddlStenClosur.SelectedValue = "Y" Then
                _SurgeryReqestDto.StenClosur = "Y"
            ElseIf ddlStenClosur.SelectedValue = "N" Then
                _SurgeryReqestDto.StenClosur = "N"
            End If

            If ddlShowBookingType.SelectedValue = "Y" Then
                _SurgeryReqestDto.ShowBookingType = "Y"
            ElseIf ddlShowBookingType.SelectedValue = "N" Then
                _SurgeryReqestDto.ShowBookingType = "N"
            End If

            If ddlShowOtherdetl.SelectedValue = "Y" Then
                _SurgeryReqestDto.ShowOtherDetl = "Y"
            ElseIf ddlShowOtherdetl.SelectedValue = "N" Then
                _SurgeryReqestDto.ShowOtherDetl = "N"
            End If

            ' Int32.Parse throws on a blank or non-numeric value; the catch then reports a failed
            ' save, and SaveParameter is never called.
            _SurgeryReqestDto.ApprovalTimingRange = Int32.Parse(ddlAprTiming.SelectedValue)


            If ddlSurgeryFee.SelectedValue = "Y" Then
                _SurgeryReqestDto.AllowSurgeryFee = "Y"
            ElseIf ddlSurgeryFee.SelectedValue = "N" Then
                _SurgeryReqestDto.AllowSurgeryFee = "N"
            ElseIf ddlSurgeryFee.SelectedValue = "C" Then
                _SurgeryReqestDto.AllowSurgeryFee = "C"
            End If

            ' A fee whose visible box was cleared is sent with an empty code, even when its hidden
            ' code field still held the earlier one.
            If Len(Trim(txtSurgeonFee.Value)) = 0 Then
                hidSurgeonFeeCode.Value = ""
            End If

            If Len(Trim(txtAnesthesiologistFee.Value)) = 0 Then
                hidAnesthesiologistFeeCode.Value = ""
            End If

            If Len(Trim(txtAnesthesiaCharges.Value)) = 0 Then
                hidAnesthesiaChargesCode.Value = ""
            End If

            _SurgeryReqestDto.SurgeonFee = hidSurgeonFeeCode.Value
            _SurgeryReqestDto.AnesthesiologistFee = hidAnesthesiologistFeeCode.Value
            _SurgeryReqestDto.AnesthesiaFee = hidAnesthesiaChargesCode.Value

            _surgreqList.Add(_SurgeryReqestDto)

            _theatreParameterDto.MedicalStores = _medstoreList
            _theatreParameterDto.NurseParamList = _nurseParamList
            _theatreParameterDto.SurgeryRequestparamlist = _surgreqList

            ' The returned Boolean decides the message. Only on True are the lists and settings
            ' reloaded from storage; on False the page keeps the unsaved edits.
            If _theatreBll.SaveParameter(_theatreParameterDto, DRPhospital.SelectedValue) Then
                LoadBaseInfo()
                _genFn.RunScript(Me, "ShowError('Info','Parameter saved successfully ');", True)
            Else
                _genFn.RunScript(Me, "ShowError('Error','Something wrong happens');", True)
            End If

        Catch ex As Exception
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            _genFn.RunScript(Me, "ShowError('Error', 'Save Failed ');", False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds or edits one outlet's row in the per-outlet repeater from the outlet form, in the page
    ''' only, for btSave to send later. Edit mode applies when hidEditOutlet holds the outlet code
    ''' that rptOutletInfo_ItemCommand loaded; otherwise a new row is made. The repeater is rebuilt
    ''' into a DataTable from each item's hidden fields, changed, rebound, and the form is then
    ''' cleared.
    ''' </summary>
    Protected Sub btnUpdateInfo_ServerClick(sender As Object, e As System.EventArgs) Handles btnUpdateInfo.ServerClick

        Try

            ' Index 0 is the '--Select--' placeholder FillCombo inserts, so this refuses an update
            ' with no outlet chosen.
            If DRPoutlet.SelectedIndex = 0 Then
                _genFn.RunScript(Me, "ShowError('Warning','No outlet selected');", True)
                DRPoutlet.Focus()
                Exit Sub
            End If

            Dim _dtblOutletParam As New DataTable
            Dim _dRowOutletParam As DataRow = Nothing

            ' The columns mirror the hidden fields read back below: the key, the outlet, then a
            ' code and a name for each of pharmacy, pharmacy counter, lab and lab counter, then
            ' rate and idle time.
            _dtblOutletParam.Columns.Add("NS_KEY")
            _dtblOutletParam.Columns.Add("OU_CODE")
            _dtblOutletParam.Columns.Add("OUC_DESC")
            _dtblOutletParam.Columns.Add("PharmacyOutletCode")
            _dtblOutletParam.Columns.Add("PharmacyOutletName")
            _dtblOutletParam.Columns.Add("PharmacyCounterCode")
            _dtblOutletParam.Columns.Add("PharmacyCounterName")
            _dtblOutletParam.Columns.Add("LabOutletCode")
            _dtblOutletParam.Columns.Add("LabOutletName")
            _dtblOutletParam.Columns.Add("LabCounterCode")
            _dtblOutletParam.Columns.Add("LabCounterName")
            _dtblOutletParam.Columns.Add("TC_NEEDTHRATE")
            _dtblOutletParam.Columns.Add("NSN_IDLETIME")


            ViewState("Added") = ""


            With rptOutletInfo

                _dtblOutletParam.Clear()

                For i As Integer = 0 To rptOutletInfo.Items.Count - 1

                    _dRowOutletParam = _dtblOutletParam.NewRow()

                    _dRowOutletParam("NS_KEY") = CType(.Items(i).FindControl("hidNSkey"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("OUC_DESC") = CType(.Items(i).FindControl("hidDescOutlet"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("OU_CODE") = CType(.Items(i).FindControl("hidOutlet"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("PharmacyOutletName") = CType(.Items(i).FindControl("hidPharmacyDescOutlet"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("PharmacyOutletCode") = CType(.Items(i).FindControl("hidPharmacyOutletCode"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("PharmacyCounterName") = CType(.Items(i).FindControl("hidPharmacyDescCounter"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("PharmacyCounterCode") = CType(.Items(i).FindControl("hidPharmacyCounterCode"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("LabOutletName") = CType(.Items(i).FindControl("hidLabDescOutlet"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("LabOutletCode") = CType(.Items(i).FindControl("hidLabOutletCode"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("LabCounterName") = CType(.Items(i).FindControl("hidLabDescCounter"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("LabCounterCode") = CType(.Items(i).FindControl("hidLabCounterCode"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("TC_NEEDTHRATE") = CType(.Items(i).FindControl("hidShowRate"), HtmlControls.HtmlInputHidden).Value
                    _dRowOutletParam("NSN_IDLETIME") = CType(.Items(i).FindControl("hidIdleTime"), HtmlControls.HtmlInputHidden).Value

                    _dtblOutletParam.Rows.Add(_dRowOutletParam)

                Next

            End With


            If Len(Trim(hidEditOutlet.Value)) <= 0 Then
                ' In add mode an outlet may appear only once: with outlet 'A' already listed,
                ' choosing 'A' again is refused. The new row stays detached until the check
                ' further down adds it.
                If _dtblOutletParam.Select("OU_CODE='" & Trim(DRPoutlet.SelectedValue) & "'").Count() = 0 Then
                    _dRowOutletParam = _dtblOutletParam.NewRow()
                Else
                    _genFn.RunScript(Me, "ShowError('Warning','Settings for selected outlet already added');", True)
                    DRPoutlet.Focus()
                    Exit Sub
                End If
            ElseIf Len(Trim(hidEditOutlet.Value)) > 0 Then
                ' Edit mode. The row of the outlet that the edit command loaded is taken from the
                ' rebuilt table itself, so the assignments below change it in place, also when
                ' another outlet is now selected. That outlet must have no row of its own.
                If Trim(DRPoutlet.SelectedValue) <> Trim(hidEditOutlet.Value) AndAlso _dtblOutletParam.Select("OU_CODE='" & Trim(DRPoutlet.SelectedValue) & "'").Count() > 0 Then
                    _genFn.RunScript(Me, "ShowError('Warning','Settings for selected outlet already added');", True)
                    DRPoutlet.Focus()
                    Exit Sub
                End If
                ' FirstOrDefault yields Nothing when no row has the edited outlet code, and the
                ' assignments below then throw into the catch.
                _dRowOutletParam = _dtblOutletParam.Select("OU_CODE='" & Trim(hidEditOutlet.Value) & "'").FirstOrDefault()
            End If


            ' In add mode hidEditNSKey is empty, so new rows carry an empty key; in edit mode the
            ' key of the row that was loaded is kept.
            _dRowOutletParam("NS_KEY") = IIf(Len(hidEditNSKey.Value) > 0, hidEditNSKey.Value, "")
            _dRowOutletParam("OUC_DESC") = DRPoutlet.SelectedItem.Text
            _dRowOutletParam("OU_CODE") = DRPoutlet.SelectedValue

            ' For each list here, index 0 means no choice and stores an empty code and name, so
            ' btSave later sends an empty code for it.
            If DRPPharmacy.SelectedIndex <> 0 Then
                _dRowOutletParam("PharmacyOutletName") = DRPPharmacy.SelectedItem.Text
                _dRowOutletParam("PharmacyOutletCode") = DRPPharmacy.SelectedValue
            Else
                _dRowOutletParam("PharmacyOutletName") = ""
                _dRowOutletParam("PharmacyOutletCode") = ""
            End If

            If DRPpharmacyCounter.SelectedIndex <> 0 Then

                _dRowOutletParam("PharmacyCounterName") = DRPpharmacyCounter.SelectedItem.Text
                _dRowOutletParam("PharmacyCounterCode") = DRPpharmacyCounter.SelectedValue

            Else
                _dRowOutletParam("PharmacyCounterName") = ""
                _dRowOutletParam("PharmacyCounterCode") = ""
            End If


            If DRPlab.SelectedIndex <> 0 Then

                _dRowOutletParam("LabOutletName") = DRPlab.SelectedItem.Text
                _dRowOutletParam("LabOutletCode") = DRPlab.SelectedValue

            Else
                _dRowOutletParam("LabOutletName") = ""
                _dRowOutletParam("LabOutletCode") = ""
            End If

            If DRPLabCounter.SelectedIndex <> 0 Then

                _dRowOutletParam("LabCounterName") = DRPLabCounter.SelectedItem.Text
                _dRowOutletParam("LabCounterCode") = DRPLabCounter.SelectedValue

            Else
                _dRowOutletParam("LabCounterName") = ""
                _dRowOutletParam("LabCounterCode") = ""
            End If

            If DRPsurgery.SelectedIndex <> 0 Then
                _dRowOutletParam("TC_NEEDTHRATE") = DRPsurgery.SelectedValue
            Else
                _dRowOutletParam("TC_NEEDTHRATE") = ""
            End If

            ' Idle time is taken as typed, with no check here.
            _dRowOutletParam("NSN_IDLETIME") = txtIdleTime.Value


            ' Adds the row only when no row yet has the chosen outlet code. A new row is detached,
            ' so it is added; an edited row already sits in the table with its OU_CODE just set to
            ' the chosen outlet, so Select finds it and it is not added twice.
            If _dtblOutletParam.Select("OU_CODE='" & Trim(DRPoutlet.SelectedValue) & "'").Count() = 0 Then
                _dtblOutletParam.Rows.Add(_dRowOutletParam)
            End If

            _dtblOutletParam.AcceptChanges()

            With rptOutletInfo

                rptOutletInfo.DataSource = _dtblOutletParam
                rptOutletInfo.DataBind()

            End With

            ViewState("Added") = "Y"

            'clearing drop down selection
            DRPoutlet.SelectedIndex = 0
            DRPlab.SelectedIndex = 0
            DRPPharmacy.SelectedIndex = 0
            DRPpharmacyCounter.SelectedIndex = 0
            DRPLabCounter.SelectedIndex = 0
            DRPsurgery.SelectedIndex = 0
            txtIdleTime.Value = ""
            ' Blanking both edit fields returns btnUpdateInfo to add mode for its next call.
            hidEditNSKey.Value = ""
            hidEditOutlet.Value = ""

            _genFn.RunScript(Me, "ShowError('Info','List updated and ready to save');", True)

        Catch ex As Exception
            _genFn.RunScript(Me, "ShowError('Warning','Unable to update list');", True)
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the pressed row's outlet settings into the outlet form and sets hidEditOutlet and
    ''' hidEditNSKey, which btnUpdateInfo reads to switch to edit mode. Both fields are blanked
    ''' first, so any other command, or a row with no outlet code, leaves the next update in add
    ''' mode.
    ''' </summary>
    Protected Sub rptOutletInfo_ItemCommand(source As Object, e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rptOutletInfo.ItemCommand
        Try

            hidEditNSKey.Value = ""
            hidEditOutlet.Value = ""

            Select Case e.CommandName

                Case "EditRow"

                    With rptOutletInfo


                        For i As Integer = 0 To .Items.Count - 1

                            ' The row is the one whose edit button was pressed. Its NS key, the
                            ' command argument, is empty for every row added since the last save.
                            If e.Item.ItemIndex = i Then

                                hidEditNSKey.Value = e.CommandArgument

                                ' A code missing from its list makes SelectedValue throw; the
                                ' catch then reports the edit as failed, with only the fields
                                ' loaded so far filled in.
                                If Len(Trim(CType(.Items(i).FindControl("hidOutlet"), HtmlControls.HtmlInputHidden).Value)) > 0 Then
                                    DRPoutlet.SelectedValue = Trim(CType(.Items(i).FindControl("hidOutlet"), HtmlControls.HtmlInputHidden).Value)
                                    hidEditOutlet.Value = Trim(CType(.Items(i).FindControl("hidOutlet"), HtmlControls.HtmlInputHidden).Value)
                                Else
                                    DRPoutlet.SelectedIndex = 0
                                End If

                                If Len(Trim(CType(.Items(i).FindControl("hidPharmacyOutletCode"), HtmlControls.HtmlInputHidden).Value)) > 0 Then
                                    DRPPharmacy.SelectedValue = Trim(CType(.Items(i).FindControl("hidPharmacyOutletCode"), HtmlControls.HtmlInputHidden).Value)
                                Else
                                    DRPPharmacy.SelectedIndex = 0
                                End If

                                If Len(Trim(CType(.Items(i).FindControl("hidPharmacyCounterCode"), HtmlControls.HtmlInputHidden).Value)) > 0 Then
                                    DRPpharmacyCounter.SelectedValue = Trim(CType(.Items(i).FindControl("hidPharmacyCounterCode"), HtmlControls.HtmlInputHidden).Value)
                                Else
                                    DRPpharmacyCounter.SelectedIndex = 0
                                End If

                                If Len(Trim(CType(.Items(i).FindControl("hidLabOutletCode"), HtmlControls.HtmlInputHidden).Value)) > 0 Then
                                    DRPlab.SelectedValue = Trim(CType(.Items(i).FindControl("hidLabOutletCode"), HtmlControls.HtmlInputHidden).Value)
                                Else
                                    DRPlab.SelectedIndex = 0
                                End If

                                If Len(Trim(CType(.Items(i).FindControl("hidLabCounterCode"), HtmlControls.HtmlInputHidden).Value)) > 0 Then
                                    DRPLabCounter.SelectedValue = Trim(CType(.Items(i).FindControl("hidLabCounterCode"), HtmlControls.HtmlInputHidden).Value)
                                Else
                                    DRPLabCounter.SelectedIndex = 0
                                End If

                                If Len(Trim(CType(.Items(i).FindControl("hidShowRate"), HtmlControls.HtmlInputHidden).Value)) > 0 Then
                                    DRPsurgery.SelectedValue = Trim(CType(.Items(i).FindControl("hidShowRate"), HtmlControls.HtmlInputHidden).Value)
                                Else
                                    DRPsurgery.SelectedIndex = 0
                                End If

                                If Len(Trim(CType(.Items(i).FindControl("hidIdleTime"), HtmlControls.HtmlInputHidden).Value)) > 0 Then
                                    txtIdleTime.Value = Trim(CType(.Items(i).FindControl("hidIdleTime"), HtmlControls.HtmlInputHidden).Value)
                                Else
                                    txtIdleTime.Value = ""
                                End If

                                Exit For

                            End If

                        Next

                    End With

                    _genFn.RunScript(Me, "$('#rptOutletInfo_txtITEMS').focus();", True)
            End Select

        Catch ex As Exception
            _genFn.RunScript(Me, "ShowError('Error','Unable to edit data');", False)
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    Protected Sub DRPhospital_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles DRPhospital.SelectedIndexChanged
        ' These are cleared before reloading because FillCombo leaves the back days untouched when
        ' the new hospital has no theatre outlets.
        DRPdfltOutlet.SelectedIndex = 0
        txtBlockBackDays.Value = ""
        txtQueryBackDays.Value = ""
        ' GetHospitals is not run again, so the user's new hospital stays selected, and FillCombo
        ' and FormParameter load for it.
        LoadBaseInfo()
    End Sub

End Class
