Partial Public Class Theatre_TheatreParameter

    '''<summary>
    '''Hidden2 control.
    '''</summary>
    Protected WithEvents Hidden2 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Hidden1 control.
    '''</summary>
    Protected WithEvents Hidden1 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''scripmanager1 control.
    '''</summary>
    Protected WithEvents scripmanager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''updateProgress1 control.
    '''</summary>
    Protected WithEvents updateProgress1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''DRPhospital control.
    '''</summary>
    Protected WithEvents DRPhospital As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DRPdfltOutlet control.
    '''</summary>
    Protected WithEvents DRPdfltOutlet As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtQueryBackDays control.
    '''</summary>
    Protected WithEvents txtQueryBackDays As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtBlockBackDays control.
    '''</summary>
    Protected WithEvents txtBlockBackDays As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''DRPoutlet control.
    '''</summary>
    Protected WithEvents DRPoutlet As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''hidEditNSKey control.
    '''</summary>
    Protected WithEvents hidEditNSKey As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidEditOutlet control.
    '''</summary>
    Protected WithEvents hidEditOutlet As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''DRPPharmacy control.
    '''</summary>
    Protected WithEvents DRPPharmacy As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DRPpharmacyCounter control.
    '''</summary>
    Protected WithEvents DRPpharmacyCounter As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DRPlab control.
    '''</summary>
    Protected WithEvents DRPlab As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DRPLabCounter control.
    '''</summary>
    Protected WithEvents DRPLabCounter As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DRPsurgery control.
    '''</summary>
    Protected WithEvents DRPsurgery As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtIdleTime control.
    '''</summary>
    Protected WithEvents txtIdleTime As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''btnUpdateInfo control.
    '''</summary>
    Protected WithEvents btnUpdateInfo As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''DRPoutletChange control.
    '''</summary>
    Protected WithEvents DRPoutletChange As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rptOutletInfo control.
    '''</summary>
    Protected WithEvents rptOutletInfo As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''txtMSname control.
    '''</summary>
    Protected WithEvents txtMSname As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtMSnameActiveList control.
    '''</summary>
    Protected WithEvents txtMSnameActiveList As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''txtMSnameHideList control.
    '''</summary>
    Protected WithEvents txtMSnameHideList As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btnMSadd control.
    '''</summary>
    Protected WithEvents btnMSadd As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''rptStores control.
    '''</summary>
    Protected WithEvents rptStores As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''drpregistration control.
    '''</summary>
    Protected WithEvents drpregistration As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpAnesthesiologist control.
    '''</summary>
    Protected WithEvents drpAnesthesiologist As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlNonConfirmed control.
    '''</summary>
    Protected WithEvents ddlNonConfirmed As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpDiagnosis control.
    '''</summary>
    Protected WithEvents drpDiagnosis As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drppaymenttype control.
    '''</summary>
    Protected WithEvents drppaymenttype As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlShowBookingType control.
    '''</summary>
    Protected WithEvents ddlShowBookingType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlStenClosur control.
    '''</summary>
    Protected WithEvents ddlStenClosur As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlSurgeryFee control.
    '''</summary>
    Protected WithEvents ddlSurgeryFee As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlShowOtherdetl control.
    '''</summary>
    Protected WithEvents ddlShowOtherdetl As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtSurgeonFee control.
    '''</summary>
    Protected WithEvents txtSurgeonFee As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''hidSurgeonFeeDesc control.
    '''</summary>
    Protected WithEvents hidSurgeonFeeDesc As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidSurgeonFeeCode control.
    '''</summary>
    Protected WithEvents hidSurgeonFeeCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''txtAnesthesiologistFee control.
    '''</summary>
    Protected WithEvents txtAnesthesiologistFee As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''hidAnesthesiologistFeeDesc control.
    '''</summary>
    Protected WithEvents hidAnesthesiologistFeeDesc As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidAnesthesiologistFeeCode control.
    '''</summary>
    Protected WithEvents hidAnesthesiologistFeeCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''txtAnesthesiaCharges control.
    '''</summary>
    Protected WithEvents txtAnesthesiaCharges As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''hidAnesthesiaChargesDesc control.
    '''</summary>
    Protected WithEvents hidAnesthesiaChargesDesc As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidAnesthesiaChargesCode control.
    '''</summary>
    Protected WithEvents hidAnesthesiaChargesCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''ddlSurgAvlAlert control.
    '''</summary>
    Protected WithEvents ddlSurgAvlAlert As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlAnthAvlAlert control.
    '''</summary>
    Protected WithEvents ddlAnthAvlAlert As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlNursAvlAlert control.
    '''</summary>
    Protected WithEvents ddlNursAvlAlert As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlCircularAvlAlert control.
    '''</summary>
    Protected WithEvents ddlCircularAvlAlert As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlEquiptAvlAlert control.
    '''</summary>
    Protected WithEvents ddlEquiptAvlAlert As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlEMGSMSSur control.
    '''</summary>
    Protected WithEvents ddlEMGSMSSur As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlEMGSMSAnt control.
    '''</summary>
    Protected WithEvents ddlEMGSMSAnt As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlEMGSMSNurs control.
    '''</summary>
    Protected WithEvents ddlEMGSMSNurs As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlSurgonApr control.
    '''</summary>
    Protected WithEvents ddlSurgonApr As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlAnthApr control.
    '''</summary>
    Protected WithEvents ddlAnthApr As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlEquiptApr control.
    '''</summary>
    Protected WithEvents ddlEquiptApr As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlCirNusApr control.
    '''</summary>
    Protected WithEvents ddlCirNusApr As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlSubNusApr control.
    '''</summary>
    Protected WithEvents ddlSubNusApr As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddlAprTiming control.
    '''</summary>
    Protected WithEvents ddlAprTiming As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''HidBilCounter control.
    '''</summary>
    Protected WithEvents HidBilCounter As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btSave control.
    '''</summary>
    Protected WithEvents btSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BTNleft control.
    '''</summary>
    Protected WithEvents BTNleft As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BTNright control.
    '''</summary>
    Protected WithEvents BTNright As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''hidNSkey control.
    '''</summary>
    Protected WithEvents hidNSkey As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidIEmode control.
    '''</summary>
    Protected WithEvents hidIEmode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''UpdParameter control.
    '''</summary>
    Protected WithEvents UpdParameter As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
