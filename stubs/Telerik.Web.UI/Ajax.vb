' Stand-in for the commercial Telerik Web Forms controls: the small script, AJAX and code block
' controls that the Auditing page uses. Plain HTML and full postbacks, no AJAX or skins.
Imports System.Collections.Generic

Namespace Telerik.Web.UI

    ' Under Mono, startup scripts are emitted only when a ScriptManager is on the page.
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property ClientEvents As New AjaxClientEvents
        Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)

        ' Shows the text in a browser alert once the page has loaded.
        Public Sub Alert(text As String)
            Dim script As String = "window.addEventListener('load', function () { alert(" & HttpUtility.JavaScriptStringEncode(text, True) & "); });"
            ScriptManager.RegisterStartupScript(Page, GetType(RadAjaxManager), "RadAjaxManagerAlert", script, True)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class AjaxClientEvents
        Public Property OnRequestStart As String
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
    End Class

    Public Class RadAjaxPanel
        Inherits WebControl

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property
    End Class

    Public Class RadAjaxLoadingPanel
        Inherits WebControl

        Public Property Skin As String
        Public Property EnableSkinTransparency As Boolean
        Public Property BackgroundTransparency As Integer

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class RadCodeBlock
        Inherits Control
    End Class

End Namespace

Namespace Telerik.Web

    Public NotInheritable Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class

End Namespace
