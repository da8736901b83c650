<%@ Page Language="vb" AutoEventWireup="false" CodeFile="default.aspx.vb" Inherits="admin_highavailability_default" ViewStateEncryptionMode="Always" %>

<%@ Register Assembly="Telerik.Web.UI" Namespace="Telerik.Web.UI" TagPrefix="telerik" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server" id="Head1">
<link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
<link href="~/App_Themes/Menu.Metro.css" rel="stylesheet" type="text/css" />
<script type="text/javascript" src="/App_JScript/jquery-1.12.4.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8680.min.js"></script>
<title></title>
<asp:Literal runat="server" ID="litHead" />
<telerik:RadCodeBlock runat="server">

        <script type="text/javascript" src='<%=Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png") %>'></script>
   
    </telerik:RadCodeBlock>
<telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
<script type="text/javascript" language="javascript">

    function onGridMenuClicked(sender, eventArgs) {
        var item = eventArgs.get_item();

        // ¿ is used so we can extract multiple values
        // Arg(0) = ADDomainID 
        
        if (item.get_text() == 'Delete') {
            var alertMessage = "Are you sure you want to delete the selected High Availability Node - it will be added back automatically if it Polls the primary server?";
            var proceed = confirm(alertMessage);
            if (!proceed) {
                eventArgs.set_cancel(true);
                sender.findItemByValue("RootMenu").close();
            }
        }
    }
       
    function RefreshGrid() {
        $(document).ready(function () {
            displayPopupMessage('Grid Has Been Refreshed');
        });
    }
