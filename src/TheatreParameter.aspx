<%@ Page EnableEventValidation="true" Language="VB" AutoEventWireup="false" CodeBehind="TheatreParameter.aspx.vb"
    Inherits="Theatre_TheatreParameter" EnableViewState="true" MaintainScrollPositionOnPostback="false"
    %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Ellíder Theatre :: Parameter Settings
    </title>
    <link rel="shortcut icon" href="../Img/favicon.ico">

    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <script src="../jqueryui/jquery.min.js" type="text/javascript"></script>
    <script src="../jqueryui/jquery-ui.min.js" type="text/javascript"></script>
    <script src="../Scripts/TheatreParameter.js" type="text/javascript"></script>
   
</head>
<body>
    <form id="form1" runat="server">
    <input type="hidden" id="Hidden2" name="txtMSnameHideList" runat="server" />
    <input type="hidden" id="Hidden1" name="txtMSnameActiveList" runat="server" />
    <asp:ScriptManager ID="scripmanager1" runat="server">
    </asp:ScriptManager>
    <asp:UpdateProgress ID="updateProgress1" runat="server">
        <ProgressTemplate>
            <div class="divLoadStatus" style="top: 40px">
                Processing...Please Wait...
            </div>
        </ProgressTemplate>
    </asp:UpdateProgress>
    <div id="SummaryDiv" style="border: 1px solid lightgrey; margin-top: 36px; /*background-color: gold; */width: 100%; box-sizing: border-box;padding:1px !important">
        <asp:UpdatePanel ID="UpdParameter" runat="server" style="width: 100%; box-sizing: border-box; height: 100%; margin-top: 0px !important;padding:0px !important">
            <ContentTemplate>
                <div class="divMainContainer">
                    <div class="container-group-full">
                        <div class="container-control">
                            <table style="width: 100%">
                                <tr>
                                    <td style="width: 140px">
                                        <label>
                                            Hospital</label>
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="DRPhospital" runat="server" AutoPostBack="True"
                                            Width="80%">
                                        </asp:DropDownList>
                                    </td>
                                    <td style="width: 140px">
                                        <label>
                                            Default Outlet</label>
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="DRPdfltOutlet" runat="server" AutoPostBack="True" Width="">
                                        </asp:DropDownList>
                                    </td>
                                    <td style="text-align: right">
                                        <input type="text" id="txtQueryBackDays" runat="server" onkeypress="return NumbersOnly(event);"
                                            style="" maxlength="3" /></td>
                                    <td>Days<b>,</b> Blocking
                                        <input type="text" id="txtBlockBackDays" runat="server" onkeypress="return NumbersOnly(event);"
                                            style="width: 10%;" maxlength="3" /></td>
                                </tr>
                                <tr>
                                    <td>Select Outlet</td>
                                    <td>
                                        <asp:DropDownList ID="DRPoutlet" runat="server" Style="width: 42%;">
                                        </asp:DropDownList>
                                        <input type="hidden" id="hidEditNSKey" runat="server" value="" />
                                        <input type="hidden" id="hidEditOutlet" runat="server" value="" />
                                    </td>
                                    <td>Pharmacy</td>
                                    <td>
                                        <asp:DropDownList ID="DRPPharmacy" runat="server" Style="width: 234px;">
                                        </asp:DropDownList>
                                        </td>
                                        <td>Pharmacy Counter</td>
                                        <td>
                                            <asp:DropDownList ID="DRPpharmacyCounter" runat="server" Style="width: 100%">
                                        </asp:DropDownList>
                                    </td>
                                </tr>
                                <tr>
                                    <td>Lab</td>
                                    <td>
                                        <asp:DropDownList ID="DRPlab" runat="server" Style="width: 234px;">
                                        </asp:DropDownList>
                                        </td>
                                        <td>Lab Counter</td>
                                        <td>
                                            <asp:DropDownList ID="DRPLabCounter" runat="server" Style="width: 100%;">
                                        </asp:DropDownList>
                                    </td>
                                    <td>Surgery</td>
                                    <td>
                                        <asp:DropDownList ID="DRPsurgery" runat="server">
                                                            <asp:ListItem Value="">--Select--</asp:ListItem>
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N">No</asp:ListItem>
                                                        </asp:DropDownList>
                                        </td>
                                        <td>Idle Time</td>
                                        <td>
                                            <input type="text" id="txtIdleTime" runat="server" onkeypress="return NumbersOnly(event);"
                                            maxlength="2" style="width: 67px;" /></td>
                                    <td>
                                        <input type="button" name="btnUpdateInfo" id="btnUpdateInfo" runat="server" value="Update List" class="NewButton" title="Click to Set outlet wise info"
                                            style="/*color: Navy; */ width: 75px;" /></td>
                                </tr>
                                <tr>
                                    <td>Change Outlet</td>
                                    <td>
                                        <asp:DropDownList ID="DRPoutletChange" runat="server">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                </tr>
                            </table>
                            <table style="width: 100%; margin: 0 auto; margin-top: 6px; border-collapse: collapse;
                                font-size: 14px;">
                                <asp:Repeater ID="rptOutletInfo" runat="server">
                                    <HeaderTemplate>
                                        <tr>
                                            <th style="text-align: center; width: 2%;">SL</th>
                                            <th style="text-align: center; width: 10%;">Outlet
                                            </th>
                                            <th style="text-align: center; width: 9%;">Pahrmacy
                                            </th>
                                            <th style="text-align: center; width: 9%;">Pahrmacy Counter
                                            </th>
                                            <th style="text-align: center; width: 9%;">Lab
                                            </th>
                                            <th style="text-align: center; width: 9%;">Lab Counter
                                            </th>
                                            <th style="text-align: center; width: 3%;">Surgery
                                            </th>
                                            <th style="text-align: center; width: 3%;">Idle Time
                                            </th>
                                            <th>
                                            </th>
                                        </tr>
                                    </HeaderTemplate>
                                    <ItemTemplate>
                                                <tr class="">
                                                    <td style="text-align: center;">
                                                        <%# Container.ItemIndex + 1 %>
                                                        <input type="hidden" id="hidNSkey" runat="server" value='<%# Container.DataItem("NS_KEY") %>' />
                                                    </td>
                                                    <td style="">
                                                        <%# Container.DataItem("OUC_DESC") %>
                                                        <input type="hidden" id="hidDescOutlet" runat="server" value='<%# Container.DataItem("OUC_DESC") %>' />
                                                        <input type="hidden" id="hidOutlet" runat="server" value='<%# Container.DataItem("OU_CODE") %>' />
                                                    </td>
                                                    <td style="">
                                                        <%# Container.DataItem("PharmacyOutletName") %>
                                                        <input type="hidden" id="hidPharmacyDescOutlet" runat="server" value='<%# Container.DataItem("PharmacyOutletName") %>' />
                                                        <input type="hidden" id="hidPharmacyOutletCode" runat="server" value='<%# Container.DataItem("PharmacyOutletCode") %>' />
                                                    </td>
                                                    <td style="">
                                                        <%# Container.DataItem("PharmacyCounterName") %>
                                                        <input type="hidden" id="hidPharmacyDescCounter" runat="server" value='<%# Container.DataItem("PharmacyCounterName") %>' />
                                                        <input type="hidden" id="hidPharmacyCounterCode" runat="server" value='<%# Container.DataItem("PharmacyCounterCode") %>' />
                                                    </td>
                                                    <td style="">
                                                        <%# Container.DataItem("LabOutletName") %>
                                                        <input type="hidden" id="hidLabDescOutlet" runat="server" value='<%# Container.DataItem("LabOutletName") %>' />
                                                        <input type="hidden" id="hidLabOutletCode" runat="server" value='<%# Container.DataItem("LabOutletCode") %>' />
                                                    </td>
                                                    <td style="">
                                                        <%# Container.DataItem("LabCounterName") %>
                                                        <input type="hidden" id="hidLabDescCounter" runat="server" value='<%# Container.DataItem("LabCounterName") %>' />
                                                        <input type="hidden" id="hidLabCounterCode" runat="server" value='<%# Container.DataItem("LabCounterCode") %>' />
                                                    </td>
                                                    <td style="text-align:center">
                                                        <%# Container.DataItem("TC_NEEDTHRATE") %>
                                                        <input type="hidden" id="hidShowRate" runat="server" value='<%# Container.DataItem("TC_NEEDTHRATE") %>' />
                                                    </td>
                                                    <td style="">
                                                        <%# Container.DataItem("NSN_IDLETIME") %>
                                                        <input type="hidden" id="hidIdleTime" runat="server" value='<%# Container.DataItem("NSN_IDLETIME") %>' />
                                                    </td>
                                                    <td   nowrap>
                                                        <asp:ImageButton ID="imgEdit" Style="padding: 0px; margin-top: 4px;" CssClass="NewButton"
                                                    runat="server" ImageUrl="../Img/Edit.png" ToolTip="Click to edit row" CommandName="EditRow"
                                                    CommandArgument='<%# Container.DataItem("NS_KEY") %>'>
                                                </asp:ImageButton>
                                                    </td>
                                                    
                                                </tr>
                                            </ItemTemplate>
                                    <FooterTemplate>
                                            </tbody>
                                                </table>
                                            </FooterTemplate>
                                </asp:Repeater>
                            </table>
                            <br />
                            
                            <br />
                        </div>
                    </div>
                    <div class="container-group-full">
                        <div class="container-control">
                            <table style="width: 100%; margin-top: 6px; border-collapse: collapse; font-size: 14px;">
                                <tr>
                                    <td style="width: 47%; vertical-align:top">
                                        <label>
                                            Medical Store :</label>&nbsp;&nbsp; <input type="text" id="txtMSname" runat="server" name="txtMSname"
                                                placeholder="Medical store" autocomplete="off" style="width: 95%;" />
                                <input type="hidden" id="txtMSnameActiveList" runat="server" name="txtMSnameActiveList" />
                                </td>
                                <td>
                                <input type="hidden" id="txtMSnameHideList" runat="server" name="txtMSnameHideList" />
                                <input type="button" id="btnMSadd" runat="server"  name="btnAddDoctor" title="Click to add medical store" value="Add Medical Store" class="NewButton" style="/*color: Navy; */">
                                    </td>
                                    <asp:Repeater ID="rptStores" runat="server">
                                        <HeaderTemplate>
                                            <tr>
                                                <td>
                                                    <label style="font-weight: bold;">
                                                        Medical Store</label>
                                                </td>
                                                <td>
                                                    <label style="font-weight: bold;">
                                                        Show In Discharge
                                                    </label>
                                                </td>
                                            </tr>
                                        </HeaderTemplate>
                                        <ItemTemplate>
                                            <tr class="">
                                                <td style="text-align: center;">
                                                    <%# Container.DataItem("SLNo") %>
                                                </td>
                                                <td style="text-align: left;">
                                                    <asp:Label ID="lblStore" runat="server" Text='<%# Container.DataItem("PSC_DESC") %>' />
                                                    <input type="hidden" id="rptStoreCode" runat="server" value='<%# Container.DataItem("ST_CODE") %>' />
                                                </td>
                                                <td style="text-align: center;">
                                                    <input type="checkbox" checked='<%# Container.DataItem("Checked") %>'
                                                        id="chkDMaking" runat="server" class="chk">
                                                </td>
                                            </tr>
                                        </ItemTemplate>
                                        <FooterTemplate>
                                        </tbody>
                                            </table>
                                        </FooterTemplate>
                                    </asp:Repeater>
                                </tr>
                            </table>
                            <table style="width: 100%; margin: 0 auto; margin-top: 6px; border-collapse: collapse;
                                font-size: 14px;">
                                <tr>
                                    <td style="width: 14%;">
                                        OnLine Registration
                                    </td>
                                    <td style="width: 4%;">
                                        <asp:DropDownList ID="drpregistration" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td style="width: 16%; padding-left:2%;">
                                        Anesthesiologist
                                    </td>
                                    <td style="width: 5%;">
                                        <asp:DropDownList ID="drpAnesthesiologist" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td style="width: 16%; padding-left:2%;">
                                        Confirmed booking
                                    </td>
                                    <td style="width: 5%;">
                                        <asp:DropDownList ID="ddlNonConfirmed" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td style="width: 14%; padding-left:2%;">
                                        Diagnosis
                                    </td>
                                    <td style="width: 7%;">
                                        <asp:DropDownList ID="drpDiagnosis" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N">No</asp:ListItem>
                                                        </asp:DropDownList></td>
                                    </tr>
                                    <tr>
                                        <td>Show Payment Type</td>
                                        <td>
                                            <asp:DropDownList ID="drppaymenttype" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td style="padding-left:2%;">
                                        Show Booking Type
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlShowBookingType" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td style="padding-left:2%;">
                                        Stencel Closure
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlStenClosur" runat="server" Style="width: 98px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td style="padding-left:2%;">
                                        Surgery Fee
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlSurgeryFee" runat="server" Style="width: 98px;">
                                                            <asp:ListItem Value="N" Text="Normal"></asp:ListItem>
                                                            <asp:ListItem Value="Y" Text="Incentive"></asp:ListItem>
                                                            <asp:ListItem Value="C" Text="Contribution"></asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                     <td style="padding-left:2%;">
                                        Show Other detls
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlShowOtherdetl" runat="server" Style="width: 98px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                </tr>
                                <tr>
                                    <td>
                                        Surgeon Fee
                                    </td>
                                    <td>
                                         <input type="text" id="txtSurgeonFee" runat="server"
                                            name="txtSurgeonFee" autocomplete="off" style="width: 17%;" />
                                <input type="hidden" id="hidSurgeonFeeDesc" runat="server" name="hidSurgeonFeeDesc">
                                <input type="hidden" id="hidSurgeonFeeCode" runat="server" name="hidSurgeonFeeCode">
                                <label style="margin-left: 2%;">
                                    Anesthesiologist Fee</label>
                                <input type="text" id="txtAnesthesiologistFee" runat="server"
                                            name="txtAnesthesiologistFee" autocomplete="off" style="width: 20%;" />
                                <input type="hidden" id="hidAnesthesiologistFeeDesc" runat="server" name="hidAnesthesiologistFeeDesc">
                                <input type="hidden" id="hidAnesthesiologistFeeCode" runat="server" name="hidAnesthesiologistFeeCode">
                                <label style="margin-left: 2%;">
                                    Anesthesia Charges</label>
                                <input type="text" id="txtAnesthesiaCharges" runat="server"
                                            name="txtAnesthesiaCharges" autocomplete="off" style="width: 20%;" />
                                <input type="hidden" id="hidAnesthesiaChargesDesc" runat="server" name="hidAnesthesiaChargesDesc">
                                <input type="hidden" id="hidAnesthesiaChargesCode" runat="server" name="hidAnesthesiaChargesCode">
                                    </td>
                                </tr>
                                <tr>
                                    <td>Re-Sync Surgery Availability Alert</td>
                                    <td>
                                        <asp:DropDownList ID="ddlSurgAvlAlert" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Re-Sync Anesthesia Availability Alert
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlAnthAvlAlert" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Re-Sync Nurse Availability Alert
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlNursAvlAlert" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Re-Sync Circulator Nurse Availability Alert
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlCircularAvlAlert" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Re-Sync Equipment Availability Alert
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlEquiptAvlAlert" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Show Emergency SMS To Surgeon
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlEMGSMSSur" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">To Anesthesiologist
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlEMGSMSAnt" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList></td>
                              
                                </tr>
                                <tr>
                                <td>To Nurses</td>
                               
                                <td>    <asp:DropDownList ID="ddlEMGSMSNurs" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    </tr>
                                <tr>
                                    <td colspan="2">Surgeon to Approve Schedule
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlSurgonApr" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Anesthesiologist to Approve Schedule
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlAnthApr" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Equipment Management Team to Approve Schedule
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlEquiptApr" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Circulator Nurse to Approve Schedule
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlCirNusApr" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Nurse to Approve Schedule
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlSubNusApr" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Value="Y">Yes</asp:ListItem>
                                                            <asp:ListItem Value="N" Selected="True">No</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                    <td colspan="2">Wait time for approve schedule 
                                    </td>
                                    <td>
                                        <asp:DropDownList ID="ddlAprTiming" runat="server" Style="width: 60px;">
                                                            <asp:ListItem Selected="True" Value="12">12</asp:ListItem>
                                                            <asp:ListItem Value="24">24</asp:ListItem>
                                                            <asp:ListItem>36</asp:ListItem>
                                                            <asp:ListItem>48</asp:ListItem>
                                                        </asp:DropDownList>
                                    </td>
                                </tr>
                            </table>
                            <div style="margin-top: 10px;">
                                <center>
                            <input type="hidden" id="HidBilCounter" runat="server" />
                            <asp:Button ID="btSave" runat="server" Text="Save[Alt + S]" CssClass="NewButton" AccessKey="S"
                                        UseSubmitBehavior="false" ToolTip="Click to save" Style="padding: 5px; width: 100px; margin-left: 74%;" />
                                </center>
                            </div>
                            <input type="button" id="BTNleft" runat="server" class="NewButton"
                                        value=" Close " style="display: none;" />
                            <input type="button" id="BTNright" runat="server" class="NewButton"
                                        value=" Close " style="display: none;" />
                            <input type="hidden" id="hidNSkey" runat="server">
                            <input type="hidden" id="hidIEmode" runat="server">
                            </td>
                            </tr>
                            </table>
                        </div>
                    </div>
                </ContentTemplate>
            <Triggers>
                <asp:AsyncPostBackTrigger ControlID="btSave" EventName="Click" />
            </Triggers>
        </asp:UpdatePanel>
        </div>
    </form>
</body>
</html>
