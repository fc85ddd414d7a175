' Stand-in for the menu of Telerik UI for ASP.NET AJAX, written from the page's calls: it renders its
' item tree as nested lists, leaves disabled items inert and raises ItemClick on a full postback.
' Item values and Enabled live in the items' view state, so values set while binding come back.
Imports System.Collections.ObjectModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    Public Class ControlItem
        Inherits WebControl

        Public Property Text As String = ""
        Public Property ImageUrl As String = ""

        Public Property Value As String
            Get
                Return If(ViewState("Value"), "")
            End Get
            Set(value As String)
                ViewState("Value") = value
            End Set
        End Property
    End Class

    Public Class RadMenuItem
        Inherits ControlItem

        Public Sub New()
            Items = New RadMenuItemCollection(Me)
        End Sub

        Public ReadOnly Property Items As RadMenuItemCollection
        ''' <summary>
        ''' GroupSettings offsets are stored but never read by this stub's rendering, while the real
        ''' menu shifts an item's child group by them.
        ''' </summary>
        Public ReadOnly Property GroupSettings As New MenuItemGroupSettings()
        Public Property PostBack As Boolean = True
        Public Property FocusedCssClass As String = ""
        ''' <summary>
        ''' HoveredImageUrl and ExpandedImageUrl are stored but never rendered in this stub, unlike
        ''' the real menu, which shows these images when an item is hovered or expanded.
        ''' </summary>
        Public Property HoveredImageUrl As String
        Public Property ExpandedImageUrl As String
    End Class

    Public Class MenuItemGroupSettings
        Public Property OffsetX As Integer
        Public Property OffsetY As Integer
    End Class

    ''' <summary>Menu items; those of a menu or an item are also its child controls.</summary>
    Public Class RadMenuItemCollection
        Inherits Collection(Of RadMenuItem)

        Private ReadOnly owner As Control

        Public Sub New(owner As Control)
            Me.owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As RadMenuItem)
            MyBase.InsertItem(index, item)
            If owner IsNot Nothing Then owner.Controls.Add(item)
        End Sub
    End Class

    Public Class RadMenuEventArgs
        Inherits EventArgs

        Public Sub New(item As RadMenuItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As RadMenuItem
    End Class

    Public Class RadMenu
        Inherits WebControl
        Implements IPostBackEventHandler

        Public Event ItemClick(sender As Object, e As RadMenuEventArgs)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
            Items = New RadMenuItemCollection(Me)
        End Sub

        Public ReadOnly Property Items As RadMenuItemCollection
        ''' <summary>
        ''' Both animation settings are held but unused here, while the real menu animates its
        ''' groups opening and closing with them.
        ''' </summary>
        Public ReadOnly Property ExpandAnimation As New AnimationSettings()
        Public ReadOnly Property CollapseAnimation As New AnimationSettings()
        Public Property Skin As String
        Public Property ClickToOpen As Boolean

        Public Function FindItemByText(text As String) As RadMenuItem
            Return FindItemByText(Items, text)
        End Function

        Private Shared Function FindItemByText(items As RadMenuItemCollection, text As String) As RadMenuItem
            For Each item As RadMenuItem In items
                If item.Text = text Then Return item
                Dim found As RadMenuItem = FindItemByText(item.Items, text)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>The argument is the clicked item's path of indexes, such as "0:1".</summary>
        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim item As RadMenuItem = Nothing
            Dim group As RadMenuItemCollection = Items
            For Each index As String In eventArgument.Split(":"c)
                item = group(CInt(index))
                group = item.Items
            Next
            If IsEnabled AndAlso item.Enabled AndAlso item.PostBack Then RaiseEvent ItemClick(Me, New RadMenuEventArgs(item))
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute("class", "RadMenu RadMenu_" & Skin)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            RenderGroup(writer, Items, "", "rmRootGroup")
        End Sub

        Private Sub RenderGroup(writer As HtmlTextWriter, group As RadMenuItemCollection, path As String, cssClass As String)
            writer.AddAttribute("class", cssClass)
            If path <> "" Then writer.AddStyleAttribute("display", "none")
            writer.RenderBeginTag("ul")
            For i As Integer = 0 To group.Count - 1
                Dim item As RadMenuItem = group(i)
                Dim enabled As Boolean = IsEnabled AndAlso item.Enabled
                writer.RenderBeginTag("li")
                writer.AddAttribute("class", If(enabled, "rmLink", "rmLink rmDisabled"))
                If item.Items.Count > 0 Then
                    writer.AddAttribute("href", "#")
                    writer.AddAttribute(If(ClickToOpen, "onclick", "onmouseover"),
                        "var g = this.parentNode.getElementsByTagName('ul')[0]; g.style.display = g.style.display == 'block' ? 'none' : 'block'; return false;")
                ElseIf enabled AndAlso item.PostBack Then
                    writer.AddAttribute("href", Page.ClientScript.GetPostBackClientHyperlink(Me, path & i))
                    writer.AddAttribute("onmouseover", "this.className = 'rmLink " & item.FocusedCssClass & "';")
                    writer.AddAttribute("onmouseout", "this.className = 'rmLink';")
                End If
                writer.RenderBeginTag("a")
                If item.ImageUrl <> "" Then writer.Write("<img src=""" & ResolveClientUrl(item.ImageUrl) & """ /> ")
                writer.WriteEncodedText(item.Text)
                writer.RenderEndTag()
                If item.Items.Count > 0 Then RenderGroup(writer, item.Items, path & i & ":", "rmGroup")
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub

    End Class

End Namespace
