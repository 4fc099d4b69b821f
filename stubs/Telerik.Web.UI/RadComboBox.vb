' Stand-in for the commercial Telerik Web Forms controls: RadComboBox rendered as a plain select
' that keeps its items in view state and posts back on change when AutoPostBack is set.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Linq

Namespace Telerik.Web.UI

    Public Enum RadComboBoxFilter
        None
        Contains
    End Enum

    Public Enum RadComboBoxSort
        None
        Ascending
    End Enum

    Public Class RadComboBoxItem
        Inherits WebControl

        Private _value As String

        Public Property Text As String = ""
        Public Property Selected As Boolean
        Public Property IsSeparator As Boolean
        ''' <summary>
        ''' ImageUrl is kept in view state but never rendered. Telerik's combo box shows the image
        ''' beside the item's text.
        ''' </summary>
        Public Property ImageUrl As String

        ' An item whose Value was never set answers its Text, as a ListItem does.
        Public Property Value As String
            Get
                Return If(_value, Text)
            End Get
            Set(value As String)
                _value = value
            End Set
        End Property

        Friend Function SaveItem() As Object
            Return New Object() {Text, _value, ToolTip, Selected, IsSeparator, ImageUrl}
        End Function

        Friend Shared Function LoadItem(state As Object()) As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.Text = CStr(state(0))
            item._value = CStr(state(1))
            item.ToolTip = CStr(state(2))
            item.Selected = CBool(state(3))
            item.IsSeparator = CBool(state(4))
            item.ImageUrl = CStr(state(5))
            Return item
        End Function
    End Class

    Public Class RadComboBoxItemCollection
        Inherits Collection(Of RadComboBoxItem)
    End Class

    ''' <summary>
    ''' This class has no members, unlike Telerik's, which expose the Text, Value, OldText and
    ''' OldValue of the change.
    ''' </summary>
    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub RadComboBoxSelectedIndexChangedEventHandler(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Event SelectedIndexChanged As RadComboBoxSelectedIndexChangedEventHandler

        Public ReadOnly Property Items As New RadComboBoxItemCollection
        Public Property Skin As String
        Public Property AutoPostBack As Boolean
        Public Property CausesValidation As Boolean
        Public Property MaxHeight As Unit
        Public Property DropDownWidth As Unit
        Public Property NoWrap As Boolean
        ''' <summary>
        ''' Filter, AllowCustomText, MarkFirstMatch, EmptyMessage, Skin, MaxHeight, DropDownWidth,
        ''' NoWrap and the OnClient handlers are only stored; the plain select never uses them.
        ''' Telerik's combo box filters as the user types, shows the empty message and runs the
        ''' named client handlers.
        ''' </summary>
        Public Property Filter As RadComboBoxFilter
        Public Property AllowCustomText As Boolean
        Public Property MarkFirstMatch As Boolean
        Public Property EmptyMessage As String
        Public Property OnClientSelectedIndexChanged As String
        Public Property OnClientSelectedIndexChanging As String
        ''' <summary>
        ''' These two fields are only stored: the stub has no DataSource, so binding creates no
        ''' items. Telerik's RadComboBox builds its items from the data source through these fields.
        ''' </summary>
        Public Property DataTextField As String
        Public Property DataValueField As String
        Public Property Sort As RadComboBoxSort

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Select
            End Get
        End Property

        ' The selected item, or the first item when none is marked, as the select shows it.
        Private ReadOnly Property ShownIndex As Integer
            Get
                For i As Integer = 0 To Items.Count - 1
                    If Items(i).Selected Then Return i
                Next
                Return If(Items.Count > 0, 0, -1)
            End Get
        End Property

        Public ReadOnly Property SelectedItem As RadComboBoxItem
            Get
                Return Items.FirstOrDefault(Function(item) item.Selected)
            End Get
        End Property

        Public Property SelectedValue As String
            Get
                Dim item As RadComboBoxItem = SelectedItem
                Return If(item Is Nothing, "", item.Value)
            End Get
            Set(value As String)
                SelectIndex(IndexOfValue(value))
            End Set
        End Property

        Private Function IndexOfValue(value As String) As Integer
            For i As Integer = 0 To Items.Count - 1
                If Items(i).Value = value AndAlso Not Items(i).IsSeparator Then Return i
            Next
            Return -1
        End Function

        Private Sub SelectIndex(index As Integer)
            For i As Integer = 0 To Items.Count - 1
                Items(i).Selected = (i = index)
            Next
        End Sub

        Public Sub SortItems()
            If Sort = RadComboBoxSort.None Then Return
            Dim ordered As List(Of RadComboBoxItem) = Items.OrderBy(Function(item) item.Text, StringComparer.OrdinalIgnoreCase).ToList()
            Items.Clear()
            For Each item As RadComboBoxItem In ordered
                Items.Add(item)
            Next
        End Sub

        ' The items, those added on the first request included, last across postbacks and replace
        ' the ones the page adds again on every request.
        Protected Overrides Function SaveViewState() As Object
            Return New Pair(MyBase.SaveViewState(), Items.Select(Function(item) item.SaveItem()).ToArray())
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            Dim state As Pair = DirectCast(savedState, Pair)
            MyBase.LoadViewState(state.First)
            Items.Clear()
            For Each itemState As Object() In DirectCast(state.Second, Object())
                Items.Add(RadComboBoxItem.LoadItem(itemState))
            Next
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim index As Integer = IndexOfValue(postCollection(postDataKey))
            If index < 0 OrElse index = ShownIndex Then Return False
            SelectIndex(index)
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs())
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            If AutoPostBack Then
                writer.AddAttribute(HtmlTextWriterAttribute.Onchange, Page.ClientScript.GetPostBackEventReference(Me, ""))
            End If
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            Dim shown As Integer = ShownIndex
            For i As Integer = 0 To Items.Count - 1
                Dim item As RadComboBoxItem = Items(i)
                writer.WriteBeginTag("option")
                writer.WriteAttribute("value", item.Value, True)
                If Not String.IsNullOrEmpty(item.ToolTip) Then writer.WriteAttribute("title", item.ToolTip, True)
                If item.IsSeparator Then writer.WriteAttribute("disabled", "disabled")
                If i = shown Then writer.WriteAttribute("selected", "selected")
                writer.Write(HtmlTextWriter.TagRightChar)
                writer.WriteEncodedText(item.Text)
                writer.WriteEndTag("option")
            Next
        End Sub
    End Class

End Namespace
