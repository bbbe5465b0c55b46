<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="default.aspx.vb" Inherits="admin_badpasswords_default" ViewStateEncryptionMode="Always" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <link href="~/App_Themes/stylesheet-8000.css" type="text/css" rel="stylesheet" />
     <link href="~/App_Themes/Menu.Metro.css" type="text/css" rel="stylesheet" />
<script type="text/javascript" src="/App_JScript/jquery-1.9.1.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8136.min.js"></script>
<title></title>
    <asp:Literal ID="litHead" runat="server"></asp:Literal>
    <telerik:RadCodeBlock runat="server">
    <style type="text/css">
        .RadGrid_Metro .rgCommandRow .rgActionsColumn a img,
        .RadGrid_Metro .rgCommandRow .rgActionsColumn a span {
            background-image: url('<%=Telerik.Web.SkinRegistrar.GetWebResourceUrl(Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png")%>');
        }
    </style>
    </telerik:RadCodeBlock>
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
    </telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
     <telerik:RadScriptManager ID="RadScriptManager1" runat="server" AsyncPostBackTimeout="3600">
    </telerik:RadScriptManager>
    <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" 
        AsyncPostBackTimeout="3600">
        <ClientEvents OnRequestStart="onRequestStart" />
        <AjaxSettings>
            <telerik:AjaxSetting AjaxControlID="RadGrid1">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="RadGrid1" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="ExportButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="RadGrid1" />
                </UpdatedControls>
            </telerik:AjaxSetting>
        </AjaxSettings>
    </telerik:RadAjaxManager>
    <div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel ID="MainPanel" runat="server" Width="100%" Height="100%" 
            CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
            <div id="paddingContainer" class="paddingContainer">
     <div class="title"><asp:Image ID="Image2" runat="server" ImageUrl="~/images/black-bad-passwords-16.png" ImageAlign="Baseline" />
           Export Bad Passwords CSV File</div>
     <telerik:RadGrid ID="RadGrid1" runat="server" 
        AllowPaging="True" AllowSorting="True" Skin="Metro" 
                AutoGenerateColumns="False" PageSize="10" 
                AllowColumnResize="True"
            ShowStatusBar="True" EnableLinqExpressions="False" AllowFilteringByColumn="True">
        <MasterTableView DataKeyNames="BadPasswordID" ClientDataKeyNames="BadPasswordID" 
                PagerStyle-Mode="Advanced">
            <Columns>
                <telerik:GridTemplateColumn DataField="BadPasswordID" 
                    SortExpression="BadPasswordID" HeaderText="BadPasswordID" Visible="false" 
                    UniqueName="BadPasswordID" DataType="System.Int16">
                    <ItemTemplate><%# Convert.ToString(Eval("BadPasswordID") )%></ItemTemplate>
                </telerik:GridTemplateColumn>
                <telerik:GridTemplateColumn AllowFiltering="false" HeaderText="Actions" 
                        HeaderStyle-Width="60px" ItemStyle-Width="60px" UniqueName="ActionsColumn" 
                        HeaderStyle-HorizontalAlign="Center" ItemStyle-HorizontalAlign="Left">
                        <ItemTemplate>
        <telerik:RadMenu runat="server" ID="RadMenu1" Skin="Metro" 
                              style="padding-left: 15px; z-index: 10;" OnClientItemClicking="onGridMenuClicked" 
                              BorderColor="Transparent" ForeColor="Transparent" 
                              BackColor="Transparent" ClickToOpen="True" 
                              Value="RootMenu" OnItemClick="RadMenu1_ItemClick">
                            <ExpandAnimation Duration="1" />
                            <CollapseAnimation Duration="1" />
                            <Items>
                              <telerik:RadMenuItem ImageUrl="~/images/action3.png"  HoveredImageUrl="~/images/action3_hover.png" ExpandedImageUrl="~/images/action3_expanded.png"  GroupSettings-OffsetY="2" GroupSettings-OffsetX="1" style="height:18px; margin-top: -2px; cursor: pointer;" PostBack="false">
                                <Items>
                                  <telerik:RadMenuItem runat="server" style="cursor: pointer;" 
                                        Text="Delete Bad Password" ImageUrl="~/images/black-delete-16.png" 
                                        FocusedCssClass="BaseColor"></telerik:RadMenuItem>
                                </Items>
                              </telerik:RadMenuItem>
                            </Items>
                          </telerik:RadMenu>
                    </ItemTemplate>
                  </telerik:GridTemplateColumn>
                    <telerik:GridTemplateColumn HeaderText="Password" 
                        SortExpression="BadPassword" UniqueName="BadPassword" 
                        DataField="BadPassword" AutoPostBackOnFilter="true" 
                        FilterControlWidth="300px" CurrentFilterFunction="Contains" 
                        HeaderStyle-HorizontalAlign="Left" ItemStyle-HorizontalAlign="Left">
                        <ItemTemplate>
            <%# IIf(HttpUtility.HtmlEncode(DataBinder.Eval(DirectCast(Container, GridItem).DataItem, "BadPassword").ToString()) = "", "&nbsp;", HttpUtility.HtmlEncode(Eval("BadPassword").ToString()))%>
            </ItemTemplate>
                    </telerik:GridTemplateColumn>
            </Columns>
        </MasterTableView>
             <GroupingSettings CaseSensitive="false"></GroupingSettings>
        <ClientSettings AllowColumnsReorder="True" ReorderColumnsOnClient="False" 
                ColumnsReorderMethod="Reorder" EnableRowHoverStyle="True">
            <Selecting AllowRowSelect="False" />
                <Resizing AllowResizeToFit="True" AllowColumnResize="True" 
                AllowRowResize="False" ResizeGridOnColumnResize="False" 
                ClipCellContentOnResize="False" EnableRealTimeResize="False"></Resizing>
        </ClientSettings> 
         <FilterMenu Skin="Metro" EnableTheming="True">
                <CollapseAnimation Type="OutQuint" Duration="200"></CollapseAnimation>
            </FilterMenu>
    </telerik:RadGrid>
    <div style="margin-top: 8px;">
    <asp:TextBox ID="BadPasswordTextBox" runat="server" />
    <asp:LinkButton ID="AddButton" runat="server" CssClass="stLink" 
        CausesValidation="false" ToolTip="Add a new Bad Password">Add</asp:LinkButton>&nbsp;|&nbsp;
    <asp:FileUpload ID="ImportFileUpload" runat="server" />
    <asp:LinkButton ID="ImportButton" runat="server" CssClass="stLink" CausesValidation="False">Import</asp:LinkButton>&nbsp;|&nbsp;
    <asp:LinkButton ID="ExportButton" runat="server" CssClass="stLink" CausesValidation="False">Export</asp:LinkButton>&nbsp;|&nbsp;
    <div ID="GridActions" runat="server" style="display:inline;">
        <telerik:RadComboBox ID="GridActionsComboBox" runat="server" Skin="Metro" Width="160" AutoPostBack="True" OnClientSelectedIndexChanging="GridActionsIndexChanging">
            <Items>
                <telerik:RadComboBoxItem runat="server" Text="Grid Layout Actions..." Font-Italic="True"></telerik:RadComboBoxItem>
                <telerik:RadComboBoxItem runat="server" Text="Save Grid Layout" Value="Save" ImageUrl="/images/black-save-16.png"></telerik:RadComboBoxItem>
                <telerik:RadComboBoxItem runat="server" Text="Reset to 10 Records" Value="10"  ImageUrl="/images/black-bars-10-16.png"></telerik:RadComboBoxItem>
                <telerik:RadComboBoxItem runat="server" Text="Reset to 20 Records" Value="20"  ImageUrl="/images/black-bars-20-16.png"></telerik:RadComboBoxItem>
                <telerik:RadComboBoxItem runat="server" Text="Reset to 30 Records" Value="30"  ImageUrl="/images/black-bars-30-16.png"></telerik:RadComboBoxItem>
                <telerik:RadComboBoxItem runat="server" Text="Reset to 40 Records" Value="40"  ImageUrl="/images/black-bars-40-16.png"></telerik:RadComboBoxItem>
                <telerik:RadComboBoxItem runat="server" Text="Reset to 50 Records" Value="50"  ImageUrl="/images/black-bars-50-16.png"></telerik:RadComboBoxItem>
                <telerik:RadComboBoxItem runat="server" Text="Reset to All Records" Value="0"  ImageUrl="/images/black-bars-all-16.png"></telerik:RadComboBoxItem>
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
