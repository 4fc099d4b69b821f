' Stand-in for the commercial Telerik Web Forms controls: RadDatePicker as a plain text box that
' shows and reads its date in its Culture's short date pattern.
Imports System.Collections.Specialized
Imports System.Globalization

Namespace Telerik.Web.UI

    Public Class RadDateInput
        Public Property ID As String
    End Class

    Public Class RadDatePicker
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Property Skin As String
        Public ReadOnly Property DateInput As New RadDateInput

        Public Property Culture As CultureInfo
            Get
                Return New CultureInfo(If(CStr(ViewState("Culture")), "en-US"))
            End Get
            Set(value As CultureInfo)
                ViewState("Culture") = value.Name
            End Set
        End Property

        Public Property SelectedDate As Nullable(Of DateTime)
            Get
                Return CType(ViewState("SelectedDate"), Nullable(Of DateTime))
            End Get
            Set(value As Nullable(Of DateTime))
                ViewState("SelectedDate") = value
            End Set
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Not SelectedDate.HasValue
            End Get
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Input
            End Get
        End Property

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted As DateTime
            If DateTime.TryParse(postCollection(postDataKey), Culture, DateTimeStyles.None, posted) Then
                SelectedDate = posted
            Else
                SelectedDate = Nothing
            End If
            ' Always returns False, so ASP.NET never calls RaisePostDataChangedEvent; unlike
            ' RadDatePicker, this stub has no SelectedDateChanged event, and a posted date only
            ' shows in SelectedDate.
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "text")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            If SelectedDate.HasValue Then
                writer.AddAttribute(HtmlTextWriterAttribute.Value, SelectedDate.Value.ToString("d", Culture))
            End If
            MyBase.AddAttributesToRender(writer)
        End Sub
    End Class

End Namespace
