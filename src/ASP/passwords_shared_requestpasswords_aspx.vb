' Builds the control tree for the page where a user asks for access to individual passwords. The
' page has a head with stylesheets, scripts and inline script, and a form whose AJAX panel holds a
' password grid, a return link and a grid-layout combo box. The constructor records the page path
' and, once per application domain, loads the shared string resource and the dependency list.
' FrameworkInitialize then points at that resource, builds the tree top-down and turns on request
' validation. Each builder creates one control, stores it in the base-class field when it has one,
' and adds its children in order, so the call order is the rendered order. Grid cells are filled
' per row by data-binding handlers that read the row's data item, while RadMenu1_ItemClick,
' MaskPassword and HideField come from the base class.
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP

    ''' <summary>
    ''' The page class itself, layered on the code-behind base class. Implementing
    ''' IRequiresSessionState gives the request read/write session access, which the render and
    ''' binding code below needs for Session("PasswordList") and Session("Notes_Visible").
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class passwords_shared_requestpasswords_aspx
        Inherits Global.passwords_shared_requestpasswords
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance in the application domain; it flips to True after the first
        ''' constructor has loaded the two shared fields below, so later requests skip that work.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Page string resource loaded once and reused by every instance. FrameworkInitialize
        ''' points at it, and __Render__control7 writes byte slices of it by offset.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped list of the page's file dependencies, built once from the two virtual paths in
        ''' the constructor and attached to every instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Sets the path the page answers to, fills the shared resource and dependency fields on
        ''' first use, and sets the script timeout. The timeout line sits outside the guard, so it
        ''' runs for every instance.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' Application-relative paths such as "~/images/..." and "~/App_Themes/..." set below
            ' are resolved against the application root, not against this path.
            Me.AppRelativeVirtualPath = "~/passwords/shared/requestpasswords.aspx"
            ' The check and the assignment are separate steps, so two first requests arriving
            ' together can both run the block; each builds the same values, and the later one
            ' simply overwrites the earlier.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' VB array bounds are inclusive, so dependencies(1) holds two slots: index 0 for
                ' the markup file and index 1 for its code-behind.
                Dim dependencies(1) As String
                dependencies(0) = "~/passwords/shared/requestpasswords.aspx"
                dependencies(1) = "~/passwords/shared/requestpasswords.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30,000,000 is about 347 days.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off automatic wiring of handlers by name. A base-class method
        ''' named Page_Load, for example, runs only if it is wired with Handles or an override.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Leading markup emitted before the head: two blank lines, the HTML5 doctype and the
        ''' opening html tag with the XHTML namespace. The matching closing tag comes from
        ''' __BuildControl__control94.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Return New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        End Function

        ''' <summary>
        ''' HtmlLink resolves the "~/" in Href against the application root when it renders, so the
        ''' stylesheet still loads if the site is hosted under a virtual directory.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/stylesheet-8000.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        ''' <summary>
        ''' This sheet is added after the base stylesheet, so when two rules have equal specificity
        ''' the menu rules here win.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/Menu.Metro.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        ''' <summary>
        ''' Unlike the stylesheet links, these src paths are literal root-relative text that is not
        ''' resolved against the application path. jQuery is listed first so the library script
        ''' after it can use it when it loads.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Return New LiteralControl(vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/jquery-1.9.1.min.js""></script>" & vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/cs_library-8000.min.js""></script>" & vbCrLf)
        End Function

        ''' <summary>
        ''' Adds an empty title element to the head; nothing in this class sets its text.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As HtmlTitle
            Return New HtmlTitle()
        End Function

        ''' <summary>
        ''' Empty Literal placed in the head and stored in the litHead field. Whatever text is later
        ''' assigned to it is written at this point in the head, after the title.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllitHead() As Literal
            Dim lit As New Literal()
            litHead = lit
            lit.ID = "litHead"
            Return lit
        End Function

        ''' <summary>
        ''' Code block whose whole output comes from __Render__control7 rather than from child
        ''' controls, so the skin image URL can be computed at render time.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As RadCodeBlock
            Dim block As New RadCodeBlock()
            block.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control7))
            Return block
        End Function

        ''' <summary>
        ''' Writes two consecutive slices of the shared string resource around a computed URL. The
        ''' first covers offsets 0 to 348 (349 bytes) and the second starts at 349 and runs for 440
        ''' bytes, ending at offset 788. The offsets only resolve after FrameworkInitialize has
        ''' called SetStringResourcePointer.
        ''' </summary>
        Private Sub __Render__control7(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            Me.WriteUTF8ResourceString(writer, 0, 349, True)
            ' Asks the skin registrar for the web-resource URL of the Metro skin's action sprite,
            ' which is embedded in the grid's assembly, so the path tracks the deployed library
            ' instead of a fixed file location.
            writer.Write(Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png"))
            Me.WriteUTF8ResourceString(writer, 349, 440, True)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            ' Inline script for the page. openRequestScreen opens the request popup at 615 by 575
            ' in the top window's openMyRadWindow. GridActionsIndexChanging is the combo box's
            ' client hook: if the chosen item's value is '0' ("Reset to All Records") it asks for
            ' confirmation and cancels the change when the user declines. Picking '20', for
            ' example, passes straight through to the postback.
            Return New LiteralControl(vbCrLf &
                "<script type=""text/javascript"">" & vbCrLf &
                vbCrLf &
                "    function openRequestScreen() {" & vbCrLf &
                "        var strURL = '/passwords/shared/requestaccesspopup.aspx';" & vbCrLf &
                "        top.openMyRadWindow(strURL, 615, 575);" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    function GridActionsIndexChanging(sender, eventArgs) {" & vbCrLf &
                "        var numberRecords = eventArgs.get_item().get_value()" & vbCrLf &
                vbCrLf &
                "        if (numberRecords == '0') {" & vbCrLf &
                "            var alertMessage = ""Are you sure you want to display All Records - this could cause slow page loading times depending on how many records there are to display?"";" & vbCrLf &
                "            var proceed = confirm(alertMessage);" & vbCrLf &
                "            if (!proceed)" & vbCrLf &
                "                eventArgs.set_cancel(true);" & vbCrLf &
                "        }" & vbCrLf &
                "    }" & vbCrLf &
                "</script>" & vbCrLf)
        End Function

        ''' <summary>
        ''' Wraps the inline script in a code block and stores it in RadCodeBlock1; the script text
        ''' is the block's only child.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlRadCodeBlock1() As RadCodeBlock
            Dim block As New RadCodeBlock()
            RadCodeBlock1 = block
            block.ID = "RadCodeBlock1"
            Dim parser As IParserAccessor = block
            parser.AddParsedSubObject(__BuildControl__control8())
            Return block
        End Function

        ''' <summary>
        ''' Builds the server-side head. Children are added in render order: two stylesheets, the
        ''' script tags, the title, litHead, the sprite code block and then the inline script, so
        ''' the page functions come after the libraries they may rely on.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControllitHead())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControlRadCodeBlock1())
            Return head
        End Function

        ''' <summary>
        ''' Closes the head and opens the body. The closing body and html tags come from
        ''' __BuildControl__control94.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Return New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Return New LiteralControl(vbCrLf & "    ")
        End Function

        ''' <summary>
        ''' Script manager stored in RadScriptManager1. It is the first control in the form, ahead
        ''' of the AJAX manager and panel that depend on it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlRadScriptManager1() As RadScriptManager
            Dim manager As New RadScriptManager()
            RadScriptManager1 = manager
            manager.ID = "RadScriptManager1"
            ' Partial postbacks may run for up to 3600 seconds (one hour) before the client gives
            ' up.
            manager.AsyncPostBackTimeout = 3600
            Return manager
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Return New LiteralControl(vbCrLf & "    ")
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As AjaxUpdatedControl
            Dim updated As New AjaxUpdatedControl()
            updated.ControlID = "RadGrid1"
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(ByVal collection As AjaxUpdatedControlsCollection)
            collection.Add(__BuildControl__control15())
        End Sub

        ''' <summary>
        ''' One AJAX rule: RadGrid1 both triggers the request and is the control refreshed, so
        ''' paging, sorting and filtering redraw only the grid.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As AjaxSetting
            Dim setting As New AjaxSetting()
            setting.AjaxControlID = "RadGrid1"
            __BuildControl__control14(setting.UpdatedControls)
            Return setting
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal collection As AjaxSettingsCollection)
            collection.Add(__BuildControl__control13())
        End Sub

        ''' <summary>
        ''' AJAX manager stored in RadAjaxManager1; its only setting comes from the
        ''' __BuildControl__control12 chain.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlRadAjaxManager1() As RadAjaxManager
            Dim manager As New RadAjaxManager()
            RadAjaxManager1 = manager
            ' The skin is applied before ID and attributes are set, so values assigned afterwards
            ' take precedence over the theme's defaults. The same order is kept for every skinned
            ' control on the page.
            manager.ApplyStyleSheetSkin(Me)
            manager.ID = "RadAjaxManager1"
            ' Written through IAttributeAccessor as a plain string attribute, not through a typed
            ' property of the manager.
            CType(manager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
            __BuildControl__control12(manager.AjaxSettings)
            Return manager
        End Function

        ''' <summary>
        ''' Opens outerPageContainer outside the AJAX panel; __BuildControl__control93, also outside
        ''' the panel, closes it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Return New LiteralControl(vbCrLf & "    <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        ")
        End Function

        ''' <summary>
        ''' First child of the panel. It opens innerPageContainer, paddingContainer and the title
        ''' div; the title div is closed in __BuildControl__control18 and the other two in
        ''' __BuildControl__control92.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Return New LiteralControl(vbCrLf &
                "        <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf &
                "            <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf &
                "         <div class=""title"">")
        End Function

        ''' <summary>
        ''' Title icon stored in Image2. Baseline alignment keeps the 16px image in line with the
        ''' title text that follows it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlImage2() As Image
            Dim img As New Image()
            Image2 = img
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image2"
            img.ImageUrl = "~/images/black-request-access-16.png"
            img.ImageAlign = ImageAlign.Baseline
            Return img
        End Function

        ''' <summary>
        ''' Closes the title div, draws a divider 270px wide and writes the fixed instructions. The
        ''' text refers to the per-row Actions menu and to the View and Modify columns built below.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Return New LiteralControl("&nbsp;Request Access to Passwords</div> " & vbCrLf &
                "    <div class=""line"" style=""width: 270px;""></div> " & vbCrLf &
                "    To request access to individual Passwords, please select the access type you require from the appropriate 'Actions' drop-down menu below, then follow the on-screen instructions." & vbCrLf &
                "    <br /><br />" & vbCrLf &
                "    <strong>Note:</strong> The View & Modify columns show what permissions you already have to the individual Passwords." & vbCrLf &
                "    <br /><br />" & vbCrLf &
                "    " & vbCrLf &
                "     ")
        End Function

        ''' <summary>
        ''' Code block stored in RadCodeBlock2 that renders the current list name from session
        ''' through __RenderRadCodeBlock2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlRadCodeBlock2() As RadCodeBlock
            Dim block As New RadCodeBlock()
            RadCodeBlock2 = block
            block.ID = "RadCodeBlock2"
            block.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderRadCodeBlock2))
            Return block
        End Function

        ''' <summary>
        ''' Writes an h3 heading whose text is read from Session("PasswordList") on every render, so
        ''' it reflects the session value at render time.
        ''' </summary>
        Private Sub __RenderRadCodeBlock2(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            writer.Write(vbCrLf & "        <h3 class=""passwordList"">")
            ' The session value is HTML-encoded before output, so markup stored in the list name
            ' shows as text. When the session entry is missing, the heading renders with no text.
            writer.Write(HttpUtility.HtmlEncode(Session("PasswordList")))
            writer.Write("</h3>" & vbCrLf & "     ")
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Return New LiteralControl(vbCrLf & "     ")
        End Function

        ''' <summary>
        ''' One static run plus one bound slot. The rendered cell is a newline and indent followed
        ''' by the row's PasswordID.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(1, 1)
            lit.TemplateControl = Me
            lit.SetStaticString(0, vbCrLf & "                ")
            AddHandler lit.DataBinding, AddressOf __DataBind__control24
            Return lit
        End Function

        ''' <summary>
        ''' Evaluates PasswordID on the current data item and converts it with the current culture;
        ''' an ID of 42, for example, renders as "42".
        ''' </summary>
        Public Sub __DataBind__control24(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            target.SetDataBoundString(0, Convert.ToString(Me.Eval("PasswordID"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control24())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control25(ByVal style As TableItemStyle)
        End Sub

        ''' <summary>
        ''' Hidden key column. It still takes part in sorting by PasswordID and keeps its Integer
        ''' data type, but nothing in it is shown to the user.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control23), Nothing)
            column.DataField = "PasswordID"
            column.UniqueName = "PasswordID"
            column.SortExpression = "PasswordID"
            column.HeaderText = "PasswordID"
            column.DataType = GetType(Integer)
            column.Visible = False
            __BuildControl__control25(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LiteralControl
            Dim lit As New LiteralControl(vbCrLf & "        ")
            lit.TemplateControl = Me
            Return lit
        End Function

        ''' <summary>
        ''' Child menu item asking for View access. It keeps the default postback, so clicking it
        ''' raises the menu's ItemClick on the server.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As RadMenuItem
            Dim item As New RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.FocusedCssClass = "BaseColor"
            item.Text = "Request 'View' Access"
            item.ImageUrl = "~/images/black-request-access-16.png"
            CType(item, IAttributeAccessor).SetAttribute("style", "cursor: pointer;")
            Return item
        End Function

        ''' <summary>
        ''' Child menu item asking for Modify access; it has the same icon and styling as the View
        ''' item, differing only in text.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As RadMenuItem
            Dim item As New RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.FocusedCssClass = "BaseColor"
            item.Text = "Request 'Modify' Access"
            item.ImageUrl = "~/images/black-request-access-16.png"
            CType(item, IAttributeAccessor).SetAttribute("style", "cursor: pointer;")
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control32(ByVal collection As RadMenuItemCollection)
            collection.Add(__BuildControl__control33())
            collection.Add(__BuildControl__control34())
        End Sub

        ''' <summary>
        ''' Root of each row's Actions menu. PostBack is False, so clicking it only opens the two
        ''' child items. The submenu opens 2px down and 1px right, and the three image URLs swap the
        ''' icon for the normal, hovered and expanded states.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As RadMenuItem
            Dim item As New RadMenuItem()
            item.ApplyStyleSheetSkin(Me)
            item.GroupSettings.OffsetY = 2
            item.GroupSettings.OffsetX = 1
            item.PostBack = False
            CType(item, IAttributeAccessor).SetAttribute("style", "height:18px; margin-top: -2px; cursor: pointer;")
            item.ImageUrl = "~/images/action3.png"
            item.HoveredImageUrl = "~/images/action3_hover.png"
            item.ExpandedImageUrl = "~/images/action3_expanded.png"
            item.Value = "RootMenu"
            __BuildControl__control32(item.Items)
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal collection As RadMenuItemCollection)
            collection.Add(__BuildControl__control31())
        End Sub

        ''' <summary>
        ''' Per-row Actions menu. Each row gets its own instance, and the ID "RadMenu1" is unique
        ''' per row only because the grid row acts as a naming container.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As RadMenu
            Dim menu As New RadMenu()
            menu.TemplateControl = Me
            menu.ApplyStyleSheetSkin(Me)
            menu.ID = "RadMenu1"
            menu.Skin = "Metro"
            ' The z-index of 10 lifts the opened submenu above neighbouring grid rows. The
            ' transparent colours let only the root icon show.
            CType(menu, IAttributeAccessor).SetAttribute("style", "padding-left: 15px; z-index: 10;")
            menu.BorderColor = System.Drawing.Color.Transparent
            menu.BackColor = System.Drawing.Color.Transparent
            menu.ForeColor = System.Drawing.Color.Transparent
            ' ClickToOpen means the submenu opens on click, not on hover. The 1 ms animation
            ' durations make it open and close almost at once.
            menu.ClickToOpen = True
            menu.ExpandAnimation.Duration = 1
            menu.CollapseAnimation.Duration = 1
            __BuildControl__control30(menu.Items)
            ' Every row's menu feeds the same base-class handler, RadMenu1_ItemClick. Any
            ' row-specific context has to come from the clicked item's grid row, because the menu
            ' items carry no row data.
            AddHandler menu.ItemClick, AddressOf RadMenu1_ItemClick
            Return menu
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As LiteralControl
            Dim lit As New LiteralControl(vbCrLf & "                    ")
            lit.TemplateControl = Me
            Return lit
        End Function

        ''' <summary>
        ''' Per-row content for the Actions column: whitespace, the menu, then whitespace.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control28())
            parser.AddParsedSubObject(__BuildControl__control29())
            parser.AddParsedSubObject(__BuildControl__control35())
        End Sub

        ''' <summary>
        ''' The Actions column has no DataField and filtering is off, so it gets no filter box and
        ''' is not sortable by data. The fixed 60px width fits the icon-sized root menu item.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control27), Nothing)
            column.UniqueName = "ActionsColumn"
            column.HeaderText = "Actions"
            column.AllowFiltering = False
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            column.ItemStyle.Width = New Unit(60.0, UnitType.Pixel)
            Return column
        End Function

        ''' <summary>
        ''' Title cell: newline and indent, the encoded title, then newline and indent again. The
        ''' two static strings surround the single bound slot.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(2, 1)
            lit.TemplateControl = Me
            lit.SetStaticString(0, vbCrLf & "            ")
            lit.SetStaticString(1, vbCrLf & "            ")
            AddHandler lit.DataBinding, AddressOf __DataBind__control38
            Return lit
        End Function

        ''' <summary>
        ''' Reads Title from the current row and HTML-encodes it, so a title such as "&lt;b&gt;"
        ''' shows as literal text.
        ''' </summary>
        Public Sub __DataBind__control38(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            target.SetDataBoundString(0, Convert.ToString(HttpUtility.HtmlEncode(Me.Eval("Title")), CultureInfo.CurrentCulture))
        End Sub

        ''' <summary>
        ''' Notes icon placed after the title text. Its ID "NotesImage" is the target of the tooltip
        ''' in the same template, so each row's tooltip attaches to that row's icon.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As Image
            Dim img As New Image()
            img.TemplateControl = Me
            img.ApplyStyleSheetSkin(Me)
            img.ID = "NotesImage"
            img.BorderWidth = New Unit(0.0, UnitType.Pixel)
            CType(img, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler img.DataBinding, AddressOf __DataBinding__control39
            Return img
        End Function

        ''' <summary>
        ''' Chooses the notes icon per row. The BindingContainer is the grid item for the row being
        ''' bound, and its DataItem is that row's record.
        ''' </summary>
        Public Sub __DataBinding__control39(ByVal sender As Object, ByVal e As EventArgs)
            Dim img As Image = CType(sender, Image)
            Dim Container As GridItem = CType(img.BindingContainer, GridItem)
            ' A row whose Notes text is non-empty gets comment.png; an empty value gets the spacer
            ' image.
            img.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(Container.DataItem, "Notes").ToString() Is DBNull.Value Or DataBinder.Eval(Container.DataItem, "Notes").ToString() = "", "~/images/spacer.gif", "~/images/comment.png"), CultureInfo.CurrentCulture)
            ' The icon is shown only when Notes is non-empty, Session("Notes_Visible") is not
            ' "False" and HideField("Notes") is not False. VB's Or does not short-circuit, so
            ' HideField runs for every row. For example, notes "call first" with Notes_Visible
            ' "True" and HideField returning True yields "true", and CBool turns that into
            ' visible.
            img.Visible = CBool(IIf(DataBinder.Eval(Container.DataItem, "Notes").ToString() Is DBNull.Value Or DataBinder.Eval(Container.DataItem, "Notes").ToString() = "" Or Session("Notes_Visible") = "False" Or HideField("Notes") = False, "false", "true"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As LiteralControl
            Dim lit As New LiteralControl(vbCrLf & "                ")
            lit.TemplateControl = Me
            Return lit
        End Function

        ''' <summary>
        ''' Tooltip body: the row's notes surrounded by whitespace.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control42() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(2, 1)
            lit.SetStaticString(0, vbCrLf & "                    ")
            lit.SetStaticString(1, vbCrLf & "                ")
            AddHandler lit.DataBinding, AddressOf __DataBind__control42
            Return lit
        End Function

        ''' <summary>
        ''' Converts Notes to a string and HTML-encodes it, so notes containing markup show as plain
        ''' text inside the tooltip.
        ''' </summary>
        Public Sub __DataBind__control42(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            target.SetDataBoundString(0, Convert.ToString(HttpUtility.HtmlEncode(Me.Eval("Notes").ToString()), CultureInfo.CurrentCulture))
        End Sub

        ''' <summary>
        ''' Notes tooltip stored under ID "RadToolTip1" in each row. It opens below the centre of
        ''' the notes icon and closes itself after 60000 ms, or 60 seconds.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As RadToolTip
            Dim tip As New RadToolTip()
            tip.TemplateControl = Me
            tip.ApplyStyleSheetSkin(Me)
            tip.ID = "RadToolTip1"
            tip.TargetControlID = "NotesImage"
            tip.RelativeTo = ToolTipRelativeDisplay.Element
            tip.Position = ToolTipPosition.BottomCenter
            tip.Skin = "Silk"
            tip.AutoCloseDelay = 60000
            Dim parser As IParserAccessor = tip
            parser.AddParsedSubObject(__BuildControl__control42())
            Return tip
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control43() As LiteralControl
            Dim lit As New LiteralControl(vbCrLf & "            ")
            lit.TemplateControl = Me
            Return lit
        End Function

        ''' <summary>
        ''' Order inside each Title cell: the title text, the notes icon, whitespace, the notes
        ''' tooltip, then whitespace.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control37(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control38())
            parser.AddParsedSubObject(__BuildControl__control39())
            parser.AddParsedSubObject(__BuildControl__control40())
            parser.AddParsedSubObject(__BuildControl__control41())
            parser.AddParsedSubObject(__BuildControl__control43())
        End Sub

        ''' <summary>
        ''' The Title column filters with Contains and posts back as soon as the filter text
        ''' changes. A filter of "mail" keeps rows whose title contains "mail" anywhere.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control37), Nothing)
            column.DataField = "Title"
            column.UniqueName = "Title"
            column.SortExpression = "Title"
            column.HeaderText = "Title"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ''' <summary>
        ''' UserName cell: the bound name between two whitespace runs.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control46() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(2, 1)
            lit.TemplateControl = Me
            lit.SetStaticString(0, vbCrLf & "            ")
            lit.SetStaticString(1, vbCrLf & "        ")
            AddHandler lit.DataBinding, AddressOf __DataBind__control46
            Return lit
        End Function

        Public Sub __DataBind__control46(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' The binding container is the grid row, so DataBinder.Eval against its DataItem reads
            ' this row's UserName.
            Dim Container As GridItem = CType(target.BindingContainer, GridItem)
            ' An empty UserName renders a raw "&nbsp;" so the cell keeps its height and borders.
            ' Only non-empty names go through HtmlEncode. IIf evaluates both branches either way.
            target.SetDataBoundString(0, Convert.ToString(IIf(DataBinder.Eval(Container.DataItem, "UserName").ToString() = "", "&nbsp;", HttpUtility.HtmlEncode(Me.Eval("UserName").ToString())), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control45(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control46())
        End Sub

        ''' <summary>
        ''' UserName column with left-aligned header and cells and Contains filtering applied on
        ''' each filter change. Unlike Title, no DataType is set here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control44() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control45), Nothing)
            column.UniqueName = "UserName"
            column.DataField = "UserName"
            column.SortExpression = "UserName"
            column.HeaderText = "User Name"
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ''' <summary>
        ''' Description cell: the bound description between two whitespace runs.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control49() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(2, 1)
            lit.TemplateControl = Me
            lit.SetStaticString(0, vbCrLf & "                ")
            lit.SetStaticString(1, vbCrLf & "            ")
            AddHandler lit.DataBinding, AddressOf __DataBind__control49
            Return lit
        End Function

        Public Sub __DataBind__control49(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim Container As GridItem = CType(target.BindingContainer, GridItem)
            ' An empty description becomes "&nbsp;" so the cell keeps its height. Any other text
            ' is HTML-encoded; for example "A & B" renders as "A &amp; B".
            target.SetDataBoundString(0, Convert.ToString(IIf(DataBinder.Eval(Container.DataItem, "Description").ToString() Is DBNull.Value Or DataBinder.Eval(Container.DataItem, "Description").ToString() = "", "&nbsp;", HttpUtility.HtmlEncode(Me.Eval("Description"))), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control48(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control49())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control50(ByVal style As TableItemStyle)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control47() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control48), Nothing)
            column.DataField = "Description"
            column.UniqueName = "Description"
            column.SortExpression = "Description"
            column.HeaderText = "Description"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            __BuildControl__control50(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' The SiteLocation cell has no static text; it renders only the bound value.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control53() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(1, 1)
            lit.TemplateControl = Me
            AddHandler lit.DataBinding, AddressOf __DataBind__control53
            Return lit
        End Function

        ''' <summary>
        ''' Reads SiteLocation for the row and HTML-encodes it before output.
        ''' </summary>
        Public Sub __DataBind__control53(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            target.SetDataBoundString(0, Convert.ToString(HttpUtility.HtmlEncode(Me.Eval("SiteLocation")), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control52(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control53())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control54(ByVal style As TableItemStyle)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control51() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control52), Nothing)
            column.DataField = "SiteLocation"
            column.UniqueName = "SiteLocation"
            column.SortExpression = "SiteLocation"
            column.HeaderText = "Site Location"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            __BuildControl__control54(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' Wraps the masked password in a full-width div; the opening and closing div tags are the
        ''' two static strings around the bound slot.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control57() As DataBoundLiteralControl
            Dim lit As New DataBoundLiteralControl(2, 1)
            lit.TemplateControl = Me
            lit.SetStaticString(0, vbCrLf & "                <div style=""width: 100%;"">" & vbCrLf & "                    ")
            lit.SetStaticString(1, vbCrLf & "                </div>" & vbCrLf & "            ")
            AddHandler lit.DataBinding, AddressOf __DataBind__control57
            Return lit
        End Function

        ''' <summary>
        ''' The raw Password value is converted with CStr and passed to the base-class MaskPassword,
        ''' and the cell shows whatever that returns, not the stored value.
        ''' </summary>
        Public Sub __DataBind__control57(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            target.SetDataBoundString(0, Convert.ToString(MaskPassword(CStr(Me.Eval("Password"))), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control56(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control57())
        End Sub

        ''' <summary>
        ''' Password column. AllowFiltering is False, so no filter box is shown for it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control55() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control56), Nothing)
            column.HeaderText = "Password"
            column.UniqueName = "Password"
            column.DataField = "Password"
            column.AllowFiltering = False
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ''' <summary>
        ''' Tick icon for the View column. Its ID repeats in every row, kept apart by the row naming
        ''' container.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control60() As Image
            Dim img As New Image()
            img.TemplateControl = Me
            img.ApplyStyleSheetSkin(Me)
            img.ID = "ViewPermissionsImage"
            img.BorderWidth = New Unit(0.0, UnitType.Pixel)
            CType(img, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler img.DataBinding, AddressOf __DataBinding__control60
            Return img
        End Function

        ''' <summary>
        ''' Shows the tick only when this row's Permissions value equals "V".
        ''' </summary>
        Public Sub __DataBinding__control60(ByVal sender As Object, ByVal e As EventArgs)
            Dim img As Image = CType(sender, Image)
            Dim Container As GridItem = CType(img.BindingContainer, GridItem)
            ' "V" gives yes.png here and the spacer in the Modify column. "M" gives the reverse,
            ' and any other value gives spacers in both.
            img.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(Container.DataItem, "Permissions") = "V", "~/images/yes.png", "~/images/spacer.gif"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control59(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control60())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control61(ByVal style As TableItemStyle)
        End Sub

        ''' <summary>
        ''' View column bound to Permissions. It shares that DataField with the Modify column, so
        ''' its UniqueName "ViewPermissions" is what tells the two apart. Filtering and reordering
        ''' are off, and the header is 80px wide.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control58() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control59), Nothing)
            column.DataField = "Permissions"
            column.UniqueName = "ViewPermissions"
            column.SortExpression = "Permissions"
            column.HeaderText = "View"
            column.HeaderTooltip = "Read only access to passwords"
            column.DataType = GetType(String)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            column.HeaderStyle.Width = New Unit(80.0, UnitType.Pixel)
            column.AllowFiltering = False
            column.Reorderable = False
            __BuildControl__control61(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control64() As Image
            Dim img As New Image()
            img.TemplateControl = Me
            img.ApplyStyleSheetSkin(Me)
            img.ID = "ModifyPermissionsImage"
            img.BorderWidth = New Unit(0.0, UnitType.Pixel)
            CType(img, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler img.DataBinding, AddressOf __DataBinding__control64
            Return img
        End Function

        ''' <summary>
        ''' Shows the Modify tick only when Permissions equals "M"; a row can show a tick in only
        ''' one of the View and Modify columns.
        ''' </summary>
        Public Sub __DataBinding__control64(ByVal sender As Object, ByVal e As EventArgs)
            Dim img As Image = CType(sender, Image)
            Dim Container As GridItem = CType(img.BindingContainer, GridItem)
            img.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(Container.DataItem, "Permissions") = "M", "~/images/yes.png", "~/images/spacer.gif"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control63(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control64())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control65(ByVal style As TableItemStyle)
        End Sub

        ''' <summary>
        ''' Modify column, also bound to Permissions but named "ModifyPermissions". It is 85px wide,
        ''' and filtering and reordering are off.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control62() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control63), Nothing)
            column.DataField = "Permissions"
            column.UniqueName = "ModifyPermissions"
            column.SortExpression = "Permissions"
            column.HeaderText = "Modify"
            column.HeaderTooltip = "Add, edit & delete passwords"
            column.DataType = GetType(String)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            column.HeaderStyle.Width = New Unit(85.0, UnitType.Pixel)
            column.AllowFiltering = False
            column.Reorderable = False
            __BuildControl__control65(column.ItemStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control68() As LiteralControl
            Dim lit As New LiteralControl(vbCrLf & "            ")
            lit.TemplateControl = Me
            Return lit
        End Function

        ''' <summary>
        ''' Expiry indicator image placed in the Expires column for each row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control69() As Image
            Dim img As New Image()
            img.TemplateControl = Me
            img.ApplyStyleSheetSkin(Me)
            img.ID = "ExpiresAtImage"
            img.BorderWidth = New Unit(0.0, UnitType.Pixel)
            CType(img, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler img.DataBinding, AddressOf __DataBinding__control69
            Return img
        End Function

        ''' <summary>
        ''' Shows expires_at.png when AccessExpiresAt has any text, otherwise the spacer. A row with
        ''' an expiry time gets the icon, and a row whose value converts to empty text gets none.
        ''' </summary>
        Public Sub __DataBinding__control69(ByVal sender As Object, ByVal e As EventArgs)
            Dim img As Image = CType(sender, Image)
            Dim Container As GridItem = CType(img.BindingContainer, GridItem)
            img.ImageUrl = Convert.ToString(IIf(Not (DataBinder.Eval(Container.DataItem, "AccessExpiresAt").ToString() = ""), "~/images/expires_at.png", "~/images/spacer.gif"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control70() As LiteralControl
            Dim lit As New LiteralControl(vbCrLf & "        ")
            lit.TemplateControl = Me
            Return lit
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control67(ByVal ctrl As Control)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control68())
            parser.AddParsedSubObject(__BuildControl__control69())
            parser.AddParsedSubObject(__BuildControl__control70())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control71(ByVal style As TableItemStyle)
        End Sub

        ''' <summary>
        ''' Expires column. Only an icon is shown; the time itself is not rendered in the cell. It
        ''' is sortable by AccessExpiresAt, and filtering and reordering are off.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control66() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control67), Nothing)
            column.DataField = "AccessExpiresAt"
            column.UniqueName = "AccessExpiresAt"
            column.SortExpression = "AccessExpiresAt"
            column.HeaderText = "Expires"
            column.HeaderTooltip = "At what time will access be removed from the individual Password"
            column.DataType = GetType(String)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            column.HeaderStyle.Width = New Unit(80.0, UnitType.Pixel)
            column.AllowFiltering = False
            column.Reorderable = False
            __BuildControl__control71(column.ItemStyle)
            Return column
        End Function

        ''' <summary>
        ''' Column order as shown left to right: hidden PasswordID, Actions, Title, UserName,
        ''' Description, SiteLocation, Password, View, Modify, Expires.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal columns As GridColumnCollection)
            columns.Add(__BuildControl__control22())
            columns.Add(__BuildControl__control26())
            columns.Add(__BuildControl__control36())
            columns.Add(__BuildControl__control44())
            columns.Add(__BuildControl__control47())
            columns.Add(__BuildControl__control51())
            columns.Add(__BuildControl__control55())
            columns.Add(__BuildControl__control58())
            columns.Add(__BuildControl__control62())
            columns.Add(__BuildControl__control66())
        End Sub

        ''' <summary>
        ''' Configures the master table: the data keys, the advanced pager mode, then the columns.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control20(ByVal tableView As GridTableView)
            ' These values are kept per row on the server and can be read from a grid item by key
            ' name. Permissions is included here but left out of the client list below.
            tableView.DataKeyNames = New String() {"PasswordID", "Title", "Description", "Permissions", "AccessExpiresAt"}
            ' These keys are sent to the browser with each row, so client script can read
            ' PasswordID, Title, Description and AccessExpiresAt but not Permissions.
            tableView.ClientDataKeyNames = New String() {"PasswordID", "Title", "Description", "AccessExpiresAt"}
            tableView.PagerStyle.Mode = GridPagerMode.Advanced
            __BuildControl__control21(tableView.Columns)
        End Sub

        ''' <summary>
        ''' Case-insensitive grouping settings also make the column filters ignore case, so a
        ''' Contains filter of "MAIL" matches "mail".
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control72(ByVal settings As GridGroupingSettings)
            settings.CaseSensitive = False
        End Sub

        ''' <summary>
        ''' Row selection is off; rows only show the hover style.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control74(ByVal selecting As GridSelecting)
            selecting.AllowRowSelect = False
        End Sub

        ''' <summary>
        ''' Columns can be resized and auto-fitted, but rows cannot. Resizing does not change the
        ''' grid's total width, is not clipped, and is applied on release rather than live.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control75(ByVal resizing As GridResizing)
            resizing.AllowResizeToFit = True
            resizing.AllowColumnResize = True
            resizing.AllowRowResize = False
            resizing.ResizeGridOnColumnResize = False
            resizing.ClipCellContentOnResize = False
            resizing.EnableRealTimeResize = False
        End Sub

        ''' <summary>
        ''' Columns may be dragged to new positions, except View, Modify and Expires, which are
        ''' marked not reorderable.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control73(ByVal settings As GridClientSettings)
            settings.AllowColumnsReorder = True
            ' With client-side reordering off, a column drop posts back and the server rebuilds
            ' the order. Reorder mode shifts the columns in between, while swap would exchange the
            ' two.
            settings.ReorderColumnsOnClient = False
            settings.ColumnsReorderMethod = GridClientSettings.GridColumnsReorderMethod.Reorder
            settings.EnableRowHoverStyle = True
            __BuildControl__control74(settings.Selecting)
            __BuildControl__control75(settings.Resizing)
        End Sub

        ''' <summary>
        ''' The filter menu collapses with an OutQuint easing over 200 ms.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control77(ByVal animation As AnimationSettings)
            animation.Type = AnimationType.OutQuint
            animation.Duration = 200
        End Sub

        ''' <summary>
        ''' The filter drop-down uses the Metro skin to match the grid and menus.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control76(ByVal filterMenu As GridFilterMenu)
            filterMenu.Skin = "Metro"
            filterMenu.EnableTheming = True
            __BuildControl__control77(filterMenu.CollapseAnimation)
        End Sub

        ''' <summary>
        ''' Password grid stored in RadGrid1. Columns are declared explicitly, so
        ''' AutoGenerateColumns is off and fields in the data that are not listed here are not
        ''' shown.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlRadGrid1() As RadGrid
            Dim grid As New RadGrid()
            RadGrid1 = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "RadGrid1"
            grid.AllowPaging = True
            grid.AllowSorting = True
            grid.Skin = "Metro"
            grid.AutoGenerateColumns = False
            CType(grid, IAttributeAccessor).SetAttribute("AllowColumnResize", "True")
            ' Ten rows per page is the starting size; the combo box items below offer 10 to 50 or
            ' all rows.
            grid.PageSize = 10
            grid.ShowStatusBar = True
            ' With LINQ expressions off, the grid builds its filter and sort expressions in its
            ' non-LINQ form.
            grid.EnableLinqExpressions = False
            grid.AllowFilteringByColumn = True
            ' The master table is configured first, then grouping, client settings and the filter
            ' menu. Each helper writes into a sub-object the grid already owns.
            __BuildControl__control20(grid.MasterTableView)
            __BuildControl__control72(grid.GroupingSettings)
            __BuildControl__control73(grid.ClientSettings)
            __BuildControl__control76(grid.FilterMenu)
            Return grid
        End Function

        ''' <summary>
        ''' Opens the div holding the return link and the grid-layout actions, 8px below the grid.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control78() As LiteralControl
            Return New LiteralControl(vbCrLf & "    <div style=""margin-top: 8px;"">" & vbCrLf & "        ")
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control79() As LiteralControl
            Return New LiteralControl("Return to Password Lists")
        End Function

        ''' <summary>
        ''' Link back to the password lists, stored in ReturnButton. Its only child is the link
        ''' text.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlReturnButton() As LinkButton
            Dim button As New LinkButton()
            ReturnButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "ReturnButton"
            button.CssClass = "stLink"
            ' CausesValidation is False, so leaving the page does not run any validators first.
            button.CausesValidation = False
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(__BuildControl__control79())
            Return button
        End Function

        ''' <summary>
        ''' Non-breaking " | " separator between the return link and the grid-layout combo.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control80() As LiteralControl
            Return New LiteralControl("&nbsp;|&nbsp;" & vbCrLf & "        ")
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control81() As LiteralControl
            Return New LiteralControl(vbCrLf & "            ")
        End Function

        ''' <summary>
        ''' First item, shown in italics. It has no Value, so it works as a prompt rather than an
        ''' action.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control83() As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Grid Layout Actions..."
            item.Font.Italic = True
            Return item
        End Function

        ''' <summary>
        ''' "Save" is the value for the save-layout action; the other items carry row counts.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control84() As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Save Grid Layout"
            item.Value = "Save"
            item.ImageUrl = "/images/black-save-16.png"
            Return item
        End Function

        ''' <summary>
        ''' Items with values 10 to 50 carry the page size as text. The image paths are
        ''' root-relative, not "~/" paths.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control85() As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 10 Records"
            item.Value = "10"
            item.ImageUrl = "/images/black-bars-10-16.png"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control86() As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 20 Records"
            item.Value = "20"
            item.ImageUrl = "/images/black-bars-20-16.png"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control87() As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 30 Records"
            item.Value = "30"
            item.ImageUrl = "/images/black-bars-30-16.png"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control88() As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 40 Records"
            item.Value = "40"
            item.ImageUrl = "/images/black-bars-40-16.png"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control89() As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to 50 Records"
            item.Value = "50"
            item.ImageUrl = "/images/black-bars-50-16.png"
            Return item
        End Function

        ''' <summary>
        ''' Value "0" stands for all records. GridActionsIndexChanging checks for exactly this
        ''' string before asking the user to confirm.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control90() As RadComboBoxItem
            Dim item As New RadComboBoxItem()
            item.ApplyStyleSheetSkin(Me)
            item.Text = "Reset to All Records"
            item.Value = "0"
            item.ImageUrl = "/images/black-bars-all-16.png"
            Return item
        End Function

        ''' <summary>
        ''' Item order in the drop-down: prompt, Save, the five fixed sizes from 10 to 50, then All.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control82(ByVal collection As RadComboBoxItemCollection)
            collection.Add(__BuildControl__control83())
            collection.Add(__BuildControl__control84())
            collection.Add(__BuildControl__control85())
            collection.Add(__BuildControl__control86())
            collection.Add(__BuildControl__control87())
            collection.Add(__BuildControl__control88())
            collection.Add(__BuildControl__control89())
            collection.Add(__BuildControl__control90())
        End Sub

        ''' <summary>
        ''' Grid-layout combo box stored in GridActionsComboBox, 160px wide.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlGridActionsComboBox() As RadComboBox
            Dim combo As New RadComboBox()
            GridActionsComboBox = combo
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = "GridActionsComboBox"
            combo.Skin = "Metro"
            combo.Width = New Unit(160.0, UnitType.Pixel)
            ' AutoPostBack sends every accepted selection to the server. Because the combo sits
            ' inside MainPanel, that postback goes through AJAX.
            combo.AutoPostBack = True
            ' The client hook runs before the selection changes, so cancelling it for "All
            ' Records" stops the postback entirely.
            combo.OnClientSelectedIndexChanging = "GridActionsIndexChanging"
            __BuildControl__control82(combo.Items)
            Return combo
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control91() As LiteralControl
            Return New LiteralControl(vbCrLf & "        ")
        End Function

        ''' <summary>
        ''' Server-side div stored in GridActions that holds the combo box; inline display keeps it
        ''' on the same line as the return link.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlGridActions() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            GridActions = div
            div.ID = "GridActions"
            CType(div, IAttributeAccessor).SetAttribute("style", "display:inline;")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(__BuildControl__control81())
            parser.AddParsedSubObject(__BuildControlGridActionsComboBox())
            parser.AddParsedSubObject(__BuildControl__control91())
            Return div
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control92() As LiteralControl
            ' Closes three divs, in this order: the margin-top div, paddingContainer and
            ' innerPageContainer.
            Return New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    </div>" & vbCrLf & "            </div>" & vbCrLf & "    ")
        End Function

        ''' <summary>
        ''' AJAX panel stored in MainPanel that holds everything from the title down to the combo
        ''' box, sized to 100% of its container.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlMainPanel() As RadAjaxPanel
            Dim panel As New RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            panel.Width = New Unit(100.0, UnitType.Percentage)
            panel.Height = New Unit(100.0, UnitType.Percentage)
            panel.CssClass = "mainPanel"
            ' Children go in reading order: title markup, icon, instructions, list heading, grid,
            ' return link, separator, then the combo box. Moving a builder call here moves that
            ' content on the page.
            Dim parser As IParserAccessor = panel
            parser.AddParsedSubObject(__BuildControl__control17())
            parser.AddParsedSubObject(__BuildControlImage2())
            parser.AddParsedSubObject(__BuildControl__control18())
            parser.AddParsedSubObject(__BuildControlRadCodeBlock2())
            parser.AddParsedSubObject(__BuildControl__control19())
            parser.AddParsedSubObject(__BuildControlRadGrid1())
            parser.AddParsedSubObject(__BuildControl__control78())
            parser.AddParsedSubObject(__BuildControlReturnButton())
            parser.AddParsedSubObject(__BuildControl__control80())
            parser.AddParsedSubObject(__BuildControlGridActions())
            parser.AddParsedSubObject(__BuildControl__control92())
            Return panel
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control93() As LiteralControl
            ' Closes outerPageContainer, which was opened before the panel and sits outside it.
            Return New LiteralControl(vbCrLf & "    </div>" & vbCrLf & vbCrLf & "    " & vbCrLf & "    ")
        End Function

        ''' <summary>
        ''' Server form stored in form1. The script manager comes before the AJAX manager and panel,
        ''' because AJAX controls look for it when they initialise.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim htmlForm As New HtmlForm()
            form1 = htmlForm
            htmlForm.ID = "form1"
            Dim parser As IParserAccessor = htmlForm
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControlRadScriptManager1())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControlRadAjaxManager1())
            parser.AddParsedSubObject(__BuildControl__control16())
            parser.AddParsedSubObject(__BuildControlMainPanel())
            parser.AddParsedSubObject(__BuildControl__control93())
            Return htmlForm
        End Function

        ''' <summary>
        ''' Closes the body and html elements opened by __BuildControl__control9 and
        ''' __BuildControl__control2.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control94() As LiteralControl
            Return New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>")
        End Function

        ''' <summary>
        ''' Builds the whole page: the doctype and html opening, the head, the body opening, the
        ''' form, then the closing tags.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal ctrl As passwords_shared_requestpasswords_aspx)
            ' View state is encrypted on every request, whatever the individual controls ask for.
            ctrl.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            ' Culture is initialised before any child control is built, so the culture-sensitive
            ' Convert.ToString calls in the binding handlers use the request's culture.
            Me.InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control2())
            parser.AddParsedSubObject(__BuildControlHead1())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControlform1())
            parser.AddParsedSubObject(__BuildControl__control94())
        End Sub

        ''' <summary>
        ''' Order matters: the base initialisation runs first, and the resource pointer is set
        ''' before the tree is built, since render delegates read it by offset. File dependencies
        ''' are added after the tree is built, and request validation is switched on last.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' ValidateInput does not check anything at this point; it marks the form, query string
            ' and cookie collections so that each is checked for dangerous content when code first
            ' reads it.
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' The framework uses this fixed value to identify the page type when checking view state,
        ''' so it has to match between the request that rendered the page and its postback.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -846336949
        End Function

        ''' <summary>
        ''' Passes the request straight to the base page's processing pipeline.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
