' Stand-in for the smaller controls of Telerik UI for ASP.NET AJAX that the page uses, written from
' the page's calls. There is no AJAX here: the AJAX manager and panel are plain containers and every
' postback is a full one. Settings that only style or animate are stored and nothing more.
Imports System.Collections.ObjectModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web

    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, resourceName As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, resourceName)
        End Function
    End Class

End Namespace

Namespace Telerik.Web.UI

    Public Enum AnimationType
        OutQuint
    End Enum

    Public Enum ToolTipRelativeDisplay
        Element
    End Enum

    Public Enum ToolTipPosition
        BottomCenter
    End Enum

    Public Class AnimationSettings
        Public Property Type As AnimationType
        Public Property Duration As Integer
    End Class

    Public Class RadCodeBlock
        Inherits Control
    End Class

    ''' <summary>Derives from ScriptManager, so that startup scripts registered through it are written.</summary>
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
    End Class

    Public Class AjaxUpdatedControlsCollection
        Inherits Collection(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New AjaxUpdatedControlsCollection()
    End Class

    Public Class AjaxSettingsCollection
        Inherits Collection(Of AjaxSetting)
    End Class

    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property AjaxSettings As New AjaxSettingsCollection()

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class RadAjaxPanel
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub
    End Class

    ''' <summary>Shows its content while the pointer is over its target control in the same naming container.</summary>
    Public Class RadToolTip
        Inherits WebControl

        Public Property TargetControlID As String
        Public Property RelativeTo As ToolTipRelativeDisplay
        Public Property Position As ToolTipPosition
        Public Property Skin As String
        Public Property AutoCloseDelay As Integer

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            Dim target As Control = NamingContainer.FindControl(TargetControlID)
            If target Is Nothing OrElse Not target.Visible Then Return
            writer.AddAttribute("id", ClientID)
            writer.AddAttribute("class", "RadToolTip RadToolTip_" & Skin)
            writer.AddAttribute("style", "display: none; position: absolute; z-index: 20; background: #fff; border: 1px solid #999; padding: 4px;")
            writer.RenderBeginTag("div")
            RenderChildren(writer)
            writer.RenderEndTag()
            writer.Write("<script type=""text/javascript"">(function () { var target = document.getElementById('" & target.ClientID & "'), tip = document.getElementById('" & ClientID & "');" &
                " target.onmouseover = function () { tip.style.display = 'block'; }; target.onmouseout = function () { tip.style.display = 'none'; }; })();</script>")
        End Sub
    End Class

End Namespace
