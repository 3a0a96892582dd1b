<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="BulkWholeBloodBag.aspx.vb" Inherits="BloodBank_BulkWholeBloodBag" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Blood Bank :: Selection for Bulk Whole Blood Seperation</title>
    <link rel="shortcut icon" href="../Img/favicon.ico" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/StatusMenuCss/StatusMenu.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
<style type="text/css">
#form1{
width:100%;
}
  .visuallyhidden {
        display: none;
    }

 #capturePhotoDiv{
            top: 22%;
            left: 42%;
            position: absolute;
        }
        #divUploadPopUp{
            top: 8%;
            left: 19%;
            position: absolute;
            border: thin solid #c0dffd;
            z-index: 10;
        }
        .tagImage{
                position: absolute;
                width: 100%;
                height: 100%;
                z-index: -1;
                top: 10px;
                left: 0px;
        }
        .TakePhotoBtn{
            width: 85px;height: 27px;font-family: sans-serif; font-size: 8pt; padding-left: 10px;
             top: 10px;
             position: relative;
            
        }
        .GridViewHeaderStyle th,
        .GridViewAlternatingRowStyle th {
            color : White;
        }
.colorWhite{color:White;}
.form-control{margin:0px;}
         .Delete
        {
            height: 24px;
            width: 24px;
            cursor: pointer;
        }
         .SelectedRow
    {
        background-color: #B1D3EE !important;
        color: Black;
    }
         .SelectedDonorRow
    {
        background-color: #B1D3EE !important;
        color: Black;
    }
         input[type="radio"]
    {
        cursor: pointer;
    }
         select
    {
    padding-left: 2px;
        border-radius: 4px;
        background: #f1f1f1;
        border: 1pt solid #AAAAAA;
        height: 22px;
        }
         input[type="text"], #Select
    {
        border-radius: 0px;
        background: #f1f1f1;
        border: 1pt solid #AAAAAA;
        font-size: 11px;
    }
         .watermarked
    {
        color: #AAAAAA;
    }

.dataTables_filter  {
      width: 50%;
    float: right;
    text-align: right;
}
   #grdCampDetails td {
        padding: 2px;
    }
   #grdCampDetails tr {height:35px; }
    .rptStockBloodBag td {
        padding: 2px;
    }
   .rptStockBloodBag{ width:100 %; }

 .OuterContent
    {
    }
    </style>
          <script src="../jqueryui/js/jquery-1.10.2.js" type="text/javascript"></script>
