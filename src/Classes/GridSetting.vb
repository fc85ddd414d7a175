Imports System.Web
Imports MySqlConnector
Imports Telerik.Web.UI

Namespace Passwordstate

    ''' <summary>
    ''' A grid's saved layout, per signed-in user, grid name and screen resolution: the page size
    ''' ("0" for all records, with paging off) and the columns that are visible.
    ''' </summary>
    Public Class GridSetting

        ''' <summary>
        ''' Applies each saved row that matches the signed-in user, GridName and resolution in turn,
        ''' so if there are several the last one wins. With none, the grid keeps its own paging and
        ''' column visibility.
        ''' </summary>
        Public Shared Sub LoadGridSettings(ByVal GridName As String, ByVal ScreenResolution As String, ByVal Grid As RadGrid)

            ' ScreenResolution & "" turns Nothing into an empty string, as SaveGridSettings does,
            ' so a layout saved without a resolution is found again.
            Dim dt As DataTable = Common.QueryDatabase("SELECT PageSize, VisibleColumns FROM GridSettings " &
                "WHERE UserID = @UserID AND GridName = @GridName AND ScreenResolution = @ScreenResolution",
                New MySqlParameter("@UserID", HttpContext.Current.Session("UserID")),
                New MySqlParameter("@GridName", GridName),
                New MySqlParameter("@ScreenResolution", ScreenResolution & ""))

            For Each dr As DataRow In dt.Rows

                If dr("PageSize") = "0" Then
                    Grid.AllowPaging = False
                Else
                    Grid.AllowPaging = True
                    Grid.PageSize = dr("PageSize")
                End If

                ' Every column whose UniqueName is not in the comma-separated list is hidden. With
                ' "Title,UserName" saved, only those two columns show. An empty list splits to one
                ' empty name, which hides every column that has a non-empty UniqueName.
                Dim VisibleColumns As String() = dr("VisibleColumns").ToString().Split(","c)
                For Each column As GridTemplateColumn In Grid.MasterTableView.Columns
                    column.Visible = VisibleColumns.Contains(column.UniqueName)
                Next

            Next

        End Sub

        Public Shared Sub SaveGridSettings(ByVal GridName As String, ByVal ScreenResolution As String, ByVal Grid As RadGrid, ByVal PageSize As String)

            ' Joins the UniqueNames of the visible columns in column order, in the form
            ' LoadGridSettings splits on commas.
            Dim VisibleColumns As String = String.Join(",", From column In Grid.MasterTableView.Columns Where column.Visible Select column.UniqueName)

            ' The statement selects nothing, so the empty table that QueryDatabase returns is
            ' discarded. ON DUPLICATE KEY UPDATE rewrites PageSize and VisibleColumns when the
            ' insert hits an existing unique key.
            Common.QueryDatabase("INSERT INTO GridSettings (UserID, GridName, ScreenResolution, PageSize, VisibleColumns) " &
                "VALUES (@UserID, @GridName, @ScreenResolution, @PageSize, @VisibleColumns) " &
                "ON DUPLICATE KEY UPDATE PageSize = @PageSize, VisibleColumns = @VisibleColumns",
                New MySqlParameter("@UserID", HttpContext.Current.Session("UserID")),
                New MySqlParameter("@GridName", GridName),
                New MySqlParameter("@ScreenResolution", ScreenResolution & ""),
                New MySqlParameter("@PageSize", PageSize),
                New MySqlParameter("@VisibleColumns", VisibleColumns))

        End Sub

    End Class

End Namespace
