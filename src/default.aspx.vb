' An administrator page for searching, exporting and purging audit records, shown in a Telerik
' grid. On the first load it checks the session and applies the saved grid layout. It then sends
' users without the "PS Auditing" security admin role to an error page, sets the date-picker
' culture, and fills the site and password-list filters. Searches go through QueryAuditRecords,
' and NeedDataSource repeats the same query from the current filter controls whenever the grid
' rebinds by itself. The session key "GridFilter_SharedPasswords" carries a grid filter
' expression: LoadGridFilterState applies it to the grid, and DataBound passes it to
' PopulateFilterBoxes, which writes it into the filter text boxes and then clears it.
Imports System.Globalization
Imports System.Web.UI
Imports Telerik.Web.UI
Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Text.RegularExpressions
Imports Passwordstate

Public Class admin_auditing_default
    Inherits System.Web.UI.Page

    Protected WithEvents litHead As Global.System.Web.UI.WebControls.Literal

    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    Protected WithEvents RadScriptManager1 As Global.Telerik.Web.UI.RadScriptManager

    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager

    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image

    Protected WithEvents Platform As Global.System.Web.UI.WebControls.RadioButtonList

    Protected WithEvents Instance As Global.System.Web.UI.WebControls.RadioButtonList

    Protected WithEvents MaximumRecords As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents Img1 As Global.System.Web.UI.WebControls.ImageButton

    Protected WithEvents PasswordListComboBox As Global.Telerik.Web.UI.RadComboBox

    Protected WithEvents ActivityTypeComboBox As Global.Telerik.Web.UI.RadComboBox

    Protected WithEvents Sites As Global.Telerik.Web.UI.RadComboBox

    Protected WithEvents BeginDatePicker As Global.Telerik.Web.UI.RadDatePicker

    Protected WithEvents EndDatePicker As Global.Telerik.Web.UI.RadDatePicker

    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents RadGrid1 As Global.Telerik.Web.UI.RadGrid

    Protected WithEvents ExportButton As Global.System.Web.UI.WebControls.LinkButton

    Protected WithEvents PurgeAuditing As Global.Telerik.Web.UI.RadComboBox

    Protected WithEvents PurgeAuditingDiv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents GridActionsComboBox As Global.Telerik.Web.UI.RadComboBox

    Protected WithEvents GridActions As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents RadAjaxLoadingPanel1 As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    Protected WithEvents MainPanel As Global.Telerik.Web.UI.RadAjaxPanel

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Setup runs only on the first request; postbacks keep using the items and settings
        ' already placed in the controls.
        If Not Page.IsPostBack
            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling

            GridSetting.LoadGridSettings("AdminAuditing", Session("ScreenResolution"), RadGrid1)

            ' Passing True to Redirect ends the response, so no further setup runs for a user
            ' without the role.
            If SecurityAdmin.QueryIfSecurityAdminRole("PS Auditing") = False
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If

            Session("NavigatedFromAdministration") = True

            ' The user's own culture wins when it is set; otherwise the session-wide culture is
            ' used. NeedDataSource follows the same rule when it formats the date column.
            If Not Session("UserCultureInfo").ToString = ""
                Dim culture As New CultureInfo(Session("UserCultureInfo").ToString)

                BeginDatePicker.Culture = culture
                EndDatePicker.Culture = culture
            Else
                Dim culture As New CultureInfo(Session("CultureInfo").ToString)

                BeginDatePicker.Culture = culture
                EndDatePicker.Culture = culture
            End If

            ' query for sites
            QuerySites()

            ' get listing of Shared Password Lists
            Dim dataTable As DataTable = PasswordList.QueryPasswordLists_Admin("Shared")

            ' Loop through each Row and add to the combo box
            Dim index As Integer = 0
            ' Only rows whose Folder column is "False" become items. The index counts the items
            ' added, so each new item goes at the end of the list.
            For Each dataRow As DataRow In dataTable.Rows
                If dataRow("Folder").ToString = "False" Then
                    Dim PasswordListComboBoxItem As New RadComboBoxItem

                    ' A root tree path "\" already ends in the separator, so list "Web" under "\"
                    ' shows as "\Web", while under "\Infra" it shows as "\Infra\Web".
                    If dataRow("TreePath").ToString = "\"
                        PasswordListComboBoxItem.Text = dataRow("TreePath").ToString & dataRow("PasswordList")
                    Else
                        PasswordListComboBoxItem.Text = dataRow("TreePath").ToString & "\" & dataRow("PasswordList")
                    End If

                    PasswordListComboBoxItem.Value = dataRow("PasswordListID")
                    ' Chr(13) puts the tree path on its own line below the description in the
                    ' tooltip.
                    PasswordListComboBoxItem.ToolTip = dataRow("Description") & Chr(13) & "(Tree Path = " & dataRow("TreePath").ToString & ")"

                    ' Rows without an image file name fall back to the default key bullet icon.
                    If dataRow("ImageFileName").ToString = ""
                        PasswordListComboBoxItem.ImageUrl = "/images/bullet_key.png"
                    Else
                        PasswordListComboBoxItem.ImageUrl = "/images/LookupImages/" & dataRow("ImageFileName").ToString
                    End If

                    PasswordListComboBox.Items.Insert(index, PasswordListComboBoxItem)

                    index = index + 1
                End If
            Next

            ' Sorting happens only when at least one list was added, and it orders items by text,
            ' ascending.
            If index > 0
                PasswordListComboBox.DataBind()
                PasswordListComboBox.Sort = RadComboBoxSort.Ascending
                PasswordListComboBox.SortItems()
            End If

            ' This item is inserted after the sort, at position 0, so it stays first. Its empty
            ' value means no password-list filter is sent to the query.
            Dim AllPasswordListComboBoxItem As New RadComboBoxItem

            AllPasswordListComboBoxItem.Text = "All Password Lists"
            AllPasswordListComboBoxItem.Value = ""
            AllPasswordListComboBoxItem.Selected = True

            PasswordListComboBox.Items.Insert(0, AllPasswordListComboBoxItem)

            ' The end date defaults to the current time, while the begin date stays empty, so the
            ' query then has no lower bound.
            EndDatePicker.SelectedDate = Common.GetCurrentDateTime

            ' The purge controls are shown only when the session flag allows audit purging.
            If Session("AllowAuditPurging") = True
                PurgeAuditingDiv.Visible = True
            Else
                PurgeAuditingDiv.Visible = False
            End If

            ' On a passive node, grid actions and purging are turned off. The "return false;"
            ' OnClick also blocks clicks in the browser.
            If Session("PassiveNode") = True
                GridActionsComboBox.Enabled = False
                PurgeAuditing.Enabled = False
                PurgeAuditing.Attributes("OnClick") = "return false;"
                PurgeAuditing.CssClass = "stLink_Disabled"
            End If
        End If

    End Sub

    ''' <summary>
    ''' QuerySites asks for site locations with a one-element array holding an empty string. It adds
    ''' one item per row, then inserts the two fixed entries, so the final order is "All" (value
    ''' ""), "Internal" (value "0"), then the queried sites.
    ''' </summary>
    Public Sub QuerySites()

        Dim SiteLocationsArray(0) As String
        SiteLocationsArray(0) = ""
        Dim dataTable As DataTable = SiteLocation.QuerySiteLocations(SiteLocationsArray)

        Dim index As Integer = 0
        For Each dataRow As DataRow In dataTable.Rows
            Dim SiteComboBoxItem As New RadComboBoxItem

            SiteComboBoxItem.Text = dataRow("SiteLocation").ToString
            SiteComboBoxItem.Value = dataRow("SiteID")

            Sites.Items.Insert(index, SiteComboBoxItem)

            index = index + 1
        Next

        Dim AllSitesItem As New RadComboBoxItem

        AllSitesItem.Text = "-- All Site Locations --"
        AllSitesItem.Value = ""
        AllSitesItem.Selected = True

        Sites.Items.Insert(0, AllSitesItem)

        Dim InternalSiteItem As New RadComboBoxItem

        InternalSiteItem.Text = "Internal"
        InternalSiteItem.Value = "0"

        Sites.Items.Insert(1, InternalSiteItem)

        Sites.DataBind()

        ' The table can be disposed once its values have been copied into the combo box items.
        dataTable.Dispose()

    End Sub

    Protected Sub RadGrid1_ItemCommand(source As Object, e As Telerik.Web.UI.GridCommandEventArgs) Handles RadGrid1.ItemCommand
        Dim CommandArgument() As String

        ' The argument holds the password ID and the list ID separated by "¿". For example, "12¿3"
        ' stores PasswordID 12 and PasswordListID 3 in the session before the popup opens. Both
        ' commands register their script under the same "OpenWindow" key.
        If e.CommandName = "ViewPasswordFromAuditing"
            CommandArgument = e.CommandArgument.ToString.Split("¿"c)

            Session("PasswordID") = CommandArgument(0)
            Session("PasswordListID") = CommandArgument(1)

            Dim js As String = "top.openPasswordWindow('/passwords/shared/editpassword.aspx', 730, 590);"
            ScriptManager.RegisterStartupScript(Me, [GetType](), "OpenWindow", js, True)

        End If

        If e.CommandName = "ViewHistoryFromAuditing"
            CommandArgument = e.CommandArgument.ToString.Split("¿"c)

            Session("PasswordID") = CommandArgument(0)
            Session("PasswordListID") = CommandArgument(1)

            Dim js As String = "top.openPasswordWindow('/passwords/shared/viewhistory.aspx?NavFrom=PasswordsPage', 730, 590);"
            ScriptManager.RegisterStartupScript(Me, [GetType](), "OpenWindow", js, True)

        End If
    End Sub

    ''' <summary>
    ''' The selected value is "0" to turn paging off, "Save" to keep the current page size, or
    ''' otherwise a page size. For example, "50" turns paging on with 50 rows per page. In every
    ''' case the chosen size is saved, the grid returns to page one and the query runs again.
    ''' </summary>
    Protected Sub GridActionsComboBox_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged
        Dim PageSize As String = GridActionsComboBox.SelectedValue

        If PageSize = "0"
            RadGrid1.AllowPaging = False
        Else
            If Not PageSize = "Save"
                RadGrid1.AllowPaging = True
                RadGrid1.PageSize = PageSize
            Else
                ' if we get here, it's because we have selected the "Save Grid Layout" link
                PageSize = RadGrid1.PageSize
            End If
        End If

        GridSetting.SaveGridSettings("AdminAuditing", Session("ScreenResolution"), RadGrid1, PageSize)

        RadGrid1.CurrentPageIndex = 0

        QueryAuditRecords()
        RadGrid1.Rebind()

        ' Putting the combo box back on its prompt means choosing the same action again counts as
        ' a new selection and fires this handler.
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        ' The same "saved" message appears for page-size changes too, not only for "Save".
        Dim js As String = "displayPopupMessage('Grid Settings Successfully Saved.');"
        ScriptManager.RegisterStartupScript(Me, [GetType](), "runJavaScript", js, True)

    End Sub

    ''' <summary>
    ''' IgnorePaging exports every queried row, not just the visible page. ExportOnlyData leaves out
    ''' grid controls, and RequiresBinding is set to False before ExportToExcel.
    ''' </summary>
    Protected Sub ExportButton_Click(sender As Object, e As System.EventArgs) Handles ExportButton.Click

        RadGrid1.AllowFilteringByColumn = True

        RadGrid1.ExportSettings.FileName = "AuditingReport"
        RadGrid1.ExportSettings.Excel.Format = GridExcelExportFormat.ExcelML
        RadGrid1.ExportSettings.IgnorePaging = True
        RadGrid1.ExportSettings.ExportOnlyData = True
        RadGrid1.ExportSettings.OpenInNewWindow = True
        RadGrid1.ExportSettings.SuppressColumnDataFormatStrings = False

        RadGrid1.MasterTableView.RequiresBinding = False
        RadGrid1.MasterTableView.ExportToExcel()

    End Sub

    ''' <summary>
    ''' The grid raises this event whenever it needs data of its own accord. The query is rebuilt
    ''' from the current filter controls. The maximum-records text is parsed only to validate it;
    ''' the raw text is what gets passed on. If the parse fails, the alert shows and no data source
    ''' is set.
    ''' </summary>
    Protected Sub RadGrid1_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource

        Try
            Dim MaximumRecs As Integer = Integer.Parse(MaximumRecords.Text)

            Dim SelectedPasswordListID As String = ""
            Dim SelectedActivityType As String = ""
            Dim BeginDate As Object = Nothing
            Dim EndDate As Object = Nothing

            SelectedPasswordListID = PasswordListComboBox.SelectedValue
            SelectedActivityType = ActivityTypeComboBox.SelectedValue

            If Not BeginDatePicker.IsEmpty
                ' Dates go to the query as yyyyMMdd strings, which do not depend on culture. An
                ' empty picker passes Nothing instead.
                BeginDate = BeginDatePicker.SelectedDate.Value.ToString("yyyyMMdd")
            End If

            If Not EndDatePicker.IsEmpty
                EndDate = EndDatePicker.SelectedDate.Value.ToString("yyyyMMdd")
            End If

            RadGrid1.DataSource = Audit.QueryAuditing_Admin(SelectedPasswordListID, SelectedActivityType, BeginDate, EndDate, Platform.SelectedValue, Instance.SelectedValue, MaximumRecords.Text, Sites.SelectedValue)

            ' Change Date Format to be User/Culture Specific
            Dim gbc As GridBoundColumn = CType(RadGrid1.Columns.FindByUniqueName("AuditDate"), GridBoundColumn)
            If Not Session("UserCultureInfo").ToString = ""
                Dim dtfi As DateTimeFormatInfo

                dtfi = (New CultureInfo(Session("UserCultureInfo").ToString(), False)).DateTimeFormat

                gbc.DataFormatString = "{0:" & dtfi.ShortDatePattern & " " & dtfi.LongTimePattern & "}"
            Else
                Dim dtfi As DateTimeFormatInfo

                dtfi = (New CultureInfo(Session("CultureInfo").ToString(), False)).DateTimeFormat

                gbc.DataFormatString = "{0:" & dtfi.ShortDatePattern & " " & dtfi.LongTimePattern & "}"
            End If
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
            RadAjaxManager1.Alert("Please enter an Integer for the Maximum Number of records to return")
        End Try

    End Sub

    ''' <summary>
    ''' The filter menu is cut down to the listed operators. The index moves on only when an item is
    ''' kept, because RemoveAt shifts the later items down into the current slot.
    ''' </summary>
    Private Sub RadGrid1_Init(sender As Object, e As EventArgs) Handles RadGrid1.Init

        Dim menu As GridFilterMenu = RadGrid1.FilterMenu

        Dim i As Integer = 0

        While i < menu.Items.Count

            If menu.Items(i).Text = "NoFilter" Or menu.Items(i).Text = "Contains" Or menu.Items(i).Text = "DoesNotContain" Or menu.Items(i).Text = "StartsWith" Or menu.Items(i).Text = "EndsWith" Or menu.Items(i).Text = "EqualTo" Or menu.Items(i).Text = "NotEqualTo" Or menu.Items(i).Text = "GreaterThan" Or menu.Items(i).Text = "LessThan" Or menu.Items(i).Text = "GreaterThanOrEqualTo" Or menu.Items(i).Text = "LessThanOrEqualTo" Then
                i += 1
            Else
                menu.Items.RemoveAt(i)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Filter boxes are filled only when a saved filter expression is waiting in the session.
    ''' </summary>
    Protected Sub RadGrid1_DataBound(sender As Object, e As EventArgs) Handles RadGrid1.DataBound
        If Session("GridFilter_SharedPasswords") <> ""
            PopulateFilterBoxes()
        End If
    End Sub

    Private Sub SaveGridFilterState()
        Session("GridFilter_SharedPasswords") = RadGrid1.MasterTableView.FilterExpression
    End Sub

    Private Sub LoadGridFilterState()
        If Session("GridFilter_SharedPasswords") <> "" Then
            RadGrid1.MasterTableView.FilterExpression = Session("GridFilter_SharedPasswords")
        End If
    End Sub

    ''' <summary>
    ''' The saved expression is split on " AND ", and each part is matched for a bracketed field
    ''' name and a value between % signs. For example, "[Description] LIKE '%abc%'" yields the field
    ''' Description and the value abc. Only template columns whose DataField matches are used, and
    ''' the first control in the filter cell is treated as a TextBox.
    ''' </summary>
    Private Sub PopulateFilterBoxes()
        Dim masterTable As GridTableView = RadGrid1.MasterTableView
        Dim filterItem As GridFilteringItem = TryCast(masterTable.GetItems(GridItemType.FilteringItem)(0), GridFilteringItem)

        Dim filtersString As String = Session("GridFilter_SharedPasswords")
        Dim filters() As String = filtersString.Split(New String() {" AND "}, StringSplitOptions.RemoveEmptyEntries)

        For Each filter As String In filters
            ' A part that does not match the pattern gives an empty field name, so no column is
            ' found and the part is skipped.
            Dim match As Match = Regex.Match(filter, "\[(.+)\] .* \'\%(.+)\%'")
            Dim dataField As String = match.Groups(1).Value
            Dim filterValue As String = match.Groups(2).Value

            Dim column As GridTemplateColumn = Nothing

            For Each c As GridColumn In RadGrid1.Columns
                If Not TypeOf c Is GridTemplateColumn Then
                    Continue For
                End If

                Dim templateColumn As GridTemplateColumn = CType(c, GridTemplateColumn)
                If dataField.Equals(templateColumn.DataField) Then
                    column = templateColumn
                    Exit For
                End If
            Next

            If column Is Nothing Then
                Continue For
            End If

            Dim filterCell As TableCell = filterItem(column.UniqueName)
            Dim filterBox As TextBox = CType(filterCell.Controls(0), TextBox)
            filterBox.Text = filterValue
        Next

        ' Clearing the key means the boxes are filled from a saved expression only once, not on
        ' every later DataBound.
        Session("GridFilter_SharedPasswords") = ""
    End Sub

    ''' <summary>
    ''' After the query runs, the client-side UpdateAuditActivityList function is called through a
    ''' startup script.
    ''' </summary>
    Protected Sub SearchButton_Click(sender As Object, e As System.EventArgs) Handles SearchButton.Click
        QueryAuditRecords()

        Dim js As String = "UpdateAuditActivityList();"
        ScriptManager.RegisterStartupScript(Me, [GetType](), "runJavaScript", js, True)

    End Sub

    Public Sub QueryAuditRecords()
        Try
            ' The same parse check as in NeedDataSource guards this query. Only a failed parse
            ' shows the integer alert; any other error is raised.
            Dim MaximumRecs As Integer = Integer.Parse(MaximumRecords.Text)

            Dim SelectedPasswordListID As String = ""
            Dim SelectedActivityType As String = ""
            Dim BeginDate As Object = Nothing
            Dim EndDate As Object = Nothing

            SelectedPasswordListID = PasswordListComboBox.SelectedValue
            SelectedActivityType = ActivityTypeComboBox.SelectedValue

            If Not BeginDatePicker.IsEmpty
                BeginDate = BeginDatePicker.SelectedDate.Value.ToString("yyyyMMdd")
            End If

            If Not EndDatePicker.IsEmpty
                EndDate = EndDatePicker.SelectedDate.Value.ToString("yyyyMMdd")
            End If

            ' Going back to the first page stops a new, smaller result set from leaving the grid
            ' on a page that no longer exists.
            RadGrid1.CurrentPageIndex = 0
            RadGrid1.DataSource = Audit.QueryAuditing_Admin(SelectedPasswordListID, SelectedActivityType, BeginDate, EndDate, Platform.SelectedValue, Instance.SelectedValue, MaximumRecords.Text, Sites.SelectedValue)
            RadGrid1.Rebind()

            ' Any filter expression kept in the session is put back onto the master table view.
            LoadGridFilterState()

        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
            RadAjaxManager1.Alert("Please enter an Integer for the Maximum Number of records to return")
        End Try
    End Sub

    ''' <summary>
    ''' Records are deleted according to the selected value first; the audit text is built
    ''' afterwards. Values "0" to "5" mean all records, then older than 3 months, 6 months, 1, 2 or
    ''' 3 years. Any other value leaves Subject empty.
    ''' </summary>
    Protected Sub PurgeAuditing_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles PurgeAuditing.SelectedIndexChanged

        Dim Subject As String = ""

        ' delete the relevant records
        Audit.PurgeAuditRecords(PurgeAuditing.SelectedValue)

        Select Case PurgeAuditing.SelectedValue
            Case "0"
                Subject = "purged all audit records from Passwordstate."

            Case "1"
                Subject = "purged all audit records greater than 3 months old from Passwordstate."

            Case "2"
                Subject = "purged all audit records greater than 6 months old from Passwordstate."

            Case "3"
                Subject = "purged all audit records greater than 1 year old from Passwordstate."

            Case "4"
                Subject = "purged all audit records greater than 2 years old from Passwordstate."

            Case "5"
                Subject = "purged all audit records greater than 3 years old from Passwordstate."
        End Select

        ' The purge is itself audited, with the acting user's first name, surname and ID in
        ' parentheses followed by the subject text.
        Audit.AddAuditing("Audit Records Purged", HttpContext.Current.Session("FirstName") & " " & HttpContext.Current.Session("Surname") & " (" & HttpContext.Current.Session("UserID") & ") " & Subject, 0, 0)

        ' The grid is queried again so it reflects the remaining records.
        QueryAuditRecords()

    End Sub

End Class
