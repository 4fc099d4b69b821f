' Stand-in for the commercial Telerik Web Forms controls: RadGrid as a plain HTML table that asks
' for its data through NeedDataSource, rebuilds its rows from view state on a postback that does
' not rebind, and pages, sorts, filters and exports to Excel's XML spreadsheet format.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml

Namespace Telerik.Web.UI

    Public Class GridTableView
        Private ReadOnly _owner As RadGrid

        Friend Sub New(owner As RadGrid)
            _owner = owner
        End Sub

        Public ReadOnly Property Columns As New GridColumnCollection
        Public ReadOnly Property PagerStyle As New GridPagerStyle
        Public Property DataKeyNames As String()
        Public Property ClientDataKeyNames As String()
        Public Property RequiresBinding As Boolean

        ' Applies at the next bind, as a DataView RowFilter.
        Public Property FilterExpression As String
            Get
                Return If(CStr(_owner.State("FilterExpression")), "")
            End Get
            Set(value As String)
                _owner.State("FilterExpression") = value
            End Set
        End Property

        Public Function GetItems(itemType As GridItemType) As GridItem()
            Return _owner.Items.Where(Function(item) item.ItemType = itemType).ToArray()
        End Function

        Public Sub ExportToExcel()
            _owner.ExportToExcel()
        End Sub
    End Class

    Public Class RadGrid
        Inherits WebControl
        Implements INamingContainer

        Private _rebindPending As Boolean
        Private _table As Table

        Public Event NeedDataSource As GridNeedDataSourceEventHandler
        Public Event ItemCommand As GridCommandEventHandler
        Public Event DataBound As EventHandler

        Public Sub New()
            MasterTableView = New GridTableView(Me)
        End Sub

        Public ReadOnly Property MasterTableView As GridTableView
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings
        Public ReadOnly Property ClientSettings As New GridClientSettings
        Public ReadOnly Property FilterMenu As New GridFilterMenu
        Public ReadOnly Property ExportSettings As New GridExportSettings
        Public Property DataSource As Object
        ''' <summary>
        ''' Skin and ShowStatusBar are stored but never read, so this stub renders no skin styles
        ''' and no status bar, unlike RadGrid.
        ''' </summary>
        Public Property Skin As String
        Public Property ShowStatusBar As Boolean
        ''' <summary>
        ''' This is stored but never read, so only the columns added to Columns are shown, unlike
        ''' RadGrid, which builds columns from the data source when this is True, its default.
        ''' </summary>
        Public Property AutoGenerateColumns As Boolean
        ''' <summary>
        ''' This is stored but never read, so FilterExpression is always DataView RowFilter text
        ''' here, whereas RadGrid expects LINQ-style expressions while this is True.
        ''' </summary>
        Public Property EnableLinqExpressions As Boolean

        Public ReadOnly Property Columns As GridColumnCollection
            Get
                Return MasterTableView.Columns
            End Get
        End Property

        Friend ReadOnly Property State As StateBag
            Get
                Return ViewState
            End Get
        End Property

        Public Property AllowPaging As Boolean
            Get
                Return CBool(If(ViewState("AllowPaging"), False))
            End Get
            Set(value As Boolean)
                ViewState("AllowPaging") = value
            End Set
        End Property

        Public Property AllowSorting As Boolean
            Get
                Return CBool(If(ViewState("AllowSorting"), False))
            End Get
            Set(value As Boolean)
                ViewState("AllowSorting") = value
            End Set
        End Property

        Public Property AllowFilteringByColumn As Boolean
            Get
                Return CBool(If(ViewState("AllowFilteringByColumn"), False))
            End Get
            Set(value As Boolean)
                ViewState("AllowFilteringByColumn") = value
            End Set
        End Property

        Public Property PageSize As Integer
            Get
                Return CInt(If(ViewState("PageSize"), 10))
            End Get
            Set(value As Integer)
                ViewState("PageSize") = value
            End Set
        End Property

        Public Property CurrentPageIndex As Integer
            Get
                Return CInt(If(ViewState("CurrentPageIndex"), 0))
            End Get
            Set(value As Integer)
                ViewState("CurrentPageIndex") = value
            End Set
        End Property

        Private Property SortExpression As String
            Get
                Return If(CStr(ViewState("SortExpression")), "")
            End Get
            Set(value As String)
                ViewState("SortExpression") = value
            End Set
        End Property

        Private Property SortDescending As Boolean
            Get
                Return CBool(If(ViewState("SortDescending"), False))
            End Get
            Set(value As Boolean)
                ViewState("SortDescending") = value
            End Set
        End Property

        ' The rows of the last bind, and the pages they make.
        Private ReadOnly Property RowCount As Integer
            Get
                Return CInt(If(ViewState("RowCount"), 0))
            End Get
        End Property

        Private ReadOnly Property PageCount As Integer
            Get
                Return If(AllowPaging, Math.Max(1, CInt(Math.Ceiling(RowCount / PageSize))), 1)
            End Get
        End Property

        Friend ReadOnly Property Items As IEnumerable(Of GridItem)
            Get
                EnsureChildControls()
                If _table Is Nothing Then Return New GridItem() {}
                Return _table.Rows.OfType(Of GridItem)()
            End Get
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        ' Raises NeedDataSource and binds the rows again.
        Public Sub Rebind()
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs())
            Dim view As DataView = FilteredView()
            ViewState("RowCount") = If(view Is Nothing, 0, view.Count)
            If CurrentPageIndex >= PageCount Then CurrentPageIndex = PageCount - 1
            Dim rows As List(Of DataRowView) = PageRows(view)
            ViewState("ItemCount") = rows.Count

            Controls.Clear()
            ClearChildViewState()
            CreateRows(rows)
            ChildControlsCreated = True
            _rebindPending = False
            RaiseEvent DataBound(Me, EventArgs.Empty)
        End Sub

        ' The rows of the current page, or every row when paging is off or ignored.
        Private Function PageRows(view As DataView) As List(Of DataRowView)
            If view Is Nothing Then Return New List(Of DataRowView)
            Dim rows As IEnumerable(Of DataRowView) = view.Cast(Of DataRowView)()
            If AllowPaging Then rows = rows.Skip(CurrentPageIndex * PageSize).Take(PageSize)
            Return rows.ToList()
        End Function

        ' The data source with the filter expression and the sort applied. Columns that do not
        ' hold text filter on their shown text.
        Private Function FilteredView() As DataView
            ' Only a DataTable is read, so any other source, such as a list or a DataView, gives
            ' no rows here, unlike RadGrid, which binds any IEnumerable or data source control.
            Dim source As DataTable = TryCast(DataSource, DataTable)
            If source Is Nothing Then Return Nothing
            Dim table As DataTable = source.Copy()
            table.CaseSensitive = GroupingSettings.CaseSensitive
            Dim filter As String = MasterTableView.FilterExpression
            For Each column As GridColumn In Columns
                Dim field As String = "[" & column.DataField & "]"
                If filter.Contains(field) AndAlso table.Columns(column.DataField).DataType IsNot GetType(String) Then
                    Dim shown As DataColumn = table.Columns.Add(column.DataField & "_Shown", GetType(String))
                    For Each row As DataRow In table.Rows
                        row(shown) = column.FormatValue(row(column.DataField), True)
                    Next
                    filter = filter.Replace(field, "[" & shown.ColumnName & "]")
                End If
            Next
            Dim sort As String = If(SortExpression = "", "", "[" & SortExpression & "]" & If(SortDescending, " DESC", " ASC"))
            Return New DataView(table, filter, sort, DataViewRowState.CurrentRows)
        End Function

        ' On a postback that does not rebind, the rows come back from view state.
        Protected Overrides Sub CreateChildControls()
            Controls.Clear()
            If ViewState("ItemCount") IsNot Nothing Then
                CreateRows(Enumerable.Repeat(Of DataRowView)(Nothing, CInt(ViewState("ItemCount"))).ToList())
            End If
        End Sub

        Private Sub CreateRows(rows As List(Of DataRowView))
            _table = New Table()
            Controls.Add(_table)

            Dim header As New GridItem(GridItemType.Header, -1) With {.ID = "Header"}
            _table.Rows.Add(header)
            For Each column As GridColumn In Columns
                Dim cell As TableCell = header.AddCell(column, New TableHeaderCell())
                cell.ApplyStyle(column.HeaderStyle)
                If AllowSorting AndAlso column.SortExpression <> "" Then
                    Dim arrow As String = If(SortExpression <> column.SortExpression, "", If(SortDescending, " &#9660;", " &#9650;"))
                    cell.Controls.Add(New LinkButton With {.ID = "Sort" & column.UniqueName, .CommandName = "Sort", .CommandArgument = column.SortExpression, .Text = column.HeaderText & arrow})
                Else
                    cell.Text = column.HeaderText
                End If
            Next

            If AllowFilteringByColumn Then CreateFilteringItem()

            For i As Integer = 0 To rows.Count - 1
                Dim item As New GridItem(GridItemType.Item, i) With {.ID = "Item" & i}
                _table.Rows.Add(item)
                For Each column As GridColumn In Columns
                    Dim cell As TableCell = item.AddCell(column, New TableCell())
                    cell.ApplyStyle(column.ItemStyle)
                    column.InitializeCell(cell)
                Next
                If rows(i) IsNot Nothing Then
                    item.DataItem = rows(i)
                    For Each column As GridColumn In Columns
                        column.BindCell(item(column.UniqueName), rows(i))
                    Next
                    item.DataBind()
                End If
            Next

            If AllowPaging Then CreatePager()
        End Sub

        ' Under the header: for each column that allows filtering, a text box (the cell's first
        ' control) and a choice among the filter menu's functions.
        Private Sub CreateFilteringItem()
            Dim filterItem As New GridFilteringItem With {.ID = "Filter"}
            _table.Rows.Add(filterItem)
            For Each column As GridColumn In Columns
                Dim cell As TableCell = filterItem.AddCell(column, New TableCell())
                If Not column.AllowFiltering Then Continue For
                Dim box As New TextBox With {.ID = "FilterText" & column.UniqueName, .AutoPostBack = column.AutoPostBackOnFilter, .Width = column.FilterControlWidth}
                Dim functions As New DropDownList With {.ID = "FilterFunction" & column.UniqueName, .AutoPostBack = True}
                For Each menuItem As RadMenuItem In FilterMenu.Items
                    functions.Items.Add(menuItem.Text)
                Next
                functions.SelectedValue = column.CurrentFilterFunction.ToString()
                AddHandler box.TextChanged, Sub() ApplyFilter(column, box, functions)
                AddHandler functions.SelectedIndexChanged, Sub() ApplyFilter(column, box, functions)
                cell.Controls.Add(box)
                cell.Controls.Add(functions)
                box.Text = column.CurrentFilterValue
            Next
        End Sub

        Private Sub ApplyFilter(column As GridColumn, box As TextBox, functions As DropDownList)
            column.CurrentFilterFunction = CType([Enum].Parse(GetType(GridKnownFunction), functions.SelectedValue), GridKnownFunction)
            If column.CurrentFilterFunction = GridKnownFunction.NoFilter Then box.Text = ""
            column.CurrentFilterValue = box.Text
            MasterTableView.FilterExpression = String.Join(" AND ", Columns.Select(AddressOf FilterClause).Where(Function(clause) clause <> ""))
            CurrentPageIndex = 0
            _rebindPending = True
        End Sub

        Private Shared Function FilterClause(column As GridColumn) As String
            Dim field As String = "[" & column.DataField & "]"
            Dim text As String = column.CurrentFilterValue.Replace("'", "''")
            If text = "" Then Return ""
            Dim pattern As String = String.Concat(text.Select(Function(c) If("[]*%".Contains(c), "[" & c & "]", c.ToString())))
            Select Case column.CurrentFilterFunction
                Case GridKnownFunction.Contains : Return "(" & field & " LIKE '%" & pattern & "%')"
                Case GridKnownFunction.DoesNotContain : Return "(" & field & " NOT LIKE '%" & pattern & "%')"
                Case GridKnownFunction.StartsWith : Return "(" & field & " LIKE '" & pattern & "%')"
                Case GridKnownFunction.EndsWith : Return "(" & field & " LIKE '%" & pattern & "')"
                Case GridKnownFunction.EqualTo : Return "(" & field & " = '" & text & "')"
                Case GridKnownFunction.NotEqualTo : Return "(" & field & " <> '" & text & "')"
                Case GridKnownFunction.GreaterThan : Return "(" & field & " > '" & text & "')"
                Case GridKnownFunction.LessThan : Return "(" & field & " < '" & text & "')"
                Case GridKnownFunction.GreaterThanOrEqualTo : Return "(" & field & " >= '" & text & "')"
                Case GridKnownFunction.LessThanOrEqualTo : Return "(" & field & " <= '" & text & "')"
            End Select
            Return ""
        End Function

        Private Sub CreatePager()
            Dim pager As New GridItem(GridItemType.Pager, -1) With {.ID = "Pager"}
            _table.Rows.Add(pager)
            Dim cell As New TableCell With {.ColumnSpan = Columns.Count}
            pager.Cells.Add(cell)
            Dim first As Integer = Math.Max(0, CurrentPageIndex - 5)
            For page As Integer = first To Math.Min(PageCount - 1, first + 9)
                If page = CurrentPageIndex Then
                    cell.Controls.Add(New LiteralControl(" <strong>" & (page + 1) & "</strong> "))
                Else
                    cell.Controls.Add(New LinkButton With {.ID = "Page" & page, .CommandName = "Page", .CommandArgument = page.ToString(), .Text = (page + 1).ToString()})
                End If
            Next
            cell.Controls.Add(New LiteralControl(" Page " & (CurrentPageIndex + 1) & " of " & PageCount & ", " & RowCount & " items"))
        End Sub

        ' A sort header cycles ascending, descending, unsorted; a page link moves to that page.
        Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
            Dim e As GridCommandEventArgs = TryCast(args, GridCommandEventArgs)
            If e Is Nothing Then Return False
            RaiseEvent ItemCommand(Me, e)
            ' No cancel flag is checked after ItemCommand, so a handler cannot stop the sort or
            ' the page change, unlike RadGrid, where setting e.Canceled in ItemCommand does.
            If e.CommandName = "Sort" Then
                Dim field As String = e.CommandArgument.ToString()
                If SortExpression <> field Then
                    SortExpression = field
                    SortDescending = False
                ElseIf Not SortDescending Then
                    SortDescending = True
                Else
                    SortExpression = ""
                End If
                _rebindPending = True
            ElseIf e.CommandName = "Page" Then
                CurrentPageIndex = CInt(e.CommandArgument)
                _rebindPending = True
            End If
            Return True
        End Function

        ' The grid binds before it renders when it has never been bound or a change asks for it.
        Protected Overrides Sub OnPreRender(e As EventArgs)
            If _rebindPending OrElse ViewState("ItemCount") Is Nothing Then Rebind()
            MyBase.OnPreRender(e)
        End Sub

        ' The columns' filters last across postbacks with the rest of the grid's state.
        Protected Overrides Function SaveViewState() As Object
            Dim filters As Object() = Columns.Select(Function(column) CObj(New Object() {CInt(column.CurrentFilterFunction), column.CurrentFilterValue})).ToArray()
            Return New Pair(MyBase.SaveViewState(), filters)
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            Dim state As Pair = DirectCast(savedState, Pair)
            MyBase.LoadViewState(state.First)
            Dim filters As Object() = DirectCast(state.Second, Object())
            For i As Integer = 0 To filters.Length - 1
                Dim filter As Object() = DirectCast(filters(i), Object())
                Columns(i).CurrentFilterFunction = CType(filter(0), GridKnownFunction)
                Columns(i).CurrentFilterValue = CStr(filter(1))
            Next
        End Sub

        ' Sends ExportSettings.FileName & ".xls" in Excel's XML spreadsheet format: the headers,
        ' then the rows that the current filter and sort give, and ends the response.
        Friend Sub ExportToExcel()
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs())
            Dim view As DataView = FilteredView()
            Dim rows As IEnumerable(Of DataRowView) = If(ExportSettings.IgnorePaging, If(view Is Nothing, New List(Of DataRowView), view.Cast(Of DataRowView)()), PageRows(view))
            Dim response As HttpResponse = Page.Response
            response.Clear()
            response.ContentType = "application/vnd.ms-excel"
            response.AddHeader("Content-Disposition", "attachment; filename=" & ExportSettings.FileName & ".xls")
            Using writer As XmlWriter = XmlWriter.Create(response.Output, New XmlWriterSettings With {.Indent = True})
                Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
                writer.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                writer.WriteStartElement("Workbook", ss)
                writer.WriteAttributeString("xmlns", "ss", Nothing, ss)
                writer.WriteStartElement("Worksheet", ss)
                writer.WriteAttributeString("Name", ss, ExportSettings.FileName)
                writer.WriteStartElement("Table", ss)
                WriteExcelRow(writer, Columns.Select(Function(column) column.HeaderText))
                For Each row As DataRowView In rows
                    WriteExcelRow(writer, Columns.Select(Function(column) column.FormatValue(row(column.DataField), Not ExportSettings.SuppressColumnDataFormatStrings)))
                Next
                writer.WriteEndDocument()
            End Using
            response.End()
        End Sub

        Private Shared Sub WriteExcelRow(writer As XmlWriter, values As IEnumerable(Of String))
            Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
            writer.WriteStartElement("Row", ss)
            For Each value As String In values
                writer.WriteStartElement("Cell", ss)
                writer.WriteStartElement("Data", ss)
                writer.WriteAttributeString("Type", ss, "String")
                writer.WriteString(value)
                writer.WriteEndElement()
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End Sub
    End Class

End Namespace
