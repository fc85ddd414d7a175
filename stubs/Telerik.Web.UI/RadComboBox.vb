' Stand-in for the combo box of Telerik UI for ASP.NET AJAX, written from the page's calls: a select
' that asks its OnClientSelectedIndexChanging function first, posts back when AutoPostBack and
' raises SelectedIndexChanged.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    Public Class RadComboBoxItem
        Inherits ControlItem
    End Class

    Public Class RadComboBoxItemCollection
        Inherits Collection(Of RadComboBoxItem)
    End Class

    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

        Public ReadOnly Property Items As New RadComboBoxItemCollection()
        Public Property Skin As String
        Public Property AutoPostBack As Boolean
        Public Property OnClientSelectedIndexChanging As String

        Public Property SelectedIndex As Integer
            Get
                Return If(ViewState("SelectedIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("SelectedIndex") = value
            End Set
        End Property

        ''' <summary>The selected item's Value, or its Text when it has no Value.</summary>
        Public Property SelectedValue As String
            Get
                ' With no items this throws, because Items(0) is out of range, unlike Telerik,
                ' where SelectedValue is an empty string when nothing is selected.
                Return ValueOf(Items(SelectedIndex))
            End Get
            Set(value As String)
                Dim index As Integer = IndexOfValue(value)
                If index >= 0 Then SelectedIndex = index
            End Set
        End Property

        Private Shared Function ValueOf(item As RadComboBoxItem) As String
            Return If(item.Value = "", item.Text, item.Value)
        End Function

        Private Function IndexOfValue(value As String) As Integer
            Return Items.ToList().FindIndex(Function(item) ValueOf(item) = value)
        End Function

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim index As Integer = IndexOfValue(postCollection(postDataKey))
            If index < 0 OrElse index = SelectedIndex Then Return False
            SelectedIndex = index
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs())
        End Sub

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Select
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute("name", UniqueID)
            writer.AddAttribute("class", "RadComboBox RadComboBox_" & Skin)
            ' The client function gets the sender and an eventArgs with get_item().get_value() and
            ' set_cancel(); a cancel puts the selection back and posts nothing.
            Dim script As String = "var item = this.options[this.selectedIndex], cancel = false;"
            If OnClientSelectedIndexChanging <> "" Then
                script &= OnClientSelectedIndexChanging & "(this, { get_item: function () { return { get_value: function () { return item.value; } }; }, set_cancel: function (value) { cancel = value; } });"
            End If
            script &= "if (cancel) { this.selectedIndex = " & SelectedIndex & "; return; }"
            If AutoPostBack Then script &= Page.ClientScript.GetPostBackEventReference(Me, "") & ";"
            writer.AddAttribute("onchange", script)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For i As Integer = 0 To Items.Count - 1
                writer.Write("<option value=""" & HttpUtility.HtmlAttributeEncode(ValueOf(Items(i))) & """" & If(i = SelectedIndex, " selected=""selected""", "") & ">")
                writer.WriteEncodedText(Items(i).Text)
                writer.Write("</option>")
            Next
        End Sub

    End Class

End Namespace