<script src="../js/jquery.dataTables.js" type="text/javascript"></script>
<script src="../js/Validations.js?v=11.01" type="text/javascript"></script>
    <script type="text/javascript">
        function CloseSearch() {
            document.getElementById('PRRightDiv').style.width = "685px";
            document.getElementById('PRLeftDiv').style.display = "block";
        }
        $(document).ready(function () {
            $('#txtWholeBloodBagNoSearch').val("");
            $('#txtBloodGroupSearch').val("");
            $('#txtProcessCodeSearch').val("");
            $("#txtComponentSearch").val("");
            $("#txtComponentBloodBagNoSearch").val("");
            $("#txtProcessedBySearch").val("");
            $("#txtBleedCodeSearch").val("");

            if ($("#TxtInit").val() == "") {
                var grid = $("#grdCampDetails").dataTable();
                if (grid.length > 0) {
                    grid.fnDestroy();
                }
                $("#grdCampDetails").dataTable({
                    bJQueryUI: true,
                    "sPaginationType": "full_numbers",
                    aoColumns: [
                                        { "sWidth": "5%", "sClass": "", "bSortable": true },
                                        { "sWidth": "5%", "sClass": "", "bSortable": true },
                                        { "sWidth": "8%", "sClass": "", "bSortable": true },
                                        { "sWidth": "12%", "sClass": "", "bSortable": true },
                                        { "sWidth": "12%", "sClass": "", "bSortable": true },
                                        { "sWidth": "8%", "sClass": "", "bSortable": true },
                                        { "sWidth": "8%", "sClass": "", "bSortable": true },
                                         { "sWidth": "12%", "sClass": "", "bSortable": true },
                                        { "sWidth": "7%", "sClass": "", "bSortable": true },
                                        { "sWidth": "9%", "sClass": "", "bSortable": true },
                                        { "sWidth": "10%", "sClass": "", "bSortable": true },
                                        { "sWidth": "2%", "sClass": "", "bSortable": false },

                                    ],
                    "aaSorting": [[1, "asc"]]
                });
                var grid = $("#grdCampDetails").dataTable();
                grid.fnFilter($("#txtProcessCodeSearch").val(), 0);
                $("#PNLinfo").css("display", "none");
            }

            $('#txtWholeBloodBagNoSearch').keyup(function () {

                var grid = $("#grdCampDetails").dataTable();
                grid.fnFilter($("#txtWholeBloodBagNoSearch").val(), 2);
            });

            $('#txtBloodGroupSearch').keyup(function () {

                var grid = $("#grdCampDetails").dataTable();
                grid.fnFilter($("#txtBloodGroupSearch").val(), 3);
            });

            $('#txtProcessCodeSearch').keyup(function () {

                var grid = $("#grdCampDetails").dataTable();
                grid.fnFilter($("#txtProcessCodeSearch").val(), 0);
            });
            $("#txtComponentSearch").keyup(function () {
                var grid = $("#grdCampDetails").dataTable();
                grid.fnFilter($("#txtComponentSearch").val(), 3);
            });
            $("#txtComponentBloodBagNoSearch").keyup(function () {
                var grid = $("#grdCampDetails").dataTable();
                grid.fnFilter($("#txtComponentBloodBagNoSearch").val(), 4);
            });
            $("#txtProcessedBySearch").keyup(function () {
                var grid = $("#grdCampDetails").dataTable();
                grid.fnFilter($("#txtProcessedBySearch").val(), 9);
            });
            $("#txtBleedCodeSearch").keyup(function () {
                var grid = $("#grdCampDetails").dataTable();
                grid.fnFilter($("#txtBleedCodeSearch").val(), 1);
            });
            $("body").on("click", ":radio[name='stocks']", function () {
                $("#btnAddNew").css("display", "none");
                $("#btnViewSeparated").css("display", "none");
                $("#btnRegistration").css("display", "block")

            })
        });
        function ViewComponentDetails(n)
        {
            if(n=="Click to Separate")
            $("#PNLinfo").css("display", "block");
        }
        function OpenWhoWeAre() {
            window.open("WhoWeAre.html", 'WhoWeAre', 'left = 300, top = 1, width = 1000, height = 1000, toolbar = 0, resizable = 0,scrollbars =YES');
        }

    </script>
