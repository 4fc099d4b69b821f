Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    Public Class admin_auditing_default_aspx
        Inherits Global.admin_auditing_default
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared initialized As Boolean
        Private Shared wrappedFileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/admin/auditing/Default.aspx"
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/admin/auditing/Default.aspx"
                dependencies(1) = "~/admin/auditing/default.aspx.vb"
                wrappedFileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree()
            AddWrappedFileDependencies(wrappedFileDependencies)
            Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return 1272513942
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

        Private Sub BuildControlTree()
            Me.ViewStateEncryptionMode = System.Web.UI.ViewStateEncryptionMode.Always
            InitializeCulture()
            Dim parser As IParserAccessor = Me
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        Private Function BuildHead() As HtmlHead
            Dim pageHead As New HtmlHead("head")
            Head1 = pageHead
            pageHead.ID = "Head1"
            Dim parser As IParserAccessor = pageHead
            parser.AddParsedSubObject(NewStyleSheetLink("~/App_Themes/stylesheet-8000.css"))
            parser.AddParsedSubObject(NewStyleSheetLink("~/App_Themes/Menu.Metro.css"))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <script type=""text/javascript"" src=""/App_JScript/jquery-1.9.1.min.js""></script>" & vbCrLf & "    <script type=""text/javascript"" src=""/App_JScript/cs_library-8136.min.js""></script>" & vbCrLf & "    "))
            parser.AddParsedSubObject(New HtmlTitle())
            litHead = New Literal()
            litHead.ID = "litHead"
            parser.AddParsedSubObject(litHead)
            Dim skinBlock As New RadCodeBlock()
            skinBlock.SetRenderMethodDelegate(AddressOf RenderSkinBlock)
            parser.AddParsedSubObject(skinBlock)
            RadCodeBlock1 = New RadCodeBlock()
            RadCodeBlock1.ID = "RadCodeBlock1"
            RadCodeBlock1.SetRenderMethodDelegate(AddressOf RenderRadCodeBlock1)
            parser.AddParsedSubObject(RadCodeBlock1)
            Return pageHead
        End Function

        Private Function NewStyleSheetLink(href As String) As HtmlLink
            Dim link As New HtmlLink()
            link.Href = href
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        Private Sub RenderSkinBlock(writer As HtmlTextWriter, container As Control)
            writer.WriteLine()
            writer.WriteLine("        <style type=""text/css"">")
            writer.Write("            .rgActionsSprite { background-image: url('")
            writer.Write(Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png"))
            writer.WriteLine("'); }")
            writer.WriteLine("        </style>")
        End Sub

        Private Sub RenderRadCodeBlock1(writer As HtmlTextWriter, container As Control)
            writer.WriteLine()
            writer.WriteLine("        <script type=""text/javascript"">")
            writer.WriteLine("            function ToggleRowExpand(rowID) {")
            writer.WriteLine("                var row = document.getElementById(rowID);")
            writer.WriteLine("                var img = document.getElementById('img' + rowID);")
            writer.WriteLine()
            writer.WriteLine("                if (row.style.display == ""none"") {")
            writer.WriteLine("                    $(row).show();")
            writer.WriteLine("                    img.src = '/images/black-collapse.png';")
            writer.WriteLine("                }")
            writer.WriteLine("                else {")
            writer.WriteLine("                    $(row).hide();")
            writer.WriteLine("                    img.src = '/images/black-expand.png';")
            writer.WriteLine("                }")
            writer.WriteLine("            }")
            writer.WriteLine()
            writer.WriteLine("            function RowMouseOver(el) {")
            writer.WriteLine("                PreviousStyle = new Object();")
            writer.WriteLine("                PreviousStyle.backgroundColor = el.style.backgroundColor;")
            writer.WriteLine("                PreviousStyle.color = el.style.color;")
            writer.WriteLine()
            writer.WriteLine("                el.style.backgroundColor = ""#8db6cd"";")
            writer.WriteLine("                el.style.color = ""#fff"";")
            writer.WriteLine("            }")
            writer.WriteLine()
            writer.WriteLine("            function RowMouseOut(el) {")
            writer.WriteLine("                el.style.backgroundColor = PreviousStyle.backgroundColor;")
            writer.WriteLine("                el.style.color = PreviousStyle.color;")
            writer.WriteLine("            }")
            writer.WriteLine()
            writer.WriteLine("            function UpdateAuditActivityList() {")
            writer.WriteLine()
            writer.WriteLine("                var platformSelectedItem = $(""#Platform input:checked"").val();")
            writer.WriteLine()
            writer.WriteLine("                var screenWidth = $(window).width();")
            writer.WriteLine("                if (screenWidth >= 767) {")
            writer.WriteLine()
            writer.Write("                    var passwordListComboBox = $find(""")
            writer.Write(PasswordListComboBox.ClientID)
            writer.WriteLine(""");")
            writer.WriteLine("                    var passwordListSelectedItem = passwordListComboBox.get_selectedItem();")
            writer.WriteLine("                    var selectedPasswordList = passwordListSelectedItem.get_value();")
            writer.WriteLine("                }")
            writer.WriteLine("                else { selectedPasswordList = 0 }")
            writer.WriteLine("                if (selectedPasswordList != 0) {")
            writer.WriteLine("                    platformSelectedItem = -1")
            writer.WriteLine("                }")
            writer.Write("                var activityTypeComboBox = $find(""")
            writer.Write(ActivityTypeComboBox.ClientID)
            writer.WriteLine(""");")
            writer.WriteLine("                activityTypeComboBox.requestItems(selectedPasswordList + ""_1_"" + platformSelectedItem, false);")
            writer.WriteLine("            }")
            writer.WriteLine()
            writer.WriteLine("            function Export() {")
            writer.WriteLine("                $(""#ExportButton"").click();")
            writer.WriteLine("            }")
            writer.WriteLine()
            writer.WriteLine("        </script>")
            writer.WriteLine()
            writer.WriteLine("        <style type=""text/css"">")
            writer.WriteLine("            html,")
            writer.WriteLine("            body,")
            writer.WriteLine("            form {")
            writer.WriteLine("                overflow: auto;")
            writer.WriteLine("                height: auto;")
            writer.WriteLine("                min-height: 100%;")
            writer.WriteLine("            }")
            writer.WriteLine("        </style>")
        End Sub

        Private Function BuildForm() As HtmlForm
            Dim pageForm As New HtmlForm()
            form1 = pageForm
            pageForm.ID = "form1"
            Dim parser As IParserAccessor = pageForm
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            RadScriptManager1 = New RadScriptManager()
            RadScriptManager1.ID = "RadScriptManager1"
            RadScriptManager1.AsyncPostBackTimeout = 3600
            parser.AddParsedSubObject(RadScriptManager1)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            RadAjaxManager1 = New RadAjaxManager()
            With RadAjaxManager1
                .ApplyStyleSheetSkin(Me)
                .ID = "RadAjaxManager1"
                CType(RadAjaxManager1, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
                .ClientEvents.OnRequestStart = "onRequestStart"
                .AjaxSettings.Add(NewAjaxSetting("RadGrid1", "RadGrid1"))
                .AjaxSettings.Add(NewAjaxSetting("ExportButton", "RadGrid1"))
                .AjaxSettings.Add(NewAjaxSetting("ExportAllButton", "RadGrid1"))
                .AjaxSettings.Add(NewAjaxSetting("SearchButton", "MainPanel"))
            End With
            parser.AddParsedSubObject(RadAjaxManager1)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "        <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "            "))
            parser.AddParsedSubObject(BuildMainPanel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & vbCrLf & vbCrLf & "    "))
            Return pageForm
        End Function

        Private Function NewAjaxSetting(ajaxControlId As String, updatedControlId As String) As AjaxSetting
            Dim setting As New AjaxSetting()
            setting.AjaxControlID = ajaxControlId
            Dim updated As New AjaxUpdatedControl()
            updated.ControlID = updatedControlId
            setting.UpdatedControls.Add(updated)
            Return setting
        End Function

        Private Function BuildMainPanel() As RadAjaxPanel
            MainPanel = New RadAjaxPanel()
            With MainPanel
                .ApplyStyleSheetSkin(Me)
                .ID = "MainPanel"
                .Width = Unit.Percentage(100)
                .Height = Unit.Percentage(100)
                .CssClass = "mainPanel"
            End With
            Dim parser As IParserAccessor = MainPanel
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf & "                    <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "                        <div class=""title"">" & vbCrLf & "                            "))

            Image2 = New WebControls.Image()
            With Image2
                .ApplyStyleSheetSkin(Me)
                .ID = "Image2"
                .ImageUrl = "~/images/black-auditing-16.png"
                .ImageAlign = WebControls.ImageAlign.Baseline
            End With
            parser.AddParsedSubObject(Image2)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "                            Auditing" & vbCrLf & vbCrLf & "                            &nbsp;" & vbCrLf & vbCrLf & "                                "))

            parser.AddParsedSubObject(BuildPlatform())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "                                    <div style=""float: left; padding-top: 4px; padding-left: 70px;""><strong>Instance:</strong></div>" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(BuildInstance())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "                            &nbsp;&nbsp;" & vbCrLf & "                                    "))

            MaximumRecords = New TextBox()
            With MaximumRecords
                .ApplyStyleSheetSkin(Me)
                .ID = "MaximumRecords"
                .Width = Unit.Pixel(55)
                .MaxLength = 50
                .Text = "5000"
            End With
            parser.AddParsedSubObject(MaximumRecords)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;"))

            Img1 = New ImageButton()
            With Img1
                .ApplyStyleSheetSkin(Me)
                .ID = "Img1"
                CType(Img1, IAttributeAccessor).SetAttribute("src", "/images/black-information-16.png")
                .ToolTip = "Specify 0 to return all records."
                CType(Img1, IAttributeAccessor).SetAttribute("Style", "width: 16px; height: 16px; border-style: none; margin-bottom: -2px;")
            End With
            parser.AddParsedSubObject(Img1)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            &nbsp;&nbsp;<label>" & vbCrLf & "                                <strong>Password List:" & vbCrLf & "                                    "))

            PasswordListComboBox = New RadComboBox()
            With PasswordListComboBox
                .ApplyStyleSheetSkin(Me)
                .ID = "PasswordListComboBox"
                .Skin = "Metro"
                .Width = Unit.Pixel(270)
                .AutoPostBack = False
                .MaxHeight = Unit.Pixel(300)
                .CausesValidation = False
                .DropDownWidth = Unit.Pixel(593)
                .NoWrap = True
                .Filter = RadComboBoxFilter.Contains
                .AllowCustomText = False
                .MarkFirstMatch = False
                .EmptyMessage = "All Password Lists"
                .OnClientSelectedIndexChanged = "UpdateAuditActivityList"
                .DataTextField = "PasswordList"
                .DataValueField = "PasswordListID"
            End With
            parser.AddParsedSubObject(PasswordListComboBox)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </strong>" & vbCrLf & "                            </label>" & vbCrLf & vbCrLf & "                            &nbsp;&nbsp;<label><strong>Activity Type:" & vbCrLf & "                                    "))

            parser.AddParsedSubObject(BuildActivityTypeComboBox())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </strong>" & vbCrLf & "                            </label>" & vbCrLf & vbCrLf & "                            &nbsp;&nbsp;<label><strong>Site:" & vbCrLf & "                                    "))

            Sites = New RadComboBox()
            With Sites
                .ApplyStyleSheetSkin(Me)
                .ID = "Sites"
                .Skin = "Metro"
                .Width = Unit.Pixel(150)
                .MaxHeight = Unit.Pixel(300)
                .DropDownWidth = Unit.Pixel(334)
                .NoWrap = True
                .AutoPostBack = True
                .CausesValidation = False
                .Filter = RadComboBoxFilter.Contains
                .AllowCustomText = False
                .MarkFirstMatch = False
            End With
            parser.AddParsedSubObject(Sites)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </strong>" & vbCrLf & "                            </label>" & vbCrLf & vbCrLf & "                            &nbsp;&nbsp;<label><strong>From:" & vbCrLf & "                                    "))

            BeginDatePicker = New RadDatePicker()
            With BeginDatePicker
                .ApplyStyleSheetSkin(Me)
                .ID = "BeginDatePicker"
                .Width = Unit.Pixel(110)
                .Skin = "Metro"
                .DateInput.ID = "BeginDateInput"
            End With
            parser.AddParsedSubObject(BeginDatePicker)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </strong>" & vbCrLf & vbCrLf & "                            </label>" & vbCrLf & vbCrLf & "                            <label><strong>To:" & vbCrLf & "                                    "))

            EndDatePicker = New RadDatePicker()
            With EndDatePicker
                .ApplyStyleSheetSkin(Me)
                .ID = "EndDatePicker"
                .Width = Unit.Pixel(110)
                .Skin = "Metro"
                .DateInput.ID = "EndDateInput"
            End With
            parser.AddParsedSubObject(EndDatePicker)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </strong>" & vbCrLf & vbCrLf & "                            </label>" & vbCrLf & vbCrLf & "                            "))

            SearchButton = New LinkButton()
            With SearchButton
                .ApplyStyleSheetSkin(Me)
                .ID = "SearchButton"
                .CssClass = "stLink2"
                .Text = "Search"
            End With
            parser.AddParsedSubObject(SearchButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & vbCrLf & "                        "))

            parser.AddParsedSubObject(BuildRadGrid1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        <div style=""margin-top: 8px;"">" & vbCrLf & "                            "))

            ExportButton = New LinkButton()
            With ExportButton
                .ApplyStyleSheetSkin(Me)
                .ID = "ExportButton"
                .CssClass = "stLink"
                .CausesValidation = False
                .OnClientClick = "return ShowReportLoading();"
                .Text = "Export to Excel"
            End With
            parser.AddParsedSubObject(ExportButton)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "    "))

            parser.AddParsedSubObject(BuildPurgeAuditingDiv())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            &nbsp;" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildGridActions())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "                "))

            RadAjaxLoadingPanel1 = New RadAjaxLoadingPanel()
            With RadAjaxLoadingPanel1
                .ApplyStyleSheetSkin(Me)
                .ID = "RadAjaxLoadingPanel1"
                .Width = Unit.Pixel(50)
                .Height = Unit.Pixel(50)
                .Skin = "Metro"
                .EnableSkinTransparency = True
                .BackgroundTransparency = 100
            End With
            parser.AddParsedSubObject(RadAjaxLoadingPanel1)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return MainPanel
        End Function

        Private Function BuildPlatform() As RadioButtonList
            Platform = New RadioButtonList()
            With Platform
                .ApplyStyleSheetSkin(Me)
                .ID = "Platform"
                .RepeatDirection = WebControls.RepeatDirection.Horizontal
                .AutoPostBack = False
                CType(Platform, IAttributeAccessor).SetAttribute("onclick", "UpdateAuditActivityList();")
                CType(Platform, IAttributeAccessor).SetAttribute("Style", "float: left;")
                Dim allPlatforms As New WebControls.ListItem("All", "All Platforms")
                allPlatforms.Selected = True
                .Items.Add(allPlatforms)
                .Items.Add(New WebControls.ListItem("Web", "0"))
                .Items.Add(New WebControls.ListItem("Mobile", "1"))
                .Items.Add(New WebControls.ListItem("API", "2"))
                .Items.Add(New WebControls.ListItem("Windows Service", "3"))
                .Items.Add(New WebControls.ListItem("Browser Extension", "4"))
            End With
            Return Platform
        End Function

        Private Function BuildInstance() As RadioButtonList
            Instance = New RadioButtonList()
            With Instance
                .ApplyStyleSheetSkin(Me)
                .ID = "Instance"
                .RepeatDirection = WebControls.RepeatDirection.Horizontal
                .AutoPostBack = False
                CType(Instance, IAttributeAccessor).SetAttribute("Style", "float: left;")
                Dim both As New WebControls.ListItem("Both", "0")
                both.Selected = True
                .Items.Add(both)
                .Items.Add(New WebControls.ListItem("Primary", "1"))
                .Items.Add(New WebControls.ListItem("High Availability (Passive Node)", "2"))
            End With
            Return Instance
        End Function

        Private Function BuildActivityTypeComboBox() As RadComboBox
            ActivityTypeComboBox = New RadComboBox()
            With ActivityTypeComboBox
                .ApplyStyleSheetSkin(Me)
                .ID = "ActivityTypeComboBox"
                .Skin = "Metro"
                .Width = Unit.Pixel(250)
                .DropDownWidth = Unit.Pixel(340)
                .AutoPostBack = False
                .MaxHeight = Unit.Pixel(300)
                .CausesValidation = False
                .EmptyMessage = "- Select Activity Type -"
                .Filter = RadComboBoxFilter.Contains
                .AllowCustomText = False
                .MarkFirstMatch = False
            End With

            Dim items As RadComboBoxItemCollection = ActivityTypeComboBox.Items
            Dim allActivities As RadComboBoxItem = NewActivityItem("All Activities", "All Activities", Nothing, "0")
            allActivities.Selected = True
            items.Add(allActivities)
            items.Add(NewActivityItem("Access Granted", "Access Granted", "0", "1"))
            items.Add(NewActivityItem("Access Removed", "Access Removed", "0,3", "1"))
            items.Add(NewActivityItem("Access to Password Approved", "Access to Password Approved", "0", "1"))
            items.Add(NewActivityItem("Access to Password Denied", "Access to Password Denied", "0", "1"))
            items.Add(NewActivityItem("Access to Password Requested", "Access to Password Requested", "0", "1"))
            items.Add(NewActivityItem("Access to Password List Approved", "Access to Password List Approved", "0", "1"))
            items.Add(NewActivityItem("Access to Password List Denied ", "Access to Password List Denied", "0", "1"))
            items.Add(NewActivityItem("Access to Password List Requested", "Access to Password List Requested", "0", "1"))
            items.Add(NewActivityItem("Access Updated", "Access Updated", "0,3", "1"))
            items.Add(NewActivityItem("All Passwords Exported", "All Passwords Exported", "0", "0"))
            items.Add(NewActivityItem("Audit Records Purged", "Audit Records Purged", "0", "0"))
            items.Add(NewActivityItem("Discovery Job Added", "Discovery Job Added", "0", "0"))
            items.Add(NewActivityItem("Discovery Job Completed", "Discovery Job Completed", "3", "0"))
            items.Add(NewActivityItem("Discovery Job Deleted", "Discovery Job Deleted", "0", "0"))
            items.Add(NewActivityItem("Discovery Job Updated", "Discovery Job Updated", "0", "0"))
            items.Add(NewActivityItem("Discovery Job Permissions Added", "Discovery Job Permissions Added", "0", "0"))
            items.Add(NewActivityItem("Discovery Job Permissions Removed", "Discovery Job Permissions Removed", "0", "0"))
            items.Add(NewActivityItem("Document Deleted", "Document Deleted", "0", "1"))
            items.Add(NewActivityItem("Document Updated", "Document Updated", "0", "1"))
            items.Add(NewActivityItem("Document Uploaded", "Document Uploaded", "0", "1"))
            items.Add(NewActivityItem("Document Viewed", "Document Viewed", "0", "1"))
            items.Add(NewActivityItem("Email Sent", "Email Sent", "3", "0"))
            items.Add(NewActivityItem("Email Template Enabled", "Email Template Enabled", "0", "0"))
            items.Add(NewActivityItem("Email Template Disabled", "Email Template Disabled", "0", "0"))
            items.Add(NewActivityItem("Email Template Updated", "Email Template Updated", "0", "0"))
            items.Add(NewActivityItem("Emergency Access Event", "Emergency Access Event", "0", "0"))
            items.Add(NewActivityItem("Encryption Key Rotation", "Encryption Key Rotation", "0", "0"))
            items.Add(NewActivityItem("Encryption Keys Exported", "Encryption Keys Exported", "0", "0"))
            items.Add(NewActivityItem("Failed API Call", "Failed API Call", "2", "0"))
            items.Add(NewActivityItem("Handshake Approval Requested", "Handshake Approval Requested", "0", "1"))
            items.Add(NewActivityItem("Host Added", "Host Added", "0,3", "0"))
            items.Add(NewActivityItem("Host Deleted", "Host Deleted", "0", "0"))
            items.Add(NewActivityItem("Host Updated", "Host Updated", "0", "0"))
            items.Add(NewActivityItem("Login Attempt Failed", "Login Attempt Failed", "0,1,4", "0"))
            items.Add(NewActivityItem("Login Attempt Succeeded", "Login Attempt Succeeded", "0,1,4", "0"))
            items.Add(NewActivityItem("Password Added", "Password Added", "0,2,4", "1"))
            items.Add(NewActivityItem("Password Checked In", "Password Checked In", "0,3", "1"))
            items.Add(NewActivityItem("Password Checked Out", "Password Checked Out", "0", "1"))
            items.Add(NewActivityItem("Password Copied Between Password Lists", "Password Copied Between Password Lists", "0", "1"))
            items.Add(NewActivityItem("Password Copied to Clipboard", "Password Copied to Clipboard", "0", "1"))
            items.Add(NewActivityItem("Password Deleted", "Password Deleted", "0", "1"))
            items.Add(NewActivityItem("Password History Exported", "Password History Exported", "0", "1"))
            items.Add(NewActivityItem("Password History Retrieved", "Password History Retrieved", "2", "1"))
            items.Add(NewActivityItem("Password List Added", "Password List Added", "0", "1"))
            items.Add(NewActivityItem("Password List Authentication", "Password List Authentication", "0", "1"))
            items.Add(NewActivityItem("Password List Deleted", "Password List Deleted", "0,3", "0"))
            items.Add(NewActivityItem("Password List Retrieved", "Password List Retrieved", "2", "1"))
            items.Add(NewActivityItem("Password List Updated", "Password List Updated", "0", "1"))
            items.Add(NewActivityItem("Password Moved", "Password Moved", "0", "1"))
            items.Add(NewActivityItem("Password Navigation Tree Updated", "Password Navigation Tree Updated", "0", "1"))
            items.Add(NewActivityItem("Password Restored", "Password Restored", "0", "1"))
            items.Add(NewActivityItem("Password Retrieved", "Password Retrieved", "2,4", "1"))
            items.Add(NewActivityItem("Password Screen Opened", "Password Screen Opened", "0,1", "1"))
            items.Add(NewActivityItem("Password Reset Added to Queue", "Password Reset Added to Queue", "0,2,3", "1"))
            items.Add(NewActivityItem("Password Reset Failed", "Password Reset Failed", "0,2,3", "1"))
            items.Add(NewActivityItem("Password Reset Removed from Queue", "Password Reset Removed from Queue", "0,2,3", "1"))
            items.Add(NewActivityItem("Password Reset Successful", "Password Reset Successful", "0,2,3", "1"))
            items.Add(NewActivityItem("Password Reset Script Added", "Password Reset Script Added", "0", "0"))
            items.Add(NewActivityItem("Password Reset Script Deleted", "Password Reset Script Deleted", "0", "0"))
            items.Add(NewActivityItem("Password Reset Script Updated", "Password Reset Script Updated", "0", "0"))
            items.Add(NewActivityItem("Password Reset Task Added", "Password Reset Task Added", "0", "0"))
            items.Add(NewActivityItem("Password Reset Task Deleted", "Password Reset Task Deleted", "0", "0"))
            items.Add(NewActivityItem("Password Reset Task Updated", "Password Reset Task Updated", "0", "0"))
            items.Add(NewActivityItem("Password Updated", "Password Updated", "0,2,3", "1"))
            items.Add(NewActivityItem("Password Validation Failed", "Password Validation Failed", "0,3", "0"))
            items.Add(NewActivityItem("Password Validation Script Added", "Password Validation Script Added", "0", "0"))
            items.Add(NewActivityItem("Password Validation Script Deleted", "Password Validation Script Deleted", "0", "0"))
            items.Add(NewActivityItem("Password Validation Script Updated", "Password Validation Script Updated", "0", "0"))
            items.Add(NewActivityItem("Password Validation Successful", "Password Validation Successful", "0,3", "0"))
            items.Add(NewActivityItem("Password Viewed", "Password Viewed", "0,1", "1"))
            items.Add(NewActivityItem("Passwords Exported", "Passwords Exported", "0", "1"))
            items.Add(NewActivityItem("Privileged Account Credentials Added", "Privileged Account Credentials Added", "0", "0"))
            items.Add(NewActivityItem("Privileged Account Credentials Deleted", "Privileged Account Credentials Deleted", "0", "0"))
            items.Add(NewActivityItem("Privileged Account Credentials Permissions Added", "Privileged Account Credentials Permissions Added", "0", "0"))
            items.Add(NewActivityItem("Privileged Account Credentials Permissions Removed", "Privileged Account Credentials Permissions Removed", "0", "0"))
            items.Add(NewActivityItem("Privileged Account Credentials Permissions Updated", "Privileged Account Credentials Permissions Updated", "0", "0"))
            items.Add(NewActivityItem("Privileged Account Credentials Updated", "Privileged Account Credentials Updated", "0", "0"))
            items.Add(NewActivityItem("Privileged Account Credentials Viewed", "Privileged Account Credentials Viewed", "0", "0"))
            items.Add(NewActivityItem("Remote Session Connection", "Remote Session Connection", "0", "0"))
            items.Add(NewActivityItem("Remote Session Credential Added", "Remote Session Credential Added", "0", "0"))
            items.Add(NewActivityItem("Remote Session Credential Deleted", "Remote Session Credential Deleted", "0", "0"))
            items.Add(NewActivityItem("Remote Session Credential Permissions Added", "Remote Session Credential Permissions Added", "0", "0"))
            items.Add(NewActivityItem("Remote Session Credential Permissions Removed", "Remote Session Credential Permissions Removed", "0", "0"))
            items.Add(NewActivityItem("Remote Session Credential Permissions Updated", "Remote Session Credential Permissions Updated", "0", "0"))
            items.Add(NewActivityItem("Remote Session Credential Updated", "Remote Session Credential Updated", "0", "0"))
            items.Add(NewActivityItem("Reporting", "Reporting", "0", "0"))
            items.Add(NewActivityItem("Restricted Feature Changed", "Restricted Feature Changed", "0", "0"))
            items.Add(NewActivityItem("Security Administrator Added", "Security Administrator Added", "0", "0"))
            items.Add(NewActivityItem("Security Administrator Removed", "Security Administrator Removed", "0", "0"))
            items.Add(NewActivityItem("Security Administrator Role Updated", "Security Administrator Role Updated", "0", "0"))
            items.Add(NewActivityItem("Security Group Added", "Security Group Added", "0", "0"))
            items.Add(NewActivityItem("Security Group Updated", "Security Group Updated", "0", "0"))
            items.Add(NewActivityItem("Security Group Deleted", "Security Group Deleted", "0,3", "0"))
            items.Add(NewActivityItem("Self Destruct Message Read", "Self Destruct Message Read", "0", "0"))
            items.Add(NewActivityItem("Self Destruct Message Sent", "Self Destruct Message Sent", "0", "0"))
            items.Add(NewActivityItem("Session Recording Deleted", "Security Recording Deleted", "0,3", "0"))
            items.Add(NewActivityItem("Template Access Granted", "Template Access Granted", "0", "0"))
            items.Add(NewActivityItem("Template Access Removed", "Template Access Removed", "0", "0"))
            items.Add(NewActivityItem("Template Access Updated", "Template Access Updated", "0", "0"))
            items.Add(NewActivityItem("Template Added", "Template Added", "0", "0"))
            items.Add(NewActivityItem("Template Deleted", "Template Deleted", "0", "0"))
            items.Add(NewActivityItem("Template Updated", "Template Updated", "0", "0"))
            items.Add(NewActivityItem("User Account Added", "User Account Added", "0,3", "0"))
            items.Add(NewActivityItem("User Account Added to Security Group", "User Account Added to Security Group", "0,3", "0"))
            items.Add(NewActivityItem("User Account Disabled", "User Account Disabled", "0,3", "0"))
            items.Add(NewActivityItem("User Account Enabled", "User Account Enabled", "0,3", "0"))
            items.Add(NewActivityItem("User Account Updated", "User Account Updated", "0", "0"))
            items.Add(NewActivityItem("User Account Deleted", "User Account Deleted", "0,3", "0"))
            items.Add(NewActivityItem("User Accounts Exported", "User Accounts Exported", "0", "0"))
            items.Add(NewActivityItem("User Identity Impersonated", "User Identity Impersonated", "0", "0"))
            items.Add(NewActivityItem("User Removed From Security Group", "User Removed From Security Group", "0,3", "0"))
            items.Add(NewActivityItem("UserName Copied to Clipboard", "UserName Copied to Clipboard", "0", "1"))
            Return ActivityTypeComboBox
        End Function

        Private Function NewActivityItem(text As String, value As String, platforms As String, plActivity As String) As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = text
            item.Value = value
            If platforms IsNot Nothing Then
                CType(item, IAttributeAccessor).SetAttribute("Platform", platforms)
            End If
            CType(item, IAttributeAccessor).SetAttribute("PLActivity", plActivity)
            Return item
        End Function

        Private Function NewComboItem(text As String, value As String, imageUrl As String) As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = text
            item.Value = value
            If imageUrl IsNot Nothing Then
                item.ImageUrl = imageUrl
            End If
            Return item
        End Function

        Private Function NewCaptionItem(text As String) As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = text
            item.Font.Italic = True
            Return item
        End Function

        Private Function BuildRadGrid1() As RadGrid
            RadGrid1 = New RadGrid()
            With RadGrid1
                .ApplyStyleSheetSkin(Me)
                .ID = "RadGrid1"
                .AllowPaging = True
                .AllowSorting = True
                .ShowStatusBar = True
                .Skin = "Metro"
                .AutoGenerateColumns = False
                .AllowFilteringByColumn = True
                CType(RadGrid1, IAttributeAccessor).SetAttribute("AllowColumnResize", "True")
                .PageSize = 15
                .EnableLinqExpressions = False

                Dim view As GridTableView = .MasterTableView
                view.DataKeyNames = New String() {"AuditDate"}
                view.ClientDataKeyNames = New String() {"AuditDate"}
                view.PagerStyle.Mode = GridPagerMode.Advanced
                view.Columns.Add(BuildAuditDateColumn())
                view.Columns.Add(NewEncodedTextColumn("Platform", "Platform"))
                view.Columns.Add(NewEncodedTextColumn("UserID", "UserID"))
                view.Columns.Add(NewEncodedTextColumn("FirstName", "First Name"))
                view.Columns.Add(NewEncodedTextColumn("Surname", "Surname"))
                view.Columns.Add(NewEncodedTextColumn("IPAddress", "IP Address"))
                view.Columns.Add(BuildHAInstanceColumn())
                view.Columns.Add(NewEncodedTextColumn("Activity", "Activity"))
                view.Columns.Add(NewEncodedTextColumn("TreePath", "Tree Path"))
                view.Columns.Add(BuildDescriptionColumn())

                .GroupingSettings.CaseSensitive = False

                .ClientSettings.AllowColumnsReorder = True
                .ClientSettings.ReorderColumnsOnClient = False
                .ClientSettings.ColumnsReorderMethod = GridClientSettings.GridColumnsReorderMethod.Reorder
                .ClientSettings.EnableRowHoverStyle = True
                .ClientSettings.Selecting.AllowRowSelect = False
                .ClientSettings.Resizing.AllowResizeToFit = True
                .ClientSettings.Resizing.AllowColumnResize = True
                .ClientSettings.Resizing.AllowRowResize = False
                .ClientSettings.Resizing.ResizeGridOnColumnResize = False
                .ClientSettings.Resizing.ClipCellContentOnResize = False
                .ClientSettings.Resizing.EnableRealTimeResize = False

                .FilterMenu.Skin = "Metro"
                .FilterMenu.EnableTheming = True
                .FilterMenu.CollapseAnimation.Type = AnimationType.OutQuint
                .FilterMenu.CollapseAnimation.Duration = 200
            End With
            Return RadGrid1
        End Function

        Private Function BuildAuditDateColumn() As GridDateTimeColumn
            Dim dateColumn As New GridDateTimeColumn()
            dateColumn.DataField = "AuditDate"
            dateColumn.HeaderText = "Date"
            dateColumn.SortExpression = "AuditDate"
            dateColumn.UniqueName = "AuditDate"
            dateColumn.DataType = GetType(DateTime)
            dateColumn.ItemStyle.Width = Unit.Pixel(175)
            dateColumn.HeaderStyle.Width = Unit.Pixel(175)
            dateColumn.FilterControlWidth = Unit.Pixel(140)
            dateColumn.AutoPostBackOnFilter = True
            dateColumn.CurrentFilterFunction = GridKnownFunction.Contains
            Return dateColumn
        End Function

        Private Function NewEncodedTextColumn(field As String, header As String) As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(
                Sub(container As Control)
                    Dim fieldLiteral As New DataBoundLiteralControl(1, 1)
                    fieldLiteral.TemplateControl = Me
                    AddHandler fieldLiteral.DataBinding,
                        Sub(sender As Object, e As EventArgs)
                            Dim target As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
                            target.SetDataBoundString(0, Convert.ToString(HttpUtility.HtmlEncode(Eval(field).ToString())))
                        End Sub
                    CType(container, IParserAccessor).AddParsedSubObject(fieldLiteral)
                End Sub, Nothing)
            column.DataField = field
            column.UniqueName = field
            column.SortExpression = field
            column.HeaderText = header
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        Private Function BuildHAInstanceColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildHAInstanceTemplate, Nothing)
            column.DataField = "HAInstance"
            column.UniqueName = "HAInstance"
            column.SortExpression = "HAInstance"
            column.HeaderText = "HA Instance"
            column.DataType = GetType(Boolean)
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.HeaderStyle.Width = Unit.Pixel(100)
            column.Reorderable = False
            column.AllowFiltering = False
            Return column
        End Function

        Private Sub BuildHAInstanceTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            Dim haImage As New WebControls.Image()
            haImage.TemplateControl = Me
            haImage.ApplyStyleSheetSkin(Me)
            haImage.ID = "HAInstanceImage"
            haImage.BorderWidth = Unit.Pixel(0)
            CType(haImage, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler haImage.DataBinding, AddressOf HAInstanceImage_DataBinding
            parser.AddParsedSubObject(haImage)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        End Sub

        Public Sub HAInstanceImage_DataBinding(sender As Object, e As EventArgs)
            Dim haImage As WebControls.Image = DirectCast(sender, WebControls.Image)
            Dim item As GridItem = DirectCast(haImage.BindingContainer, GridItem)
            haImage.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(item.DataItem, "HAInstance").ToString() = "True", "/images/yes.png", "~/images/spacer.gif"))
        End Sub

        Private Function BuildDescriptionColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildDescriptionTemplate, Nothing)
            column.DataField = "Description"
            column.UniqueName = "Description"
            column.SortExpression = "Description"
            column.HeaderText = "Description"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        Private Sub BuildDescriptionTemplate(container As Control)
            Dim parser As IParserAccessor = container
            Dim descriptionLiteral As New DataBoundLiteralControl(2, 1)
            descriptionLiteral.TemplateControl = Me
            descriptionLiteral.SetStaticString(0, vbCrLf & "                                            <div style=""word-break: break-all;"">" & vbCrLf & "                                                ")
            descriptionLiteral.SetStaticString(1, vbCrLf & "                                            </div>" & vbCrLf & "                                            ")
            AddHandler descriptionLiteral.DataBinding, AddressOf DescriptionLiteral_DataBinding
            parser.AddParsedSubObject(descriptionLiteral)
            parser.AddParsedSubObject(NewAuditingLinkButton("ViewPasswordButtonFromAuditing", "ViewPasswordFromAuditing", "View Password"))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            Dim linkSpacer As New HtmlGenericControl("span")
            linkSpacer.TemplateControl = Me
            linkSpacer.ID = "LinkSpacer"
            CType(linkSpacer, IParserAccessor).AddParsedSubObject(New LiteralControl("&nbsp;|&nbsp;"))
            AddHandler linkSpacer.DataBinding, AddressOf LinkSpacer_DataBinding
            parser.AddParsedSubObject(linkSpacer)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(NewAuditingLinkButton("ViewHistoryButtonFromAuditing", "ViewHistoryFromAuditing", "View History"))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        End Sub

        Public Sub DescriptionLiteral_DataBinding(sender As Object, e As EventArgs)
            Dim target As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            target.SetDataBoundString(0, Convert.ToString(HttpUtility.HtmlEncode(Eval("Description"))))
        End Sub

        Private Function NewAuditingLinkButton(id As String, commandName As String, text As String) As LinkButton
            Dim button As New LinkButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = id
            button.CssClass = "GridHyperlink"
            button.CommandName = commandName
            button.Text = text
            AddHandler button.DataBinding, AddressOf AuditingLinkButton_DataBinding
            Return button
        End Function

        Public Sub AuditingLinkButton_DataBinding(sender As Object, e As EventArgs)
            Dim button As LinkButton = DirectCast(sender, LinkButton)
            Dim item As GridItem = DirectCast(button.BindingContainer, GridItem)
            button.CommandArgument = Convert.ToString(String.Format("{0}¿{1}", Eval("PasswordID"), Eval("PasswordListID")))
            button.Visible = CBool(IIf(DataBinder.Eval(item.DataItem, "PasswordID").ToString() = "", "False", "True"))
        End Sub

        Public Sub LinkSpacer_DataBinding(sender As Object, e As EventArgs)
            Dim spacer As HtmlGenericControl = DirectCast(sender, HtmlGenericControl)
            Dim item As GridItem = DirectCast(spacer.BindingContainer, GridItem)
            spacer.Visible = CBool(IIf(DataBinder.Eval(item.DataItem, "PasswordID").ToString() = "", "False", "True"))
        End Sub

        Private Function BuildPurgeAuditingDiv() As HtmlGenericControl
            PurgeAuditingDiv = New HtmlGenericControl("div")
            PurgeAuditingDiv.ID = "PurgeAuditingDiv"
            CType(PurgeAuditingDiv, IAttributeAccessor).SetAttribute("style", "display: inline;")
            Dim parser As IParserAccessor = PurgeAuditingDiv
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))

            PurgeAuditing = New RadComboBox()
            With PurgeAuditing
                .ApplyStyleSheetSkin(Me)
                .ID = "PurgeAuditing"
                .Skin = "Metro"
                .Width = Unit.Pixel(180)
                .AutoPostBack = True
                .OnClientSelectedIndexChanging = "purgeClicked"
                .Items.Add(NewCaptionItem("Purge Audit Records..."))
                Dim separator As New RadComboBoxItem()
                separator.ApplyStyleSheetSkin(Me)
                separator.Text = ""
                separator.IsSeparator = True
                separator.CssClass = "BaseColor"
                CType(separator, IAttributeAccessor).SetAttribute("Style", "height: 10px !important;")
                .Items.Add(separator)
                .Items.Add(NewComboItem("Purge Records > 3 months", "1", Nothing))
                .Items.Add(NewComboItem("Purge Records > 6 months", "2", Nothing))
                .Items.Add(NewComboItem("Purge Records > 1 year", "3", Nothing))
                .Items.Add(NewComboItem("Purge Records > 2 years", "4", Nothing))
                .Items.Add(NewComboItem("Purge Records > 3 years", "5", Nothing))
                .Items.Add(NewComboItem("Purge All Records", "0", Nothing))
            End With
            parser.AddParsedSubObject(PurgeAuditing)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return PurgeAuditingDiv
        End Function

        Private Function BuildGridActions() As HtmlGenericControl
            GridActions = New HtmlGenericControl("div")
            GridActions.ID = "GridActions"
            CType(GridActions, IAttributeAccessor).SetAttribute("style", "display: inline;")
            Dim parser As IParserAccessor = GridActions
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))

            GridActionsComboBox = New RadComboBox()
            With GridActionsComboBox
                .ApplyStyleSheetSkin(Me)
                .ID = "GridActionsComboBox"
                .Skin = "Metro"
                .Width = Unit.Pixel(160)
                .AutoPostBack = True
                .OnClientSelectedIndexChanging = "GridActionsIndexChanging"
                .Items.Add(NewCaptionItem("Grid Layout Actions..."))
                .Items.Add(NewComboItem("Save Grid Layout", "Save", "/images/black-save-16.png"))
                .Items.Add(NewComboItem("Reset to 10 Records", "10", "/images/black-bars-10-16.png"))
                .Items.Add(NewComboItem("Reset to 20 Records", "20", "/images/black-bars-20-16.png"))
                .Items.Add(NewComboItem("Reset to 30 Records", "30", "/images/black-bars-30-16.png"))
                .Items.Add(NewComboItem("Reset to 40 Records", "40", "/images/black-bars-40-16.png"))
                .Items.Add(NewComboItem("Reset to 50 Records", "50", "/images/black-bars-50-16.png"))
                .Items.Add(NewComboItem("Reset to All Records", "0", "/images/black-bars-all-16.png"))
            End With
            parser.AddParsedSubObject(GridActionsComboBox)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return GridActions
        End Function
    End Class
End Namespace
