' Stand-in for the commercial Telerik Web Forms controls: the RadGrid settings, enums and event
' arguments that the Auditing page sets or reads. What the page only sets stays a plain property.
Imports System.Collections.Generic

Namespace Telerik.Web.UI

    Public Enum GridKnownFunction
        NoFilter
        Contains
        DoesNotContain
        StartsWith
        EndsWith
        EqualTo
        NotEqualTo
        GreaterThan
        LessThan
        GreaterThanOrEqualTo
        LessThanOrEqualTo
        Between
        NotBetween
        IsEmpty
        NotIsEmpty
        IsNull
        NotIsNull
        Custom
    End Enum

    ''' <summary>
    ''' Only four item kinds exist here. Telerik's enum also has AlternatingItem, Footer, EditItem,
    ''' GroupHeader and others, with different numeric values.
    ''' </summary>
    Public Enum GridItemType
        Header
        FilteringItem
        Item
        Pager
    End Enum

    Public Enum GridPagerMode
        Advanced
    End Enum

    Public Enum GridExcelExportFormat
        ExcelML
    End Enum

    Public Enum AnimationType
        OutQuint
    End Enum

    Public Class GridPagerStyle
        Public Property Mode As GridPagerMode
    End Class

    Public Class GridGroupingSettings
        Public Property CaseSensitive As Boolean = True
    End Class

    Public Class GridClientSettings
        Public Enum GridColumnsReorderMethod
            Swap
            Reorder
        End Enum

        Public Property AllowColumnsReorder As Boolean
        Public Property ReorderColumnsOnClient As Boolean
        Public Property ColumnsReorderMethod As GridColumnsReorderMethod
        Public Property EnableRowHoverStyle As Boolean
        Public ReadOnly Property Selecting As New GridSelectingSettings
        Public ReadOnly Property Resizing As New GridResizingSettings
    End Class

    Public Class GridSelectingSettings
        Public Property AllowRowSelect As Boolean
    End Class

    Public Class GridResizingSettings
        Public Property AllowResizeToFit As Boolean
        Public Property AllowColumnResize As Boolean
        Public Property AllowRowResize As Boolean
        Public Property ResizeGridOnColumnResize As Boolean
        Public Property ClipCellContentOnResize As Boolean
        Public Property EnableRealTimeResize As Boolean
    End Class

    Public Class AnimationSettings
        Public Property Type As AnimationType
        Public Property Duration As Integer
    End Class

    Public Class RadMenuItem
        Public Property Text As String
    End Class

    ' By default the filter menu offers every known filter function.
    Public Class GridFilterMenu
        Public Property Skin As String
        Public Property EnableTheming As Boolean
        Public ReadOnly Property CollapseAnimation As New AnimationSettings
        Public ReadOnly Property Items As New List(Of RadMenuItem)(
            From name In [Enum].GetNames(GetType(GridKnownFunction)) Select New RadMenuItem With {.Text = name})
    End Class

    Public Class GridExcelSettings
        Public Property Format As GridExcelExportFormat
    End Class

    Public Class GridExportSettings
        Public Property FileName As String = "RadGridExport"
        Public Property IgnorePaging As Boolean
        Public Property ExportOnlyData As Boolean
        Public Property OpenInNewWindow As Boolean
        Public Property SuppressColumnDataFormatStrings As Boolean
        Public ReadOnly Property Excel As New GridExcelSettings
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub GridNeedDataSourceEventHandler(sender As Object, e As GridNeedDataSourceEventArgs)

    ''' <summary>
    ''' Unlike Telerik's, these arguments carry no Item or CommandSource, only the command name and
    ''' argument.
    ''' </summary>
    Public Class GridCommandEventArgs
        Inherits CommandEventArgs

        Public Sub New(e As CommandEventArgs)
            MyBase.New(e)
        End Sub
    End Class

    Public Delegate Sub GridCommandEventHandler(sender As Object, e As GridCommandEventArgs)

End Namespace
