<%@ Page Language="VB" ValidateRequest="true" AutoEventWireup="false" CodeFile="default.aspx.vb" EnableViewStateMac="true" EnableSessionState="True" ViewStateEncryptionMode="Always" Inherits="admin_auditing_default" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
	<link href="~/App_Themes/Menu.Metro.css" rel="stylesheet" type="text/css" />
		
    <script type="text/javascript" src="/App_JScript/jquery-1.9.1.min.js"></script>
    <script type="text/javascript" src="/App_JScript/cs_library-8136.min.js"></script>
    <title></title>
    <asp:Literal ID="litHead" runat="server" />

    <telerik:RadCodeBlock runat="server">
        <style type="text/css">
            .rgActionsSprite { background-image: url('<%= Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png") %>'); }
        </style>
    </telerik:RadCodeBlock>

    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">

        <script type="text/javascript">
            function ToggleRowExpand(rowID) {
                var row = document.getElementById(rowID);
                var img = document.getElementById('img' + rowID);

                if (row.style.display == "none") {
                    $(row).show();
                    img.src = '/images/black-collapse.png';
                }
                else {
                    $(row).hide();
                    img.src = '/images/black-expand.png';
                }
            }

            function RowMouseOver(el) {
                PreviousStyle = new Object();
                PreviousStyle.backgroundColor = el.style.backgroundColor;
                PreviousStyle.color = el.style.color;

                el.style.backgroundColor = "#8db6cd";
                el.style.color = "#fff";
            }

            function RowMouseOut(el) {
                el.style.backgroundColor = PreviousStyle.backgroundColor;
                el.style.color = PreviousStyle.color;
            }

            function UpdateAuditActivityList() {

                var platformSelectedItem = $("#Platform input:checked").val();

                var screenWidth = $(window).width();
                if (screenWidth >= 767) {

                    var passwordListComboBox = $find("<%=PasswordListComboBox.ClientID%>");
                    var passwordListSelectedItem = passwordListComboBox.get_selectedItem();
                    var selectedPasswordList = passwordListSelectedItem.get_value();
                }
                else { selectedPasswordList = 0 }
                if (selectedPasswordList != 0) {
                    platformSelectedItem = -1
                }
                var activityTypeComboBox = $find("<%=ActivityTypeComboBox.ClientID%>");
                activityTypeComboBox.requestItems(selectedPasswordList + "_1_" + platformSelectedItem, false);
            }

            function Export() {
                $("#ExportButton").click();
            }

        </script>

        <style type="text/css">
            html,
            body,
            form {
                overflow: auto;
                height: auto;
                min-height: 100%;
            }
        </style>
    </telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadScriptManager ID="RadScriptManager1" runat="server" AsyncPostBackTimeout="3600" />
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" AsyncPostBackTimeout="3600">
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
                <telerik:AjaxSetting AjaxControlID="ExportAllButton">
                    <UpdatedControls>
                        <telerik:AjaxUpdatedControl ControlID="RadGrid1" />
                    </UpdatedControls>
                </telerik:AjaxSetting>
                <telerik:AjaxSetting AjaxControlID="SearchButton">
                    <UpdatedControls>
                        <telerik:AjaxUpdatedControl ControlID="MainPanel" />
                    </UpdatedControls>
                </telerik:AjaxSetting>
            </AjaxSettings>
        </telerik:RadAjaxManager>

        <div id="outerPageContainer" class="outerPageContainer">
            <telerik:RadAjaxPanel ID="MainPanel" runat="server" CssClass="mainPanel" Width="100%" Height="100%">
                <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
                    <div id="paddingContainer" class="paddingContainer">
                        <div class="title">
                            <asp:Image runat="server" ID="Image2" ImageUrl="~/images/black-auditing-16.png" ImageAlign="Baseline" />

                            Auditing

                            &nbsp;

								<asp:RadioButtonList ID="Platform" Style="float: left;" onclick="UpdateAuditActivityList();" runat="server" RepeatDirection="Horizontal" AutoPostBack="False">
                                    <asp:ListItem Value="All Platforms" Text="All" Selected="True" />
                                    <asp:ListItem Value="0" Text="Web" />
                                    <asp:ListItem Value="1" Text="Mobile" />
                                    <asp:ListItem Value="2" Text="API" />
                                    <asp:ListItem Value="3" Text="Windows Service" />
                                    <asp:ListItem Value="4" Text="Browser Extension" />
                                </asp:RadioButtonList>

                                    <div style="float: left; padding-top: 4px; padding-left: 70px;"><strong>Instance:</strong></div>
                                    <asp:RadioButtonList ID="Instance" Style="float: left;" runat="server" RepeatDirection="Horizontal" AutoPostBack="False">
                                        <asp:ListItem Value="0" Text="Both" Selected="True" />
                                        <asp:ListItem Value="1" Text="Primary" />
                                        <asp:ListItem Value="2" Text="High Availability (Passive Node)" />
                                    </asp:RadioButtonList>

                            &nbsp;&nbsp;
									<asp:TextBox runat="server" ID="MaximumRecords" Width="55px" MaxLength="50" Text="5000" />&nbsp;<asp:ImageButton runat="server" ID="Img1" src="/images/black-information-16.png" ToolTip="Specify 0 to return all records." Style="width: 16px; height: 16px; border-style: none; margin-bottom: -2px;" />
                            &nbsp;&nbsp;<label>
                                <strong>Password List:
									<telerik:RadComboBox ID="PasswordListComboBox"
                                        runat="server"
                                        CausesValidation="false"
                                        Filter="Contains"
                                        Width="270px"
                                        MaxHeight="300px"
                                        DropDownWidth="593px"
                                        Skin="Metro"
                                        NoWrap="True"
                                        AutoPostBack="False"
                                        AllowCustomText="false"
                                        MarkFirstMatch="false"
                                        EmptyMessage="All Password Lists"
                                        OnClientSelectedIndexChanged="UpdateAuditActivityList"
                                        DataTextField="PasswordList"
                                        DataValueField="PasswordListID">
                                    </telerik:RadComboBox>
                                </strong>
                            </label>

                            &nbsp;&nbsp;<label><strong>Activity Type:
									<telerik:RadComboBox ID="ActivityTypeComboBox"
                                        runat="server"
                                        CausesValidation="false"
                                        Filter="Contains"
                                        Width="250px"
                                        MaxHeight="300px"
                                        DropDownWidth="340px"
                                        Skin="Metro"
                                        AutoPostBack="False"
                                        EmptyMessage="- Select Activity Type -"
                                        AllowCustomText="false"
                                        MarkFirstMatch="false">
                                        <Items>
                                            <telerik:RadComboBoxItem PLActivity="0" Text="All Activities" Value="All Activities" Selected="True" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Access Granted" Value="Access Granted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Access Removed" Value="Access Removed" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Access to Password Approved" Value="Access to Password Approved" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Access to Password Denied" Value="Access to Password Denied" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Access to Password Requested" Value="Access to Password Requested" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Access to Password List Approved" Value="Access to Password List Approved" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Access to Password List Denied " Value="Access to Password List Denied" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Access to Password List Requested" Value="Access to Password List Requested" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Access Updated" Value="Access Updated" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="All Passwords Exported" Value="All Passwords Exported" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Audit Records Purged" Value="Audit Records Purged" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Discovery Job Added" Value="Discovery Job Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Discovery Job Completed" Value="Discovery Job Completed" Platform="3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Discovery Job Deleted" Value="Discovery Job Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Discovery Job Updated" Value="Discovery Job Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Discovery Job Permissions Added" Value="Discovery Job Permissions Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Discovery Job Permissions Removed" Value="Discovery Job Permissions Removed" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Document Deleted" Value="Document Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Document Updated" Value="Document Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Document Uploaded" Value="Document Uploaded" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Document Viewed" Value="Document Viewed" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Email Sent" Value="Email Sent" Platform="3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Email Template Enabled" Value="Email Template Enabled" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Email Template Disabled" Value="Email Template Disabled" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Email Template Updated" Value="Email Template Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Emergency Access Event" Value="Emergency Access Event" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Encryption Key Rotation" Value="Encryption Key Rotation" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Encryption Keys Exported" Value="Encryption Keys Exported" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Failed API Call" Value="Failed API Call" Platform="2" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Handshake Approval Requested" Value="Handshake Approval Requested" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Host Added" Value="Host Added" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Host Deleted" Value="Host Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Host Updated" Value="Host Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Login Attempt Failed" Value="Login Attempt Failed" Platform="0,1,4" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Login Attempt Succeeded" Value="Login Attempt Succeeded" Platform="0,1,4" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Added" Value="Password Added" Platform="0,2,4" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Checked In" Value="Password Checked In" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Checked Out" Value="Password Checked Out" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Copied Between Password Lists" Value="Password Copied Between Password Lists" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Copied to Clipboard" Value="Password Copied to Clipboard" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Deleted" Value="Password Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password History Exported" Value="Password History Exported" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password History Retrieved" Value="Password History Retrieved" Platform="2" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password List Added" Value="Password List Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password List Authentication" Value="Password List Authentication" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password List Deleted" Value="Password List Deleted" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password List Retrieved" Value="Password List Retrieved" Platform="2" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password List Updated" Value="Password List Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Moved" Value="Password Moved" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Navigation Tree Updated" Value="Password Navigation Tree Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Restored" Value="Password Restored" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Retrieved" Value="Password Retrieved" Platform="2,4" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Screen Opened" Value="Password Screen Opened" Platform="0,1" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Reset Added to Queue" Value="Password Reset Added to Queue" Platform="0,2,3" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Reset Failed" Value="Password Reset Failed" Platform="0,2,3" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Reset Removed from Queue" Value="Password Reset Removed from Queue" Platform="0,2,3" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Reset Successful" Value="Password Reset Successful" Platform="0,2,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Reset Script Added" Value="Password Reset Script Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Reset Script Deleted" Value="Password Reset Script Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Reset Script Updated" Value="Password Reset Script Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Reset Task Added" Value="Password Reset Task Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Reset Task Deleted" Value="Password Reset Task Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Reset Task Updated" Value="Password Reset Task Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Updated" Value="Password Updated" Platform="0,2,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Validation Failed" Value="Password Validation Failed" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Validation Script Added" Value="Password Validation Script Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Validation Script Deleted" Value="Password Validation Script Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Validation Script Updated" Value="Password Validation Script Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Password Validation Successful" Value="Password Validation Successful" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Password Viewed" Value="Password Viewed" Platform="0,1" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="Passwords Exported" Value="Passwords Exported" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Privileged Account Credentials Added" Value="Privileged Account Credentials Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Privileged Account Credentials Deleted" Value="Privileged Account Credentials Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Privileged Account Credentials Permissions Added" Value="Privileged Account Credentials Permissions Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Privileged Account Credentials Permissions Removed" Value="Privileged Account Credentials Permissions Removed" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Privileged Account Credentials Permissions Updated" Value="Privileged Account Credentials Permissions Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Privileged Account Credentials Updated" Value="Privileged Account Credentials Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Privileged Account Credentials Viewed" Value="Privileged Account Credentials Viewed" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Remote Session Connection" Value="Remote Session Connection" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Remote Session Credential Added" Value="Remote Session Credential Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Remote Session Credential Deleted" Value="Remote Session Credential Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Remote Session Credential Permissions Added" Value="Remote Session Credential Permissions Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Remote Session Credential Permissions Removed" Value="Remote Session Credential Permissions Removed" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Remote Session Credential Permissions Updated" Value="Remote Session Credential Permissions Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Remote Session Credential Updated" Value="Remote Session Credential Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Reporting" Value="Reporting" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Restricted Feature Changed" Value="Restricted Feature Changed" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Security Administrator Added" Value="Security Administrator Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Security Administrator Removed" Value="Security Administrator Removed" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Security Administrator Role Updated" Value="Security Administrator Role Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Security Group Added" Value="Security Group Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Security Group Updated" Value="Security Group Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Security Group Deleted" Value="Security Group Deleted" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Self Destruct Message Read" Value="Self Destruct Message Read" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Self Destruct Message Sent" Value="Self Destruct Message Sent" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Session Recording Deleted" Value="Security Recording Deleted" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Template Access Granted" Value="Template Access Granted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Template Access Removed" Value="Template Access Removed" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Template Access Updated" Value="Template Access Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Template Added" Value="Template Added" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Template Deleted" Value="Template Deleted" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="Template Updated" Value="Template Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="User Account Added" Value="User Account Added" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="User Account Added to Security Group" Value="User Account Added to Security Group" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="User Account Disabled" Value="User Account Disabled" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="User Account Enabled" Value="User Account Enabled" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="User Account Updated" Value="User Account Updated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="User Account Deleted" Value="User Account Deleted" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="User Accounts Exported" Value="User Accounts Exported" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="User Identity Impersonated" Value="User Identity Impersonated" Platform="0" />
                                            <telerik:RadComboBoxItem PLActivity="0" Text="User Removed From Security Group" Value="User Removed From Security Group" Platform="0,3" />
                                            <telerik:RadComboBoxItem PLActivity="1" Text="UserName Copied to Clipboard" Value="UserName Copied to Clipboard" Platform="0" />
                                        </Items>
                                    </telerik:RadComboBox>
                                </strong>
                            </label>

                            &nbsp;&nbsp;<label><strong>Site:
									<telerik:RadComboBox ID="Sites"
                                        runat="server"
                                        CausesValidation="false"
                                        Filter="Contains"
                                        Width="150px"
                                        MaxHeight="300px"
                                        DropDownWidth="334px"
                                        Skin="Metro"
                                        NoWrap="True"
                                        AutoPostBack="true"
                                        AllowCustomText="false"
                                        MarkFirstMatch="false">
                                    </telerik:RadComboBox>
                                </strong>
                            </label>

                            &nbsp;&nbsp;<label><strong>From:
									<telerik:RadDatePicker Width="110px" ID="BeginDatePicker" Skin="Metro" runat="server">
                                        <DateInput ID="BeginDateInput" runat="server"></DateInput>
                                    </telerik:RadDatePicker>
                                </strong>

                            </label>

                            <label><strong>To:
									<telerik:RadDatePicker Width="110px" ID="EndDatePicker" Skin="Metro" runat="server">
                                        <DateInput ID="EndDateInput" runat="server"></DateInput>
                                    </telerik:RadDatePicker>
                                </strong>

                            </label>

                            <asp:LinkButton runat="server" ID="SearchButton" CssClass="stLink2">Search</asp:LinkButton>
                        </div>

                        <telerik:RadGrid
                            ID="RadGrid1"
                            runat="server"
                            AllowPaging="True"
                            AllowSorting="True"
                            ShowStatusBar="True"
                            Skin="Metro"
                            AutoGenerateColumns="false"
                            AllowFilteringByColumn="true"
                            AllowColumnResize="True"
                            PageSize="15"
                            EnableLinqExpressions="false">
                            <MasterTableView DataKeyNames="AuditDate" ClientDataKeyNames="AuditDate" PagerStyle-Mode="Advanced">
                                <Columns>
                                    <telerik:GridDateTimeColumn DataField="AuditDate" HeaderText="Date"
                                        SortExpression="AuditDate" UniqueName="AuditDate"
                                        DataType="System.DateTime" ItemStyle-Width="175px" HeaderStyle-Width="175px"
                                        FilterControlWidth="140" AutoPostBackOnFilter="true"
                                        CurrentFilterFunction="Contains">
                                    </telerik:GridDateTimeColumn>

                                    <telerik:GridTemplateColumn
                                        DataField="Platform"
                                        UniqueName="Platform"
                                        SortExpression="Platform"
                                        HeaderText="Platform"
                                        DataType="System.String"
                                        AutoPostBackOnFilter="true"
                                        CurrentFilterFunction="Contains">
                                        <ItemTemplate><%#Convert.ToString(System.Web.HttpUtility.HtmlEncode(Eval("Platform").ToString()))%></ItemTemplate>
                                    </telerik:GridTemplateColumn>

                                    <telerik:GridTemplateColumn
                                        DataField="UserID"
                                        UniqueName="UserID"
                                        SortExpression="UserID"
                                        HeaderText="UserID"
                                        DataType="System.String"
                                        AutoPostBackOnFilter="true"
                                        CurrentFilterFunction="Contains">
                                        <ItemTemplate><%#Convert.ToString(System.Web.HttpUtility.HtmlEncode(Eval("UserID").ToString()))%></ItemTemplate>
                                    </telerik:GridTemplateColumn>
                                    <telerik:GridTemplateColumn
                                        DataField="FirstName"
                                        UniqueName="FirstName"
                                        SortExpression="FirstName"
                                        HeaderText="First Name"
                                        DataType="System.String"
                                        AutoPostBackOnFilter="true"
                                        CurrentFilterFunction="Contains">
                                        <ItemTemplate><%#Convert.ToString(System.Web.HttpUtility.HtmlEncode(Eval("FirstName").ToString()))%></ItemTemplate>
                                    </telerik:GridTemplateColumn>
                                    <telerik:GridTemplateColumn
                                        DataField="Surname"
                                        UniqueName="Surname"
                                        SortExpression="Surname"
                                        HeaderText="Surname"
                                        DataType="System.String"
                                        AutoPostBackOnFilter="true"
                                        CurrentFilterFunction="Contains">
                                        <ItemTemplate><%#Convert.ToString(System.Web.HttpUtility.HtmlEncode(Eval("Surname").ToString()))%></ItemTemplate>
                                    </telerik:GridTemplateColumn>
                                    <telerik:GridTemplateColumn
                                        DataField="IPAddress"
                                        UniqueName="IPAddress"
                                        SortExpression="IPAddress"
                                        HeaderText="IP Address"
                                        DataType="System.String"
                                        AutoPostBackOnFilter="true"
                                        CurrentFilterFunction="Contains">
                                        <ItemTemplate><%#Convert.ToString(System.Web.HttpUtility.HtmlEncode(Eval("IPAddress").ToString()))%></ItemTemplate>
                                    </telerik:GridTemplateColumn>

                                    <telerik:GridTemplateColumn
                                        DataField="HAInstance"
                                        UniqueName="HAInstance"
                                        SortExpression="HAInstance"
                                        HeaderText="HA Instance"
                                        DataType="System.Boolean"
                                        AllowFiltering="false"
                                        Reorderable="false"
                                        HeaderStyle-HorizontalAlign="Center"
                                        ItemStyle-HorizontalAlign="Center"
                                        HeaderStyle-Width="100px">
                                        <ItemTemplate>
                                            <asp:Image ID="HAInstanceImage" runat="server" BorderWidth="0" ImageUrl='<%#Convert.ToString(IIf(DataBinder.Eval(Container.DataItem, "HAInstance").ToString() = "True", "/images/yes.png", "~/images/spacer.gif")) %>' Style="vertical-align: middle;" />
                                        </ItemTemplate>
                                    </telerik:GridTemplateColumn>

                                    <telerik:GridTemplateColumn
                                        DataField="Activity"
                                        UniqueName="Activity"
                                        SortExpression="Activity"
                                        HeaderText="Activity"
                                        DataType="System.String"
                                        AutoPostBackOnFilter="true"
                                        CurrentFilterFunction="Contains">
                                        <ItemTemplate><%#Convert.ToString(System.Web.HttpUtility.HtmlEncode(Eval("Activity").ToString()))%></ItemTemplate>
                                    </telerik:GridTemplateColumn>

                                    <telerik:GridTemplateColumn
                                        DataField="TreePath"
                                        UniqueName="TreePath"
                                        SortExpression="TreePath"
                                        HeaderText="Tree Path"
                                        DataType="System.String"
                                        AutoPostBackOnFilter="true"
                                        CurrentFilterFunction="Contains">
                                        <ItemTemplate><%#Convert.ToString(System.Web.HttpUtility.HtmlEncode(Eval("TreePath").ToString()))%></ItemTemplate>
                                    </telerik:GridTemplateColumn>

                                    <telerik:GridTemplateColumn
                                        DataField="Description"
                                        UniqueName="Description"
                                        SortExpression="Description"
                                        HeaderText="Description"
                                        DataType="System.String"
                                        AutoPostBackOnFilter="true"
                                        CurrentFilterFunction="Contains">
                                        <ItemTemplate>
                                            <div style="word-break: break-all;">
                                                <%#Convert.ToString(System.Web.HttpUtility.HtmlEncode(Eval("Description")))%>
                                            </div>
                                            <asp:LinkButton ID="ViewPasswordButtonFromAuditing" runat="server" CssClass="GridHyperlink" CommandName="ViewPasswordFromAuditing" CommandArgument='<%#Convert.ToString(String.Format("{0}¿{1}", Eval("PasswordID"), Eval("PasswordListID")))%>' Visible='<%# Convert.ToBoolean(IIf(DataBinder.Eval(Container.DataItem, "PasswordID").ToString() = "", "False", "True"))%>'>View Password</asp:LinkButton>
                                            <span id="LinkSpacer" runat="server" visible='<%# Convert.ToBoolean(IIf(DataBinder.Eval(Container.DataItem, "PasswordID").ToString() = "", "False", "True"))%>'>&nbsp;|&nbsp;</span>
                                            <asp:LinkButton ID="ViewHistoryButtonFromAuditing" runat="server" CssClass="GridHyperlink" CommandName="ViewHistoryFromAuditing" CommandArgument='<%#Convert.ToString(String.Format("{0}¿{1}", Eval("PasswordID"), Eval("PasswordListID")))%>' Visible='<%# Convert.ToBoolean(IIf(DataBinder.Eval(Container.DataItem, "PasswordID").ToString() = "", "False", "True"))%>'>View History</asp:LinkButton>
                                        </ItemTemplate>
                                    </telerik:GridTemplateColumn>
                                </Columns>
                            </MasterTableView>

                            <GroupingSettings CaseSensitive="false" />
                            <ClientSettings AllowColumnsReorder="true" ReorderColumnsOnClient="false" ColumnsReorderMethod="Reorder" EnableRowHoverStyle="true">
                                <Selecting AllowRowSelect="false" />
                                <Resizing AllowResizeToFit="true" AllowColumnResize="True" AllowRowResize="False" ResizeGridOnColumnResize="False" ClipCellContentOnResize="False" EnableRealTimeResize="False" />
                            </ClientSettings>


                            <FilterMenu Skin="Metro" EnableTheming="True">
                                <CollapseAnimation Duration="200" Type="OutQuint" />
                            </FilterMenu>
                        </telerik:RadGrid>

                        <div style="margin-top: 8px;">
                            <asp:linkbutton runat="server" ID="ExportButton" CssClass="stLink" CausesValidation="false" OnClientClick="return ShowReportLoading();">Export to Excel</asp:linkbutton>&nbsp;|&nbsp;
    <div id="PurgeAuditingDiv" runat="server" style="display: inline;">
        <telerik:RadComboBox ID="PurgeAuditing" runat="server"
            Skin="Metro"
            AutoPostBack="True"
            Width="180px"
            OnClientSelectedIndexChanging="purgeClicked">
            <Items>
                <telerik:RadComboBoxItem Text="Purge Audit Records..." Font-Italic="true" />
                <telerik:RadComboBoxItem Text="" IsSeparator="true" CssClass="BaseColor" Style="height: 10px !important;" />
                <telerik:RadComboBoxItem Text="Purge Records > 3 months" Value="1" />
                <telerik:RadComboBoxItem Text="Purge Records > 6 months" Value="2" />
                <telerik:RadComboBoxItem Text="Purge Records > 1 year" Value="3" />
                <telerik:RadComboBoxItem Text="Purge Records > 2 years" Value="4" />
                <telerik:RadComboBoxItem Text="Purge Records > 3 years" Value="5" />
                <telerik:RadComboBoxItem Text="Purge All Records" Value="0" />
            </Items>
        </telerik:RadComboBox>
    </div>
                            &nbsp;
    <div id="GridActions" runat="server" style="display: inline;">
        <telerik:RadComboBox ID="GridActionsComboBox" runat="server"
            Skin="Metro"
            AutoPostBack="True"
            Width="160px"
            OnClientSelectedIndexChanging="GridActionsIndexChanging">
            <Items>
                <telerik:RadComboBoxItem Text="Grid Layout Actions..." Font-Italic="true" />
                <telerik:RadComboBoxItem Text="Save Grid Layout" Value="Save" ImageUrl="/images/black-save-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 10 Records" Value="10" ImageUrl="/images/black-bars-10-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 20 Records" Value="20" ImageUrl="/images/black-bars-20-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 30 Records" Value="30" ImageUrl="/images/black-bars-30-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 40 Records" Value="40" ImageUrl="/images/black-bars-40-16.png" />
                <telerik:RadComboBoxItem Text="Reset to 50 Records" Value="50" ImageUrl="/images/black-bars-50-16.png" />
                <telerik:RadComboBoxItem Text="Reset to All Records" Value="0" ImageUrl="/images/black-bars-all-16.png" />
            </Items>
        </telerik:RadComboBox>
    </div>
                        </div>

                    </div>
                </div>
                <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel1" runat="server" Skin="Metro" Width="50px" Height="50px" EnableSkinTransparency="true" BackgroundTransparency="100" />
            </telerik:RadAjaxPanel>
        </div>


    </form>
</body>
</html>
