' Stand-in for the commercial Telerik Web Forms controls: the RadGrid columns and rows. A row is a
' naming container holding its data item, so the page's templates can Eval against it.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Linq

Namespace Telerik.Web.UI

    Public MustInherit Class GridColumn
        Public Property UniqueName As String
        Public Property DataField As String = ""
        Public Property HeaderText As String
        Public Property SortExpression As String = ""
        Public Property DataType As Type
        Public ReadOnly Property ItemStyle As New TableItemStyle
        Public ReadOnly Property HeaderStyle As New TableItemStyle
        Public Property FilterControlWidth As Unit
        Public Property AutoPostBackOnFilter As Boolean
        Public Property CurrentFilterFunction As GridKnownFunction
        Public Property CurrentFilterValue As String = ""
        Public Property Reorderable As Boolean = True
        Public Property AllowFiltering As Boolean = True

        ' Fills a data cell with what the row shows before it is data-bound.
        Friend Overridable Sub InitializeCell(cell As TableCell)
        End Sub

        ' Fills a data cell from the row's data item.
        Friend Overridable Sub BindCell(cell As TableCell, dataItem As DataRowView)
        End Sub

        ' The field as the column shows and exports it.
        Friend Overridable Function FormatValue(value As Object, useFormat As Boolean) As String
            Return Convert.ToString(value)
        End Function
    End Class

    Public Class GridBoundColumn
        Inherits GridColumn

        Public Property DataFormatString As String = ""

        Friend Overrides Sub BindCell(cell As TableCell, dataItem As DataRowView)
            ' This stub always HTML-encodes the cell text. Telerik's GridBoundColumn encodes only
            ' when its HtmlEncode property is set, which is off by default.
            cell.Text = HttpUtility.HtmlEncode(FormatValue(dataItem(DataField), True))
        End Sub

        Friend Overrides Function FormatValue(value As Object, useFormat As Boolean) As String
            If useFormat AndAlso DataFormatString <> "" AndAlso Not IsDBNull(value) Then
                Return String.Format(DataFormatString, value)
            End If
            Return Convert.ToString(value)
        End Function
    End Class

    Public Class GridDateTimeColumn
        Inherits GridBoundColumn
    End Class

    Public Class GridTemplateColumn
        Inherits GridColumn

        Public Property ItemTemplate As ITemplate

        Friend Overrides Sub InitializeCell(cell As TableCell)
            If ItemTemplate IsNot Nothing Then ItemTemplate.InstantiateIn(cell)
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits Collection(Of GridColumn)

        Public Function FindByUniqueName(uniqueName As String) As GridColumn
            ' A name that no column has gives Nothing in this stub. Telerik's FindByUniqueName
            ' throws in that case, and only FindByUniqueNameSafe returns null.
            Return Me.FirstOrDefault(Function(column) column.UniqueName = uniqueName)
        End Function
    End Class

    Public Class GridItem
        Inherits TableRow
        Implements INamingContainer, IDataItemContainer

        Private ReadOnly _cells As New Dictionary(Of String, TableCell)

        Friend Sub New(itemType As GridItemType, index As Integer)
            Me.ItemType = itemType
            DataItemIndex = index
        End Sub

        Public ReadOnly Property ItemType As GridItemType
        Public Property DataItem As Object Implements IDataItemContainer.DataItem
        Public ReadOnly Property DataItemIndex As Integer Implements IDataItemContainer.DataItemIndex

        Public ReadOnly Property DisplayIndex As Integer Implements IDataItemContainer.DisplayIndex
            Get
                Return DataItemIndex
            End Get
        End Property

        ' The cell of the column with that UniqueName.
        Default Public ReadOnly Property Item(columnUniqueName As String) As TableCell
            Get
                Return _cells(columnUniqueName)
            End Get
        End Property

        Friend Function AddCell(column As GridColumn, cell As TableCell) As TableCell
            Cells.Add(cell)
            _cells(column.UniqueName) = cell
            Return cell
        End Function

        ' A button in the row raises the grid's ItemCommand.
        Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
            Dim command As CommandEventArgs = TryCast(args, CommandEventArgs)
            If command Is Nothing Then Return False
            RaiseBubbleEvent(Me, New GridCommandEventArgs(command))
            Return True
        End Function
    End Class

    Public Class GridFilteringItem
        Inherits GridItem

        Friend Sub New()
            MyBase.New(GridItemType.FilteringItem, -1)
        End Sub
    End Class

End Namespace
