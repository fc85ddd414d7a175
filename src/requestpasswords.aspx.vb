' This page lists the passwords in the session's current password list and lets the user ask for
' View or Modify access to one of them. On first load it checks the session, applies styling and
' the saved grid layout, stores the password strength policy in session values, and sets which
' columns show; the grid gets its rows through NeedDataSource. Each row's menu carries a
' "¿"-joined value that RadMenu1_ItemClick splits back into RA_ session keys before a client
' script opens the request screen. The combo box changes or saves paging settings, and the
' PassiveNode session flag disables both the combo box and every row's request items.
Imports System.Data.SqlClient
Imports Telerik.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Passwordstate

Public Class passwords_shared_requestpasswords
    Inherits System.Web.UI.Page

    Protected WithEvents litHead As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents RadScriptManager1 As Global.Telerik.Web.UI.RadScriptManager
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents RadCodeBlock2 As Global.Telerik.Web.UI.RadCodeBlock
    Protected WithEvents RadGrid1 As Global.Telerik.Web.UI.RadGrid
    Protected WithEvents ReturnButton As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents GridActionsComboBox As Global.Telerik.Web.UI.RadComboBox
    Protected WithEvents GridActions As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents MainPanel As Global.Telerik.Web.UI.RadAjaxPanel
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Setup runs only on the first request, so postbacks from the menu or combo box do not
        ' reload grid settings or the policy.
        If Page.IsPostBack = False Then

            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            GridSetting.LoadGridSettings("PasswordRequests", Session("ScreenResolution"), RadGrid1)

            ' If no policy row is found, this stores error details and redirects without ending
            ' the response, so the column setup below still runs.
            QueryPasswordStrengthPolicy(Session("PasswordStrengthPolicyID"))

                ' All four columns are made visible first, so Title and Password always show and
                ' only UserName and Description depend on HideField.
                RadGrid1.MasterTableView.GetColumn("Title").Visible = True
                RadGrid1.MasterTableView.GetColumn("UserName").Visible = True
                RadGrid1.MasterTableView.GetColumn("Description").Visible = True
                RadGrid1.MasterTableView.GetColumn("Password").Visible = True

                ' When HideFieldsRequestAccess is empty, HideField returns True, so both columns
                ' stay shown.
                RadGrid1.MasterTableView.GetColumn("UserName").Visible = HideField("UserName")
                ' HideField is never asked about Notes here, so its third flag has no effect on
                ' this page.
                RadGrid1.MasterTableView.GetColumn("Description").Visible = HideField("Description")

            ' We disable viewing, requesting or adding passwords if we're on a passive node
            If Session("PassiveNode") = True Then
                ' Disabling the combo box also blocks changing or saving the grid layout on a
                ' passive node.
                GridActionsComboBox.Enabled = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Splits the value built in RadGrid1_ItemDataBound, for example "42¿Mail¿Admin login¿V" gives
    ''' PasswordID "42", Title "Mail" and Description "Admin login"; the fourth part, Permissions,
    ''' is not read here.
    ''' </summary>
    Protected Sub RadMenu1_ItemClick(ByVal sender As Object, ByVal e As RadMenuEventArgs)

        Dim menuItem As String = e.Item.Value
        Dim strSplitArray As String()
        Dim stringSeparator As Char()
        stringSeparator = New [Char](0) {"¿"c}

        strSplitArray = menuItem.Split(stringSeparator)

        Session("RA_PasswordListID") = Session("PasswordListID")
        Session("RA_PasswordID") = strSplitArray(0)
        Session("RA_Title") = strSplitArray(1)
        Session("RA_Description") = strSplitArray(2)

        ' Items are matched by display text, so these strings must equal the ones passed to
        ' FindItemByText in RadGrid1_ItemDataBound.
        Select Case e.Item.Text

            Case "Request 'View' Access"

                Session("RA_Permissions") = "V"

                ' Both cases use the key "MyJavaScript" and leave the requested level in
                ' RA_Permissions for the screen opened by openRequestScreen.
                ScriptManager.RegisterStartupScript(Me, Me.GetType, "MyJavaScript", "openRequestScreen();", True)

            Case "Request 'Modify' Access"

                Session("RA_Permissions") = "M"

                ScriptManager.RegisterStartupScript(Me, Me.GetType, "MyJavaScript", "openRequestScreen();", True)


        End Select

    End Sub

    ''' <summary>
    ''' Fills each data row's action menu and expiry tooltip. The grid's data keys must include
    ''' PasswordID, Title, Description, Permissions and AccessExpiresAt, because each is read by
    ''' name.
    ''' </summary>
    Protected Sub RadGrid1_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs) Handles RadGrid1.ItemDataBound

        If TypeOf e.Item Is GridDataItem Then

            Dim actionsMenu As RadMenu = e.Item.FindControl("RadMenu1")

            Dim PasswordID As String = DirectCast(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable)("PasswordID").ToString()
            Dim Title As String = DirectCast(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable)("Title").ToString()
            Dim Description As String = DirectCast(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable)("Description").ToString()
            Dim Permissions As String = DirectCast(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable)("Permissions").ToString()

            Dim menuItem As String = PasswordID & "¿" & Title & "¿" & Description & "¿" & Permissions

            actionsMenu.FindItemByText("Request 'View' Access").Value = menuItem
            actionsMenu.FindItemByText("Request 'Modify' Access").Value = menuItem

            'Disable items in the contextual RadMenu for current user's permission
            If Permissions = "V" Then
                ' A user who already holds "V" can only ask for Modify, and one holding "M" can
                ' still ask for View; any other value leaves both items enabled.
                actionsMenu.FindItemByText("Request 'View' Access").Enabled = False
            End If

            If Permissions = "M" Then
                actionsMenu.FindItemByText("Request 'Modify' Access").Enabled = False
            End If

            If TypeOf e.Item Is GridDataItem Then

                Dim dataItem As GridDataItem = DirectCast(e.Item, GridDataItem)
                ' The image is found inside the AccessExpiresAt cell, so that column's template
                ' must contain a control named ExpiresAtImage.
                Dim ExpiresAtImage As System.Web.UI.WebControls.Image = dataItem("AccessExpiresAt").FindControl("ExpiresAtImage")

                ' An empty expiry value leaves the tooltip unset.
                If dataItem.GetDataKeyValue("AccessExpiresAt").ToString() <> "" Then

                    ' The user's own culture is preferred; if it is empty, the session's general
                    ' culture is used instead.
                    If Session("UserCultureInfo").ToString() <> "" Then

                        ' The format string joins the short date and short time patterns, for
                        ' example "M/d/yyyy h:mm tt" for en-US; useUserOverride False ignores the
                        ' server's regional overrides.
                        Dim info As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(Session("UserCultureInfo").ToString(), False).DateTimeFormat
                        ExpiresAtImage.ToolTip = "Access will expire at " + _
                            String.Format("{0:" + info.ShortDatePattern + " " + info.ShortTimePattern + "}", CDate(dataItem.GetDataKeyValue("AccessExpiresAt")))

                    Else

                        Dim info As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(Session("CultureInfo").ToString(), False).DateTimeFormat
                        ExpiresAtImage.ToolTip = "Access will expire at " + _
                            String.Format("{0:" + info.ShortDatePattern + " " + info.ShortTimePattern + "}", CDate(dataItem.GetDataKeyValue("AccessExpiresAt")))

                    End If

                End If

            End If

            ' This runs after the permission checks, so on a passive node both items are disabled
            ' whatever the user holds.
            If Session("PassiveNode") = True Then
                actionsMenu.FindItemByText("Request 'View' Access").Enabled = False
                actionsMenu.FindItemByText("Request 'Modify' Access").Enabled = False
            End If

        End If

    End Sub

    Protected Sub RadGrid1_NeedDataSource(ByVal source As [Object], ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        ' The grid raises this whenever it needs rows, including after the Rebind in
        ' GridActionsComboBox_SelectedIndexChanged.
        RadGrid1.DataSource = Password.QueryPasswords_RequestAccess(Session("PasswordListID"))
    End Sub

    ''' <summary>
    ''' Copies the policy's limits and weightings into session values, where other code can read
    ''' them by name.
    ''' </summary>
    Sub QueryPasswordStrengthPolicy(ByVal PasswordStrengthPolicyID As Integer)

        Dim dt As New DataTable

        Dim drSession As DataRow

        Dim QueryValues(0) As String
        QueryValues(0) = PasswordStrengthPolicyID

        dt = PasswordStrengthPolicy.QueryPasswordStrengthPolicy(QueryValues)

        If dt.Rows.Count = 0 Then

            ' Records the page path and the name of this method so the error page can report where
            ' the lookup failed.
            System.Web.HttpContext.Current.Session("FunctionCall") = "Page = " & Page.Request.Url.AbsolutePath & ", Method = " & System.Reflection.MethodBase.GetCurrentMethod.Name

            ' Passing False lets the rest of the request run instead of ending the response at
            ' once.
            Response.Redirect("/error/recordnotfound.aspx", False)

        Else

            ' If several rows come back, the values from the last row are the ones kept.
            For Each drSession In dt.Rows
                Session("MinimumLowerCaseCharacters") = drSession("MinimumLowerCaseCharacters")
                Session("MinimumUpperCaseCharacters") = drSession("MinimumUpperCaseCharacters")
                Session("MinimumNumericCharacters") = drSession("MinimumNumericCharacters")
                Session("MinimumSymbolCharacters") = drSession("MinimumSymbolCharacters")
                Session("PreferredPasswordLength") = drSession("PreferredPasswordLength")
                Session("RequiresUpperAndLowerCase") = drSession("RequiresUpperAndLowerCase")
                Session("CalculationWeightings") = drSession("CalculationWeightings")
            Next

        End If

        dt.Dispose()

    End Sub

    ''' <summary>
    ''' Trims the grid's filter menu down to the listed functions.
    ''' </summary>
    Private Sub RadGrid1_Init(sender As Object, e As System.EventArgs) Handles RadGrid1.Init

        Dim rmFilter As GridFilterMenu = RadGrid1.FilterMenu
        Dim i As Integer = 0

        While i < rmFilter.Items.Count

            If rmFilter.Items(i).Text = "NoFilter" Or _
                rmFilter.Items(i).Text = "Contains" Or _
                rmFilter.Items(i).Text = "DoesNotContain" Or _
                rmFilter.Items(i).Text = "StartsWith" Or _
                rmFilter.Items(i).Text = "EndsWith" Or _
                rmFilter.Items(i).Text = "EqualTo" Or _
                rmFilter.Items(i).Text = "NotEqualTo" Or _
                rmFilter.Items(i).Text = "GreaterThan" Or _
                rmFilter.Items(i).Text = "LessThan" Or _
                rmFilter.Items(i).Text = "GreaterThanOrEqualTo" Or _
                rmFilter.Items(i).Text = "LessThanOrEqualTo" Then

                ' The index moves forward only when an item is kept, because RemoveAt shifts the
                ' next item into the current position.
                i += 1

            Else
                rmFilter.Items.RemoveAt(i)
            End If

        End While

    End Sub

    Protected Sub GridActionsComboBox_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged

        ' "0" turns paging off, "Save" keeps the current layout, and any other value is taken as a
        ' page size, for example "50" sets PageSize to 50.
        Dim selectedValue = GridActionsComboBox.SelectedValue

        If selectedValue = "0" Then
            RadGrid1.AllowPaging = False
        ElseIf selectedValue = "Save" Then
            ' For "Save", the current page size is what gets stored, and the paging flags are left
            ' as they are.
            selectedValue = RadGrid1.PageSize
        Else
            RadGrid1.AllowPaging = True
            RadGrid1.PageSize = selectedValue
        End If

        ' The chosen value is saved together with the grid's layout under the "PasswordRequests"
        ' name.
        GridSetting.SaveGridSettings("PasswordRequests", Session("ScreenResolution"), RadGrid1, selectedValue)

        ' Going back to page 0 keeps the page index valid after the page size or paging setting
        ' changes.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()

        ' Resets the box to its prompt text, so the same action can be chosen again and fires
        ' another change.
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        ' The same success message is shown for every branch.
        ScriptManager.RegisterStartupScript(Me, Me.GetType, "runJavaScript", "displayPopupMessage('Grid Settings Successfully Saved.');", True)

    End Sub

    ''' <summary>
    ''' The mask starts with one "*" and each loop adds n-1 more, giving n stars. With
    ''' PasswordMaskingLength 0, n is the password's length, so "secret" becomes "******". Otherwise
    ''' n is that setting, so 8 gives "********" whatever the password's length. An empty password
    ''' with setting 0 still yields one "*".
    ''' </summary>
    Protected Function MaskPassword(ByVal strPassword As String) As String

        Dim intPasswordLength = strPassword.Length
        Dim intCount As Integer = 0
        Dim strMask As String = "*"

        If Session("PasswordMaskingLength") = 0 Then

            For intCount = 0 To intPasswordLength - 2
                strMask = strMask + "*"
            Next

        Else

            For intCount = 0 To Session("PasswordMaskingLength") - 2
                strMask = strMask + "*"
            Next

        End If

        Return strMask

    End Function

    Protected Sub ReturnButton_Click(sender As Object, e As EventArgs) Handles ReturnButton.Click

        ' This overload ends the current response after sending the redirect.
        Response.Redirect("requestaccess.aspx")

    End Sub

    ''' <summary>
    ''' Returns True to show the field. HideFieldsRequestAccess is read as
    ''' "UserName:Description:Notes" flags, each passed to CBool, for example "True:False:False"
    ''' hides only UserName. Names other than these three, and all three when it is empty, stay shown.
    ''' </summary>
    Function HideField(ByVal FieldName As String) As Boolean

        Dim blnShowField As Boolean = True

        If Not Session("HideFieldsRequestAccess").ToString() = "" Then

            ' Position in the split array decides the field: index 0 is UserName, 1 is
            ' Description, 2 is Notes.
            Dim HiddenFields As String() = Session("HideFieldsRequestAccess").Split(":"c)

            ' Names are compared through LCase, so "username" and "UserName" are treated the same.
            If LCase(FieldName) = LCase("UserName") Then
                If CBool(HiddenFields(0)) Then blnShowField = False
            End If

            If LCase(FieldName) = LCase("Description") Then
                If CBool(HiddenFields(1)) Then blnShowField = False
            End If

            If LCase(FieldName) = LCase("Notes") Then
                If CBool(HiddenFields(2)) Then blnShowField = False
            End If

        Else
            blnShowField = True
        End If

        Return blnShowField

    End Function

End Class
