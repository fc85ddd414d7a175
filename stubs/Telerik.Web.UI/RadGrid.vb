' Stand-in for the grid of Telerik UI for ASP.NET AJAX, written from the page's calls: plain
' server-rendered HTML and full postbacks. It binds through NeedDataSource, builds one item per row
' from the template columns, pages, sorts and filters a DataView, and keeps that state in view state.
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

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

    Public Enum GridPagerMode
        Advanced
    End Enum

    Public Class RadGrid
        Inherits WebControl
        Implements INamingContainer, IPostBackEventHandler

        ' {0} is the bracketed column, {1} the quoted value and {2} the value with LIKE wildcards escaped.
        Private Shared ReadOnly FilterExpressions As New Dictionary(Of GridKnownFunction, String) From {
            {GridKnownFunction.Contains, "{0} LIKE '%{2}%'"},
            {GridKnownFunction.DoesNotContain, "NOT ({0} LIKE '%{2}%')"},
            {GridKnownFunction.StartsWith, "{0} LIKE '{2}%'"},
            {GridKnownFunction.EndsWith, "{0} LIKE '%{2}'"},
            {GridKnownFunction.EqualTo, "{0} = '{1}'"},
            {GridKnownFunction.NotEqualTo, "{0} <> '{1}'"},
            {GridKnownFunction.GreaterThan, "{0} > '{1}'"},
            {GridKnownFunction.LessThan, "{0} < '{1}'"},
            {GridKnownFunction.GreaterThanOrEqualTo, "{0} >= '{1}'"},
            {GridKnownFunction.LessThanOrEqualTo, "{0} <= '{1}'"}}

        Private rebindPending As Boolean

        Public Event NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs)
        Public Event ItemDataBound(sender As Object, e As GridItemEventArgs)

        Public ReadOnly Property MasterTableView As New GridTableView()
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings()
        Public ReadOnly Property ClientSettings As New GridClientSettings()
        Public ReadOnly Property FilterMenu As New GridFilterMenu()
        Public Property DataSource As Object
        Public Property Skin As String
        ''' <summary>
        ''' Ignored here: only the columns added to MasterTableView.Columns are ever shown, and the
        ''' default is False. Telerik defaults to True and generates columns from the data source.
        ''' </summary>
        Public Property AutoGenerateColumns As Boolean
        Public Property ShowStatusBar As Boolean
        Public Property EnableLinqExpressions As Boolean
        Public Property AllowFilteringByColumn As Boolean
        Public Property AllowSorting As Boolean

        Public Property AllowPaging As Boolean
            Get
                Return If(ViewState("AllowPaging"), False)
            End Get
            Set(value As Boolean)
                ViewState("AllowPaging") = value
            End Set
        End Property

        Public Property PageSize As Integer
            Get
                Return If(ViewState("PageSize"), 10)
            End Get
            Set(value As Integer)
                ViewState("PageSize") = value
            End Set
        End Property

        Public Property CurrentPageIndex As Integer
            Get
                Return If(ViewState("CurrentPageIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("CurrentPageIndex") = value
            End Set
        End Property

        Private Property SortExpression As String
            Get
                Return If(ViewState("SortExpression"), "")
            End Get
            Set(value As String)
                ViewState("SortExpression") = value
            End Set
        End Property

        Public Sub Rebind()
            rebindPending = True
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            If rebindPending OrElse Not Page.IsPostBack Then BindItems()
        End Sub

        ' Rebuilds the items of the last binding after a postback, so that their controls get back
        ' their view state and can raise events.
        Protected Overrides Sub CreateChildControls()
            Controls.Clear()
            For i As Integer = 0 To MasterTableView.DataKeyValues.Count - 1
                CreateItem(i, Nothing)
            Next
        End Sub

        Private Sub BindItems()
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs())
            ' Only a DataTable works as DataSource in this stub; anything else fails the cast.
            ' Telerik also binds DataViews, lists, arrays and other IEnumerable sources.
            Dim view As New DataView(DirectCast(DataSource, DataTable))
            view.Table.CaseSensitive = GroupingSettings.CaseSensitive
            ' Only the ten functions in FilterExpressions filter rows, and only with a non-empty
            ' value. Between, NotBetween, IsEmpty, NotIsEmpty, IsNull and NotIsNull are skipped,
            ' so choosing them shows every row, unlike Telerik, which applies them, the empty and
            ' null tests even with no value typed.
            view.RowFilter = String.Join(" AND ", From column In MasterTableView.Columns
                                                  Where column.CurrentFilterValue <> "" AndAlso FilterExpressions.ContainsKey(column.CurrentFilterFunction)
                                                  Select String.Format(FilterExpressions(column.CurrentFilterFunction), "[" & column.DataField & "]",
                                                      column.CurrentFilterValue.Replace("'", "''"), Regex.Replace(column.CurrentFilterValue.Replace("'", "''"), "[\[\]*%]", "[$0]")))
            view.Sort = SortExpression
            ViewState("RowCount") = view.Count
            Dim first As Integer = 0
            Dim count As Integer = view.Count
            If AllowPaging Then
                CurrentPageIndex = Math.Max(0, Math.Min(CurrentPageIndex, (view.Count - 1) \ PageSize))
                first = CurrentPageIndex * PageSize
                count = Math.Min(PageSize, view.Count - first)
            End If
            Controls.Clear()
            ClearChildViewState()
            MasterTableView.DataKeyValues.Clear()
            For i As Integer = 0 To count - 1
                Dim row As DataRowView = view(first + i)
                Dim keys As New Hashtable()
                For Each name As String In MasterTableView.DataKeyNames
                    keys(name) = row(name)
                Next
                MasterTableView.DataKeyValues.Add(keys)
                Dim item As GridDataItem = CreateItem(i, row)
                item.DataBind()
                RaiseEvent ItemDataBound(Me, New GridItemEventArgs(item))
            Next
            ChildControlsCreated = True
        End Sub

        Private Function CreateItem(index As Integer, dataItem As Object) As GridDataItem
            Dim item As New GridDataItem(MasterTableView, index, dataItem)
            item.ID = "i" & index
            item.CssClass = If(index Mod 2 = 0, "rgRow", "rgAltRow")
            For Each column As GridTemplateColumn In MasterTableView.Columns
                Dim cell As New TableCell()
                cell.ApplyStyle(column.ItemStyle)
                column.ItemTemplate.InstantiateIn(cell)
                item.Cells.Add(cell)
            Next
            Controls.Add(item)
            Return item
        End Function

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim command As String() = eventArgument.Split("$"c)
            Select Case command(0)
                Case "Sort"
                    Dim field As String = MasterTableView.GetColumn(command(1)).SortExpression
                    ' Each click on a header toggles between ASC and DESC and never returns to
                    ' unsorted. In Telerik, natural sort is on by default, so a third click on the
                    ' same column clears the sort.
                    SortExpression = field & If(SortExpression = field & " ASC", " DESC", " ASC")
                Case "Page"
                    CurrentPageIndex = CInt(command(1))
                Case "Filter"
                    For Each column As GridTemplateColumn In MasterTableView.Columns
                        Dim value As String = Page.Request.Form(UniqueID & "$Filter$" & column.UniqueName)
                        If value IsNot Nothing Then
                            column.CurrentFilterValue = value.Trim()
                            column.CurrentFilterFunction = [Enum].Parse(GetType(GridKnownFunction), Page.Request.Form(UniqueID & "$Function$" & column.UniqueName))
                        End If
                    Next
                    CurrentPageIndex = 0
            End Select
            Rebind()
        End Sub

        Protected Overrides Function SaveViewState() As Object
            ViewState("Columns") = (From column In MasterTableView.Columns
                                    Select CObj(New Triplet(column.Visible, column.CurrentFilterValue, CInt(column.CurrentFilterFunction)))).ToArray()
            ViewState("DataKeyValues") = MasterTableView.DataKeyValues
            Return MyBase.SaveViewState()
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            MyBase.LoadViewState(savedState)
            Dim columns As Object() = ViewState("Columns")
            For i As Integer = 0 To columns.Length - 1
                MasterTableView.Columns(i).Visible = columns(i).First
                MasterTableView.Columns(i).CurrentFilterValue = columns(i).Second
                MasterTableView.Columns(i).CurrentFilterFunction = columns(i).Third
            Next
            MasterTableView.DataKeyValues.AddRange(ViewState("DataKeyValues"))
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            Dim shown As GridTemplateColumn() = MasterTableView.Columns.Where(Function(column) column.Visible).ToArray()
            writer.AddAttribute("id", ClientID)
            writer.AddAttribute("class", "RadGrid RadGrid_" & Skin)
            writer.RenderBeginTag("div")
            writer.AddAttribute("class", "rgMasterTable")
            writer.RenderBeginTag("table")
            writer.RenderBeginTag("thead")
            writer.RenderBeginTag("tr")
            For Each column As GridTemplateColumn In shown
                If column.HeaderTooltip <> "" Then writer.AddAttribute("title", column.HeaderTooltip)
                writer.AddAttribute("class", "rgHeader")
                column.HeaderStyle.AddAttributesToRender(writer)
                writer.RenderBeginTag("th")
                If AllowSorting AndAlso column.SortExpression <> "" Then
                    writer.AddAttribute("href", Page.ClientScript.GetPostBackClientHyperlink(Me, "Sort$" & column.UniqueName))
                    writer.RenderBeginTag("a")
                    writer.WriteEncodedText(column.HeaderText)
                    writer.RenderEndTag()
                    If SortExpression.StartsWith(column.SortExpression & " ") Then writer.Write(If(SortExpression.EndsWith(" ASC"), " &#9650;", " &#9660;"))
                Else
                    writer.WriteEncodedText(column.HeaderText)
                End If
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
            If AllowFilteringByColumn Then RenderFilterRow(writer, shown)
            writer.RenderEndTag()
            writer.RenderBeginTag("tbody")
            For Each item As GridDataItem In Controls
                For i As Integer = 0 To item.Cells.Count - 1
                    item.Cells(i).Visible = MasterTableView.Columns(i).Visible
                Next
                item.RenderControl(writer)
            Next
            If Controls.Count = 0 Then
                writer.Write("<tr class=""rgNoRecords""><td colspan=""" & shown.Length & """>No records to display.</td></tr>")
            End If
            writer.RenderEndTag()
            If AllowPaging Then RenderPager(writer, shown.Length)
            writer.RenderEndTag()
            writer.RenderEndTag()
        End Sub

        Private Sub RenderFilterRow(writer As HtmlTextWriter, shown As GridTemplateColumn())
            Dim postBack As String = Page.ClientScript.GetPostBackEventReference(Me, "Filter")
            writer.AddAttribute("class", "rgFilterRow")
            writer.RenderBeginTag("tr")
            For Each column As GridTemplateColumn In shown
                writer.RenderBeginTag("td")
                If column.AllowFiltering Then
                    writer.AddAttribute("type", "text")
                    writer.AddAttribute("name", UniqueID & "$Filter$" & column.UniqueName)
                    writer.AddAttribute("value", column.CurrentFilterValue)
                    If column.AutoPostBackOnFilter Then writer.AddAttribute("onchange", postBack)
                    writer.RenderBeginTag("input")
                    writer.RenderEndTag()
                    writer.AddAttribute("name", UniqueID & "$Function$" & column.UniqueName)
                    writer.AddAttribute("onchange", postBack)
                    writer.RenderBeginTag("select")
                    For Each item As RadMenuItem In FilterMenu.Items
                        writer.Write("<option" & If(item.Text = column.CurrentFilterFunction.ToString(), " selected=""selected""", "") & ">" & HttpUtility.HtmlEncode(item.Text) & "</option>")
                    Next
                    writer.RenderEndTag()
                End If
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub

        ''' <summary>
        ''' PagerStyle.Mode is ignored: this stub always writes a numbered link for every page.
        ''' Telerik's Advanced pager also shows next and previous buttons, a page-number box and a
        ''' page-size box.
        ''' </summary>
        Private Sub RenderPager(writer As HtmlTextWriter, columnCount As Integer)
            Dim rowCount As Integer = If(ViewState("RowCount"), 0)
            Dim pageCount As Integer = Math.Max(1, Math.Ceiling(rowCount / PageSize))
            writer.Write("<tfoot><tr class=""rgPager""><td colspan=""" & columnCount & """>Page ")
            For i As Integer = 0 To pageCount - 1
                If i = CurrentPageIndex Then
                    writer.Write("<span class=""rgCurrentPage"">" & (i + 1) & "</span> ")
                Else
                    writer.Write("<a href=""" & Page.ClientScript.GetPostBackClientHyperlink(Me, "Page$" & i) & """>" & (i + 1) & "</a> ")
                End If
            Next
            writer.Write("of " & pageCount & ", " & rowCount & " items</td></tr></tfoot>")
        End Sub

    End Class

    Public Class GridTableView
        Public Property DataKeyNames As String()
        Public Property ClientDataKeyNames As String()
        Public ReadOnly Property PagerStyle As New GridPagerStyle()
        Public ReadOnly Property Columns As New GridColumnCollection()

        ' One Hashtable of DataKeyNames values for each item of the current page, by ItemIndex.
        Public ReadOnly Property DataKeyValues As New ArrayList()

        Public Function GetColumn(columnUniqueName As String) As GridTemplateColumn
            Return Columns.First(Function(column) column.UniqueName = columnUniqueName)
        End Function
    End Class

    Public Class GridColumnCollection
        Inherits Collection(Of GridTemplateColumn)
    End Class

    Public Class GridTemplateColumn
        Public Property ItemTemplate As ITemplate
        Public Property DataField As String
        Public Property UniqueName As String
        Public Property SortExpression As String = ""
        Public Property HeaderText As String
        Public Property HeaderTooltip As String
        Public Property DataType As Type
        Public Property Visible As Boolean = True
        Public Property AllowFiltering As Boolean = True
        Public Property AutoPostBackOnFilter As Boolean
        Public Property CurrentFilterFunction As GridKnownFunction
        Public Property CurrentFilterValue As String = ""
        Public Property Reorderable As Boolean = True
        Public ReadOnly Property ItemStyle As New TableItemStyle()
        Public ReadOnly Property HeaderStyle As New TableItemStyle()
    End Class

    Public Class GridItem
        Inherits TableRow
        Implements INamingContainer, IDataItemContainer

        Public Sub New(ownerTableView As GridTableView, itemIndex As Integer, dataItem As Object)
            Me.OwnerTableView = ownerTableView
            Me.ItemIndex = itemIndex
            Me.DataItem = dataItem
        End Sub

        Public ReadOnly Property OwnerTableView As GridTableView
        Public ReadOnly Property ItemIndex As Integer Implements IDataItemContainer.DataItemIndex, IDataItemContainer.DisplayIndex
        Public ReadOnly Property DataItem As Object Implements IDataItemContainer.DataItem
    End Class

    Public Class GridEditableItem
        Inherits GridItem

        Public Sub New(ownerTableView As GridTableView, itemIndex As Integer, dataItem As Object)
            MyBase.New(ownerTableView, itemIndex, dataItem)
        End Sub

        Public Function GetDataKeyValue(keyName As String) As Object
            Return DirectCast(OwnerTableView.DataKeyValues(ItemIndex), Hashtable)(keyName)
        End Function
    End Class

    Public Class GridDataItem
        Inherits GridEditableItem

        Public Sub New(ownerTableView As GridTableView, itemIndex As Integer, dataItem As Object)
            MyBase.New(ownerTableView, itemIndex, dataItem)
        End Sub

        ''' <summary>The cell of the column with this UniqueName.</summary>
        Default Public ReadOnly Property Item(columnUniqueName As String) As TableCell
            Get
                Return Cells(OwnerTableView.Columns.IndexOf(OwnerTableView.GetColumn(columnUniqueName)))
            End Get
        End Property
    End Class

    Public Class GridItemEventArgs
        Inherits EventArgs

        Public Sub New(item As GridItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As GridItem
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>The grid's filter-function list: it starts with every GridKnownFunction name.</summary>
    Public Class GridFilterMenu
        Public Property Skin As String
        Public Property EnableTheming As Boolean
        Public ReadOnly Property CollapseAnimation As New AnimationSettings()
        Public ReadOnly Property Items As New RadMenuItemCollection(Nothing)

        Public Sub New()
            For Each name As String In [Enum].GetNames(GetType(GridKnownFunction))
                Items.Add(New RadMenuItem() With {.Text = name})
            Next
        End Sub
    End Class

    Public Class GridPagerStyle
        Public Property Mode As GridPagerMode
    End Class

    Public Class GridGroupingSettings
        Public Property CaseSensitive As Boolean = True
    End Class

    ''' <summary>
    ''' These settings are only stored: this stub never reorders, resizes or selects rows on the
    ''' client, which Telerik does when they are turned on.
    ''' </summary>
    Public Class GridClientSettings
        Public Enum GridColumnsReorderMethod
            Reorder
        End Enum

        Public Property AllowColumnsReorder As Boolean
        Public Property ReorderColumnsOnClient As Boolean
        Public Property ColumnsReorderMethod As GridColumnsReorderMethod
        Public Property EnableRowHoverStyle As Boolean
        Public ReadOnly Property Selecting As New GridSelecting()
        Public ReadOnly Property Resizing As New GridResizing()
    End Class

    Public Class GridSelecting
        Public Property AllowRowSelect As Boolean
    End Class

    Public Class GridResizing
        Public Property AllowResizeToFit As Boolean
        Public Property AllowColumnResize As Boolean
        Public Property AllowRowResize As Boolean
        Public Property ResizeGridOnColumnResize As Boolean
        Public Property ClipCellContentOnResize As Boolean
        Public Property EnableRealTimeResize As Boolean
    End Class

End Namespace
