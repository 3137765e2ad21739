<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="PendingAdvanceRefunds.aspx.vb"  Inherits="PendingAdvanceRefunds" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.1//EN" "http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" revision="1.0">
<head>
    <title></title>

    <script src="../Scripts/jquery-1.4.4.min.js" type="text/javascript"></script>

    <script type="text/ecmascript" src="../Include/jquery.min.js"></script>

    <script type="text/ecmascript" src="../Include/JQuery/Jquery-1.4.2.js"></script>

    <script type="text/ecmascript" src="../Include/JQuery/js/jquery-ui.js"></script>

    <link href="../Include/JQuery/css/jquery-ui.css" rel="stylesheet" type="text/css" />

    <link href="../Include/JQuery/common-ui/ui.all.css" rel="stylesheet" type="text/css" />

    <script src="../include/JQuery/timepicker/jquery.ui.timepicker.js" type="text/javascript"></script>

    <link href="../include/JQuery/timepicker/jquery.ui.timepicker.css" rel="stylesheet"
        type="text/css" />

    <link href="../css/style.css" rel="stylesheet" type="text/css" />

    <script type="text/javascript">

    </script>

</head>
<body style="padding-right: 15px;">
    <script src="../Include/JQuery/Jquery-1.4.2.js" type="text/javascript"></script>

    <script src="../Include/JQuery/js/jquery-ui.js" type="text/javascript"></script>

    <link href="../Include/JQuery/css/jquery-ui.css" rel="stylesheet" type="text/css" />

    <link href="../Include/JQuery/common-ui/ui.all.css" rel="stylesheet" type="text/css" />

    <script type="text/javascript">
        var Parammodule = '<%= HttpUtility.JavaScriptStringEncode(Request("Module")) %>'

    </script>

    <script src="../Collection/Scripts/PendingAdvanceRefunds.js" language="javascript"
        type="text/javascript"></script>

      <script src="../Script_Master/BillingSettings.js" language="javascript" 
        type="text/javascript"></script>
    <form id="form1" runat="server">
    <asp:ScriptManager runat="server" ID="ScriptManager1">
    </asp:ScriptManager>
    <div id="divLoadStatus1" class="divLoadStatus" style="display: none; top: 10px">
        Refreshing....</div>
    <asp:UpdateProgress ID="updateProgress1" runat="server">
        <ProgressTemplate>
            <div class="divLoadStatus" style="top: 40px">
                Working...Please Wait...</div>
        </ProgressTemplate>
    </asp:UpdateProgress>
    <div id="divErrorMessage">
    </div>
    <div id="divMessage" class="divLoadStatus" style="display: none">
    </div>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
           <div class="TitleDisplay">
                 Pending Advance Refund</div>
                      <div id="DivRightCloseButton" runat="server" style="position: absolute; top: 2px; right: 3px; width: 15px; height: 20px; border-bottom-color: white; border-bottom-width: 1px; background-color: rgb(211, 71, 27); ">
            <img src="../Img/whiteclose.png" id="btnDialogClose" style="margin-left: -3px;" title="Close">
        </div>
            <input type="hidden" runat="server" id="hidOpnKey" />
            <input type="hidden" runat="server" id="hidMode" />
            
              <br />
                                <table width="100%" class="CommonTable">
                                    <tr>
                                        <td class="label-cell" align="center">
                                            Patient ID
                                            <input type="text" runat="server" class="input_single " name="txtPatientID" id="txtPatientID"
                                                autofocus value="" placeholder="Patient ID" maxlength="10" />
                                                
                                        </td>
                                        <td align="center" >
                                            Patient Name
                                            <input type="text" runat="server" class="input_single" name="txtPatientName" id="txtPatientName"
                                                 value="" placeholder="3 characters are needed"
                                                maxlength="150" style="width: 245px;" />&nbsp&nbsp&nbsp&nbsp
                                            </td>
                                            <td align="center" width="20%">
                                                From
                                                <input type="text" runat="server" id="txtFrom" readonly="readonly" placeholder="DD/MM/YYYY"
                                                maxlength="10" style="width: 50%" />
                                            </td>
                                            <td width="20%">
                                                To
                                                <input type="text" runat="server" id="txtTo" readonly="readonly" placeholder="DD/MM/YYYY"
                                                maxlength="10" style="width: 50%" />
                                            </td>
                                            <td width="10%">
                                                <asp:Button ID="btnPatientSearch" CssClass="NewButton" accessKey="R" runat="server"
                                                Text="Search [Alt+R]" ToolTip="Show Pending Visit Requisition Details" 
                                                Style="text-align: left;  width:100px;height:30px;"/>
                                                <asp:HiddenField runat="server" ID="hfcurrentdate" />
                                            </td>
                                            <td width="10%">
                                              <asp:Button ID="btnCancel" CssClass="NewButton" accessKey="C" runat="server" 
                                                Text="Clear [Alt+C]" ToolTip="Clear Search Details" Style="text-align: center;  width:100px;height:30px;"/>
                                        </td>
                                    </tr>
                                </table>
                                <br />
                                <asp:GridView runat="server" ID="grRefundRequisition" DataKeyNames="RRC_SLNO,RFD_DATE,PT_NO"
                                    CssClass="CommonTable dataTable" AllowSorting="true" AutoGenerateColumns="False"
                                    ShowHeader="true" PageSize="12" BorderStyle="None" CellPadding="0" CellSpacing="0"
                                    GridLines="None" Width="100%">
                                    <Columns>
                                        <asp:TemplateField HeaderText="Sl#">
                                            <ItemTemplate>
                                                                <%#Convert.ToString(Container.DataItemIndex + 1,Globalization.CultureInfo.CurrentCulture)%>
                                                                  <asp:HiddenField ID="hdnCancel" Value='<%#Convert.ToString(Eval("RFC_Cancel"),Globalization.CultureInfo.CurrentCulture)%>'
                                                    runat="server" />
                                                                <asp:HiddenField ID="hdnMhcode" Value='<%#Convert.ToString(Eval("MH_CODE"),Globalization.CultureInfo.CurrentCulture)%>'
                                                    runat="server" />
                                                                <asp:HiddenField ID="hdnModulSlno" Value='<%#Convert.ToString(Eval("RFC_MODULESLNO"),Globalization.CultureInfo.CurrentCulture)%>'
                                                    runat="server" />
                                                                 <asp:HiddenField ID="hdnModuleType" Value='<%#Convert.ToString(Eval("RFC_TYPE"),Globalization.CultureInfo.CurrentCulture)%>'
                                                    runat="server" />
                                                                   <asp:HiddenField ID="hdnARNo" Value='<%#Convert.ToString(Eval("AR_NO"),Globalization.CultureInfo.CurrentCulture)%>'
                                                    runat="server" />
                                                            </ItemTemplate>
                                        </asp:TemplateField>
                                        <asp:BoundField DataField="RFD_DATE" HeaderText="Requested Date" DataFormatString="{0:dd/MM/yyyy hh:mm:ss tt}">
                                            <HeaderStyle HorizontalAlign="Left" />
                                        </asp:BoundField>
                                        <asp:BoundField DataField="USC_NAME" HeaderText="Requested User">
                                            <HeaderStyle HorizontalAlign="Left" />
                                        </asp:BoundField>
                                        <asp:BoundField DataField="PT_NO" HeaderText="Patient ID">
                                            <HeaderStyle HorizontalAlign="Left" />
                                        </asp:BoundField>
                                        <asp:BoundField DataField="PTC_PTNAME" HeaderText="Patient Name">
                                            <HeaderStyle HorizontalAlign="Left" />
                                        </asp:BoundField>
                                        <asp:BoundField DataField="IP_NO" HeaderText="IP#">
                                            <HeaderStyle HorizontalAlign="Left" />
                                        </asp:BoundField>
                                        <asp:BoundField DataField="RFC_TYPE" HeaderText="Type" Visible="false">
                                            <HeaderStyle HorizontalAlign="Left" />
                                        </asp:BoundField>
                                        <asp:BoundField DataField="RFC_REMARKS" HeaderText="Remark">
                                            <HeaderStyle HorizontalAlign="Left" />
                                        </asp:BoundField>
                                         <asp:BoundField DataField="REFPAYMODE" HeaderText="Payment Mode">
                                            <HeaderStyle HorizontalAlign="Left" />
                                        </asp:BoundField>
                                        <asp:TemplateField HeaderText="Cancel">
                                            <ItemTemplate>
                                                                <input type="CheckBox" id="chkcancel" runat="server" checked='<%#IIf(Container.DataItem("RFC_Cancel") = "Y", True, False)%>' />
                                                              
                                                            </ItemTemplate>
                                            <HeaderStyle HorizontalAlign="Left" />
                                        </asp:TemplateField>
                                        <asp:TemplateField HeaderText="Status">
                                            <ItemTemplate>
                                                               
                                                                <label id="lblStatus" runat="server"><%#Convert.ToString(IIf(Container.DataItem("RFC_APPROVED") = "Y", "Approved", "Pending"),Globalization.CultureInfo.CurrentCulture)%></label>
                                                                <asp:DropDownList ID="cmbApproval" runat="server">
                                                                    <asp:ListItem>N</asp:ListItem>
                                                                    <asp:ListItem>Y</asp:ListItem>
                                                                </asp:DropDownList>
                                                                <asp:HiddenField ID="hfApprovalStatus" Value='<%#Convert.ToString(Eval("RFC_APPROVED"),Globalization.CultureInfo.CurrentCulture)%>'
                                                    runat="server" />
                                                                <asp:HiddenField ID="hirrcslno" Value='<%#Convert.ToString(Eval("RRC_SLNO"),Globalization.CultureInfo.CurrentCulture)%>'
                                                    runat="server" />
                                                                <asp:HiddenField ID="hidptno" Value='<%#Convert.ToString(Eval("PT_NO"),Globalization.CultureInfo.CurrentCulture)%>'
                                                    runat="server" />
                                                            </ItemTemplate>
                                            <HeaderStyle HorizontalAlign="Center" />
                                        </asp:TemplateField>
                                    </Columns>
                                </asp:GridView>
                                <input type="hidden" runat="server" id="hidCallFrom" />
                <input type="hidden" runat="server" id="hidBillType" />
                <input type="hidden" runat="server" id="hfAutoApprove" />
                <input type="button" runat="server" id="BtnhdnCancel" style="display: none;" />
            </div>
        </ContentTemplate>
        <Triggers>
                    <asp:AsyncPostBackTrigger ControlID="btnPatientSearch" EventName="Click" />
                      <asp:AsyncPostBackTrigger ControlID="btnCancel" EventName="Click" />

                </Triggers>
    </asp:UpdatePanel>
    </form>
</body>
</html>