</head>
<body>
    <div class="TitleDisplay" id="divPatientTitle" runat="server">
      Direct/Bulk Whole Blood Bag Seperation
    </div>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server">
    </asp:ScriptManager>
    <div>
       <div class="PR" style="background-color: #f1f1f1s">

                       <br />

            <asp:UpdatePanel ID="UPDpanel" runat="server">
                <ContentTemplate>
                <div>
                                <div id="PRLeftDiv" runat="server">
                                    <asp:UpdatePanel ID="UpdPanel2" runat="server">
                                        <Triggers>
                                            <asp:AsyncPostBackTrigger ControlID="btnCloseImgUpload" EventName="ServerClick" />
                                        </Triggers>
                                        <ContentTemplate>
                                            <div style="float:right; margin-right:4%;margin-top:0%;">
                                               <img id="imgPhoto" runat="server" class="LGShadow LGBorder" src="../Img/nophoto.png" style="padding: 4px; border-color: rgb(168, 168, 168); height: 70px;" />
                                            </div>
                                        </ContentTemplate>
                                    </asp:UpdatePanel>
                                    
                                    <asp:Repeater runat="server" ID="rptBloodBagStock">
                        <HeaderTemplate>
                            <table class="rptStockBloodBag" 
                                id="tblStkblood" width="100%">
                                <tr class="GridViewHeaderStyle" style="text-align: left">
                                  <br />  <th>
                                        S.No
                                    </th>
                                    <th>
                                        StockID
                                    </th>
                                    <th>
                                       Blood Bag#
                                    </th>
                                   
                                    <th>
                                       Component
                                    </th>
                                     
                                    </th>
                                    <th>
                                       Bag#
                                    </th>
                                     <th>
                                       Segment#
                                    </th>
                                  <th>
                                       Lot#
                                    </th>
                              
                                    <th>
                                       Rack#
                                    </th>
                                     <th style="text-align:center">
                                       Volume (ml)
                                    </th>
                                   
                                   
                                </tr>
                        </HeaderTemplate>
                        <ItemTemplate>
                                            <tr class="TableData" id=' <%# "SelectedDonorRow" & Container.DataItem("StockID") & "||" & Container.DataItem("BagNo") %>'
                                                style="height: 30px; cursor: pointer;">
                                                <td style="width: 2%; padding: 5px;" align="left">
                                                    <%# Container.DataItem("SLNO") %>
                                                    <input type="hidden" id="hidSLno" runat="server" value='<%# Container.DataItem("SLNO") %>' />
                                                </td>
                                                <td style="width: 8%; padding: 5px;" align="left">
                                                    <%# Container.DataItem("StockID") %>
                                                    <input type="hidden" id="hidStockID" runat="server" value='<%# Container.DataItem("StockID") %>' />
                                                </td>
                                                <td style="width: 8%; padding: 5px;" align="left">
                                                    <%# Container.DataItem("ComponentName") %>
                                                    <input type="hidden" id="hidComponentName" runat="server" value='<%# Container.DataItem("ComponentName") %>' />
                                                    <input type="hidden" id="hidComponentCode" runat="server" value='<%# Container.DataItem("ComponentCode") %>' />
                                                </td>
                                                <td style="width: 8%; padding: 5px;" align="left">
                                                    <%# Container.DataItem("BagNo") %>
                                                    <input type="hidden" id="hidBagNo" runat="server" value='<%# Container.DataItem("BagNo") %>' />
                                                </td>
                                                 <td style="width: 8%; padding: 5px;" align="left">
                                                    <%# Container.DataItem("SegmentNo") %>
                                                    <input type="hidden" id="hidSegmentNo" runat="server" value='<%# Container.DataItem("SegmentNo") %>' />
                                                </td>
                                                 <td style="width: 8%; padding: 5px;" align="left">
                                                    <%# Container.DataItem("LotNo") %>
                                                    <input type="hidden" id="hidLotNo" runat="server" value='<%# Container.DataItem("LotNo") %>' />
                                                </td>
                                                <td style="width: 8%; padding: 5px;" align="left">
                                                    <%# Container.DataItem("Rack") %>
                                                    <input type="hidden" id="hidRack" runat="server" value='<%# Container.DataItem("Rack") %>' />
                                                </td>
                                                <td style="width: 8%; padding: 5px;" align="center">
                                                    <%# Container.DataItem("Volume") %>
                                                    <input type="hidden" id="hidVolume" runat="server" value='<%# Container.DataItem("Volume") %>' />
                                                </td>
                                                <td style="width: 8%; padding: 5px;" align="left">
                                                    <%# Format(Container.DataItem("BleededDate"), "dd/MM/yyyy hh:mm:ss tt") %>
                                                </td>
                                                 <td style="width: 8%; padding: 5px;" align="left">
                                                    <%# Format(Container.DataItem("ExpiryDate"), "dd/MM/yyyy hh:mm:ss tt") %>
                                                </td>
                                            </tr>
                                        </ItemTemplate>
                        <FooterTemplate>
                                            </table>
                                        </FooterTemplate>
                                    </asp:Repeater>
                                    <table>
                                        <tr>
                                            <td>
                                                <asp:Label ID="LBLnodataApproved" runat="server" Text="No Blood Bags Available for Component Seperation"
                                                        Style="font-weight: bold;" ForeColor="Red" />
                                            </td>
                                        </tr>
                                    </table>
                                    
                                </div>
                        <div>
                            <table>
                                <tr>
                                    <td>
                                        <input type="text" style="margin-left: 3px; width: 90%;" maxlength="30" tabindex="17" id="txtProcessCodeSearch" runat="server" placeholder="Process Code" />
                                    </td>
                                    <td>
                                        <input type="text" style="margin-left: 3px; width: 90%; display: none;" maxlength="30" tabindex="17" id="txtBleedCodeSearch" runat="server" placeholder="Bleed Code" />
                                    </td>
                                    <td>
                                        <input type="text" style="margin-left: 3px; width: 90%;" maxlength="30" tabindex="17" id="txtBloodGroupSearch" runat="server" placeholder="Blood Group" />
                                    </td>
                                    <td>
                                        <input type="text" style="margin-left: 3px; width: 90%;" maxlength="30" tabindex="17" id="txtWholeBloodBagNoSearch" runat="server" placeholder="Whole Blood Bag #" />
                                    </td>
                                    <td>
                                        <input type="text" style="margin-left: 3px; width: 90%;" maxlength="30" tabindex="17" id="txtComponentSearch" runat="server" placeholder="Component" />
                                    </td>
                                    <td>
                                        <input type="text" style="margin-left: 3px; width: 90%;" maxlength="30" tabindex="17" id="txtComponentBloodBagNoSearch" runat="server" placeholder="Component Blood Bag #" />
                                    </td>
                                    <td>
                                        <input type="text" style="margin-left: 3px; width: 90%;" maxlength="30" tabindex="17" id="txtProcessedBySearch" runat="server" placeholder="Processed By" />
                                    </td>
                                    <td>
                                        <asp:Button Style="cursor: pointer; margin-top: -3px;" ID="btnSearch" runat="server" CssClass="NewButton" TabIndex="21" Text="Search" />

                                        <asp:Button Style="cursor: pointer; width: 50px;" ID="btnClose" runat="server" CssClass="NewButton" TabIndex="22" Text="Clear" />
                                        <input id="TxtInit" type="hidden" style="size: 10; width: 36px;" name="TxtInit" runat="server" />
                                    </td>
                                </tr>
                            </table>
                        </div>

                        <asp:GridView ID="grdCampDetails" runat="server" BorderStyle="None" CellSpacing="0" CellPadding="4"
                            AllowPaging="True" AutoGenerateColumns="False" CssClass=" CommonTable dataTable" PageSize="12"
                            GridLines="None" Width="100%">
                            <RowStyle CssClass="grdItemStyle" />
                            <HeaderStyle CssClass="grdHeader" />
                            <PagerSettings Mode="NumericFirstLast" FirstPageText="First" NextPageText="Next" PreviousPageText="Prev." LastPageText="Last" />
                            <PagerStyle CssClass="pgr" />
                            <Columns>
                                <asp:BoundField DataField="ProcessCode" HeaderText="Process Code" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="SerialCode" HeaderText="Serial Code" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="WholeBloodBagNo" HeaderText="Whole Blood Bag #" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="Component" HeaderText="Component" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="ComponentBagNo" HeaderText="Component Bag #" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="BloodVolume" HeaderText="Blood Volume (ML)" DataFormatString="{0:######}" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="ExpiryDate" HeaderText="Expiry Date" DataFormatString="{0:dd/MM/yyyy}" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="Remarks" HeaderText="Remarks" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="ProcessedDate" HeaderText="Processed Date" DataFormatString="{0:dd/MM/yyyy}" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="ProcessedBy" HeaderText="Processed By" HeaderStyle-HorizontalAlign="Left" />
                                <asp:BoundField DataField="Rack" HeaderText="Freezer Rack#" HeaderStyle-HorizontalAlign="Left" />
                                <asp:TemplateField>
                                    <ItemTemplate>
                                        <asp:ImageButton ID="imgEdit" runat="server" ImageUrl="../img/Edit.png" Width="16px" ToolTip="Edit" Height="16px" Style="border: none;" CommandName="EditItem" CommandArgument='<%# Eval("MasterID") %>' />
                                    </ItemTemplate>
                                    <HeaderStyle Width="24px" />
                                    <ItemStyle HorizontalAlign="Right" />
                                </asp:TemplateField>
                            </Columns>
                        </asp:GridView>

                        <div style="display: none">
                            <asp:Label 
                    ID="LBLgridNodataError" 
                    runat="server" 
                    Text="No Blood Bags Stocked for Component Seperation" 
                    Style="font-weight: bold;" ForeColor="Red" />
                    <table>
                        <tr>
                            <td>
                                <asp:Panel ID="PNLinfo" runat="server" Style=" background-color: #f1f1f1">
                                    <img style="margin-right: 1px; margin-top: -1px; float: left;" alt="" src="../img/info.png" />
                                    Click on the row to enter Component wise Details
                                </asp:Panel>
                            </td>
                        </tr>
                    </table>
                </div>
                    <div style="float: right; margin-right: 10px;background-color: #f1f1f1">
                        <input id="btnRegistration" type="button" value="Save" class="NewButton" style="height: 35px; width: 50px;" runat="server" />
                                <input id="btnViewSeparated" type="button" title="Click to view separated components" value="View Components" class="NewButton" style="height: 35px; width: 115px;" runat="server" />
                            <input id="btnAddNew" type="button" title="Click to add bag for separation" visible="false" value="Add Bag" class="NewButton" style="height: 35px; width: 90px;" runat="server" />
                        <input id="btnRegClose" type="button" title="Click to close" accesskey="O" class="NewButton" value="Close [Alt+O]" style="height: 35px; width: 90px;" runat="server" />
                    </div>
                </div>
                </ContentTemplate>
            </asp:UpdatePanel>
    </div>
               </div>
    <input type="submit" class="NewButton" id="btnCloseImgUpload" runat="server" value="Back" style="display: none; right: 3%; position: absolute; margin-top: 6px" />
    <iframe id="divPhotoCapture" style="padding: 0px 0px 0px 0px; display: none;"></iframe>
    </form>
</body>
</html>