</script>
</telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
     <telerik:RadScriptManager runat="server" ID="RadScriptManager1" AsyncPostBackTimeout="3600" />
    <telerik:RadAjaxManager runat="Server" ID="RadAjaxManager1" AsyncPostBackTimeout="3600" >
        <AjaxSettings>
             <telerik:AjaxSetting AjaxControlID="RadGrid1">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="RadGrid1"  />
                </UpdatedControls>
            </telerik:AjaxSetting>

            <telerik:AjaxSetting AjaxControlID="RefreshGridButton">
                <UpdatedControls> 
                    <telerik:AjaxUpdatedControl ControlID="RefreshGridButton" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="RadGrid1" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>

             <telerik:AjaxSetting AjaxControlID="RefreshTablesButton">
                <UpdatedControls> 
                    <telerik:AjaxUpdatedControl ControlID="RefreshTablesButton" UpdatePanelRenderMode="Inline" />
                    <telerik:AjaxUpdatedControl ControlID="RadGrid1" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>

        </AjaxSettings>
    </telerik:RadAjaxManager>
    <div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel runat="server" ID="MainPanel" Width="100%" Height="100%" CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
            <div id="paddingContainer" class="paddingContainer">
         <div class="title"><asp:Image Runat="server" ID="Image2" ImageUrl="~/images/black-building-16.png" ImageAlign="Baseline" />&nbsp;High Availability Nodes</div> 
    <div class="line" style="width: 240px;"></div>  
    <div runat="server" ID="ADAuthentication">
        Below are all the High Availability Node instances you have deployed, showing various build information and last poll times back to your Primary Passwordstate server.<br /><br />
    </div>

     <telerik:RadGrid ID="RadGrid1" runat="server" 
        AllowPaging="true" 
        AllowSorting="true" 
        Skin="Metro" 
        AutoGenerateColumns="false" 
        AllowColumnResize="True" 
        PageSize="10" 
        ShowStatusBar="true" 
        EnableLinqExpressions="false" 
        Width="1000px" >
        <MasterTableView DataKeyNames="HANodeID,ServerName,BuildNo" ClientDataKeyNames="HANodeID,ServerName,BuildNo" AllowFilteringByColumn="false" >
            <PagerStyle Mode="Advanced" />

            <Columns>

                   <telerik:GridTemplateColumn HeaderText="Actions" UniqueName="ActionsColumn" AllowFiltering="false" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Left" HeaderStyle-Width="60" ItemStyle-Width="60">
                        <ItemTemplate>
        <telerik:RadMenu runat="server" ID="RadMenu1" Skin="Metro" Style="padding-left: 15px; z-index: 10;" OnClientItemClicking="onGridMenuClicked" BorderColor="Transparent" BackColor="Transparent" ForeColor="Transparent" ClickToOpen="True" ExpandAnimation-Duration="1" CollapseAnimation-Duration="1" OnItemClick="RadMenu1_ItemClick" >
                                <Items>    
                                    <telerik:RadMenuItem runat="server" GroupSettings-OffsetY="2" GroupSettings-OffsetX="1" PostBack="false" style="height:18px; margin-top: -2px; cursor: pointer;" ImageUrl="~/images/action3.png" HoveredImageUrl="~/images/action3_hover.png" ExpandedImageUrl="~/images/action3_expanded.png" Value="RootMenu">
                                        <Items>
                                            <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="Delete" ImageUrl="~/images/black-delete-16.png" style="cursor: pointer;" />
                                            <telerik:RadMenuItem runat="server" FocusedCssClass="BaseColor" Text="Upgrade HA Node" ImageUrl="~/images/black-delete-16.png" style="cursor: pointer;" />
                                        </Items>
                                    </telerik:RadMenuItem>
                                </Items>
                            </telerik:RadMenu>
                    </ItemTemplate>
                    </telerik:GridTemplateColumn>

                    <telerik:GridTemplateColumn UniqueName="HANodeID" DataField="HANodeID" SortExpression="HANodeID" HeaderText="HANodeID" DataType="System.Int32" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center" Visible="false" HeaderStyle-Width="100" ItemStyle-Width="100" ItemStyle-ForeColor="#FF3333" HeaderStyle-ForeColor="#FF3333">
                        <ItemTemplate>
            <%#Eval("HANodeID")%></ItemTemplate>
                    </telerik:GridTemplateColumn>

                    <telerik:GridTemplateColumn UniqueName="ServerName" DataField="ServerName" SortExpression="ServerName" HeaderText="Server Name" HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left">
                        <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("ServerName").ToString())%></ItemTemplate>
                    </telerik:GridTemplateColumn>

                    <telerik:GridTemplateColumn UniqueName="HAHeartbeatIssue" DataField="HAHeartbeatIssue" SortExpression="HAHeartbeatIssue" HeaderText="Polling Health" HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Center" HeaderStyle-Width="100" >
                        <ItemTemplate>
                <asp:Image runat="server" ID="HAHealthImage" ImageUrl='<%# IIf(DataBinder.Eval(Container.DataItem, "HAHeartbeatIssue").ToString() = "True", "~/images/status-error.png", "~/images/status-okay.png")%>' BorderWidth="0" Style="vertical-align: middle;" ToolTip='<%#Eval("HAHealthTooltip")%>'></asp:Image>
            </ItemTemplate>
                    </telerik:GridTemplateColumn>

                    <telerik:GridDateTimeColumn DataField="PollHeartbeatTime" SortExpression="PollHeartbeatTime" UniqueName="PollHeartbeatTime" HeaderText="Last Poll Time" DataType="System.DateTime" ItemStyle-Width="175" HeaderStyle-width="175" FilterControlWidth="140" AutoPostBackOnFilter="false" CurrentFilterFunction="Contains" />
                                                              
                    <telerik:GridTemplateColumn UniqueName="BuildNo" DataField="BuildNo" SortExpression="BuildNo" HeaderText="Build No" HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left" HeaderStyle-Width="190" ItemStyle-Width="190">
                        <ItemTemplate>
                <%#Eval("BuildNo")%> <div runat="server" ID="UpgradeNotifiction" Visible="false" style="float: right;"> - Upgrade via Actions menu</div>
            </ItemTemplate>
                    </telerik:GridTemplateColumn>

                    <telerik:GridTemplateColumn UniqueName="HAMode" DataField="HAMode" SortExpression="HAMode" HeaderText="HA Mode" DataType="System.String" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
                        <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("HAMode").ToString())%></ItemTemplate>
                    </telerik:GridTemplateColumn>

                    <telerik:GridTemplateColumn UniqueName="InstallPath" DataField="InstallPath" SortExpression="InstallPath" HeaderText="Install Path" DataType="System.String" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
                        <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("InstallPath").ToString())%></ItemTemplate>
                    </telerik:GridTemplateColumn>

            </Columns>

        </MasterTableView>
         <GroupingSettings CaseSensitive="false" />
        <ClientSettings AllowColumnsReorder="true" ReorderColumnsOnClient="false" ColumnsReorderMethod="Reorder" EnableRowHoverStyle="true">
            <Selecting AllowRowSelect="false" />
            <Resizing AllowResizeToFit="True" AllowColumnResize="true" AllowRowResize="false" ResizeGridOnColumnResize="false" ClipCellContentOnResize="false" EnableRealTimeResize="false" />
        </ClientSettings>
        <FilterMenu Skin="Metro" EnableTheming="True">
            <CollapseAnimation Duration="200" Type="OutQuint" />
        </FilterMenu>

    </telerik:RadGrid>
    <div style="margin-top: 8px;">
    <div runat="server" id="GridActions" style="display:inline;">
        <telerik:RadComboBox runat="server" id="GridActionsComboBox" Skin="Metro" Width="160px" AutoPostBack="true" OnClientSelectedIndexChanging="GridActionsIndexChanging">
            <Items>
                <telerik:RadComboBoxItem runat="server" Text="Grid Layout Actions..."  Font-Italic="true"/>
                <telerik:RadComboBoxItem runat="server" Text="Save Grid Layout" Value="Save" ImageUrl="/images/black-save-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 10 Records" Value="10" ImageUrl="/images/black-bars-10-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 20 Records" Value="20" ImageUrl="/images/black-bars-20-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 30 Records" Value="30" ImageUrl="/images/black-bars-30-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 40 Records" Value="40" ImageUrl="/images/black-bars-40-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to 50 Records" Value="50" ImageUrl="/images/black-bars-50-16.png" />
                <telerik:RadComboBoxItem runat="server" Text="Reset to All Records" Value="0" ImageUrl="/images/black-bars-all-16.png" />
            </Items>
        </telerik:RadComboBox>
    </div>
    </div>
    </div>
            </div>
    </telerik:RadAjaxPanel>
    </div>
    

    </form>
</body>
</html>
