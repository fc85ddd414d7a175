Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The jobs of the page through the running site, then the rules they rest on.</summary>
Public Class PageTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a fresh user and list. Rows
    ''' seeded by other tests, or by earlier runs, since list ids count up from a random base, never
    ''' reach this test's page.
    ''' </summary>
    Private ReadOnly userID As String = NewUserID()
    Private ReadOnly listID As Integer = NewListID()
    ''' <summary>
    ''' The browser keeps its cookies and last page, and PostBack copies hidden fields from that
    ''' page, so a test that needs a new session creates a second Browser.
    ''' </summary>
    Private ReadOnly browser As New Browser()

    ''' <summary>
    ''' Titles are zero-padded, such as "Item 01" to "Item 25", so text order matches numeric order,
    ''' which the paging, sorting and filter checks rely on.
    ''' </summary>
    Private Sub AddPasswords(count As Integer)
        For i As Integer = 1 To count
            AddPassword(listID, "Item " & i.ToString("00"))
        Next
    End Sub

    <Fact>
    Public Sub OpensWithTheListNameStylingAndItsPasswords()
        AddPassword(listID, "Mail server")
        AddPassword(listID, "Web server")
        ' This password is on another list, so only the two titles above may appear.
        AddPassword(NewListID(), "Other list")

        Assert.Equal(HttpStatusCode.OK, browser.Open(userID, listID).StatusCode)

        Assert.Contains("<h3 class=""passwordList"">Test list</h3>", browser.Html)
        ' The image url is a WebResource.axd address whose d parameter is not checked, only its
        ' presence in the menu's root link style.
        Assert.Contains(".BaseColor { background-color: #1e73be;", browser.Html)
        Assert.Matches("\.RadMenu \.rmRootGroup \.rmLink \{\s+background-image: url\('/WebResource\.axd\?d=[^']+'\);", browser.Html)
        Assert.Equal({"Mail server", "Web server"}, browser.Titles())
    End Sub

    <Fact>
    Public Sub RowShowsThePasswordFields()
        ' The positional arguments give a password, notes, the signed-in user's view permission
        ' and an access expiry, so every column and icon of the row has data.
        AddPassword(listID, "Mail", "S3cret!", "Rotated yearly", userID, "V", New DateTime(2027, 3, 1, 14, 30, 0))

        browser.Open(userID, listID)

        Dim row As String = browser.Rows().Single()
        Assert.Contains("name of Mail", row)
        Assert.Contains("about Mail", row)
        Assert.Contains("<td>https://Mail.example</td>", row)
        ' The default masking length of 0 makes the mask as long as the password: seven characters
        ' give seven asterisks, and the clear text must not appear anywhere in the page.
        Assert.Matches(">\s*\*{7}\s*<", row)
        Assert.DoesNotContain("S3cret!", browser.Html)
        Assert.Contains("comment.png", row)
        Assert.Matches("class=""RadToolTip[^>]*>\s*Rotated yearly\s*</div>", row)
        Assert.Matches("id=""RadGrid1_i0_ViewPermissionsImage_0"" src=""../../images/yes.png""", row)
        ' The tooltip's date format follows the en-US site culture that sign-in sets by default,
        ' because the user culture is empty.
        Assert.Contains("title=""Access will expire at 3/1/2027 2:30 PM"" src=""../../images/expires_at.png""", row)
    End Sub

    <Fact>
    Public Sub RequestMenuOpensTheRequestScreen()
        AddPassword(listID, "Mail")
        browser.Open(userID, listID)

        ' The argument is the index path the menu uses: item 1 under root item 0 of row 0's menu.
        ' The page answers by registering a startup script, not by redirecting.
        browser.PostBack("RadGrid1$i0$RadMenu1", "0:1")

        Assert.Contains("openRequestScreen();Sys.Application.initialize();", browser.Html)
    End Sub

    <Fact>
    Public Sub LayoutComboSavesThePageSize()
        AddPasswords(25)
        browser.Open(userID, listID)
        ' Ten rows is the page size before anything is saved.
        Assert.Equal(10, browser.Rows().Length)

        ' The combo's value goes as a form field. The page then saves it and sets the combo back
        ' to its prompt option. A second browser with no cookies still gets 20 rows, so the size
        ' is stored for the user and not for the session.
        browser.PostBack("GridActionsComboBox", "", "GridActionsComboBox", "20")

        Assert.Equal(20, browser.Rows().Length)
        Assert.Contains("displayPopupMessage('Grid Settings Successfully Saved.');", browser.Html)
        Assert.Contains("<option value=""Grid Layout Actions..."" selected=""selected"">", browser.Html)
        Dim again As New Browser()
        again.Open(userID, listID)
        Assert.Equal(20, again.Rows().Length)
    End Sub

    <Fact>
    Public Sub GridPagesSortsAndFilters()
        AddPasswords(25)
        browser.Open(userID, listID)

        ' Page indexes start at zero: with 10 rows a page, Page$2 is the third page and holds rows
        ' 21 to 25.
        browser.PostBack("RadGrid1", "Page$2")
        Assert.Equal({"Item 21", "Item 22", "Item 23", "Item 24", "Item 25"}, browser.Titles())

        ' The grid goes back to the first page. A second sort on the same column turns ascending
        ' into descending, so Item 25 comes first.
        browser.PostBack("RadGrid1", "Page$0")
        browser.PostBack("RadGrid1", "Sort$Title")
        browser.PostBack("RadGrid1", "Sort$Title")
        Assert.Equal("Item 25", browser.Titles().First())

        ' StartsWith "iTEM 1" matches regardless of case: Item 10 to Item 19 match, and Item 01
        ' does not because it starts with "Item 0". The descending sort remains, so the order is
        ' 19 down to 10.
        browser.PostBack("RadGrid1", "Filter", "RadGrid1$Filter$Title", "iTEM 1", "RadGrid1$Function$Title", "StartsWith")
        Assert.Equal(Enumerable.Range(10, 10).Reverse().Select(Function(i) "Item " & i), browser.Titles())
    End Sub

    <Fact>
    Public Sub ReturnGoesToThePasswordLists()
        browser.Open(userID, listID)

        Dim response = browser.PostBack("ReturnButton", "")

        ' Return answers with a redirect instead of a page, so only the Location header is
        ' checked.
        Assert.Equal("/passwords/shared/requestaccess.aspx", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub NoUserOrNoPolicyRedirects()
        ' Without signing in, the browser is sent to login with this page as ReturnUrl. A policy
        ' id of 0 sends it to the not-found page instead.
        Dim response = browser.Get(PagePath)
        Assert.Equal(HttpStatusCode.Redirect, response.StatusCode)
        Assert.Equal("/login.aspx?ReturnUrl=%2fpasswords%2fshared%2frequestpasswords.aspx", response.Headers.Location.OriginalString)

        response = browser.Open(userID, listID, "PasswordStrengthPolicyID=0")
        Assert.Equal(HttpStatusCode.Redirect, response.StatusCode)
        Assert.Equal("/error/recordnotfound.aspx", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub ImagesThePageShowsAreServed()
        AddPassword(listID, "Mail", notes:="Rotated yearly", userID:=userID, permission:="V", expiresAt:=New DateTime(2027, 3, 1))
        AddPassword(listID, "Web")
        browser.Open(userID, listID)

        ' These are the distinct image sources on the page. Each is resolved against the page's
        ' address and fetched, and it must come back as an image type.
        Dim sources As String() = Regex.Matches(browser.Html, "<img [^>]*src=""([^""]+)""").Select(Function(image) image.Groups(1).Value).Distinct().ToArray()
        Assert.Equal(6, sources.Length)
        For Each source As String In sources
            Dim response = browser.Get(New Uri(New Uri(SiteAddress & PagePath), source).AbsolutePath)
            Assert.Equal(HttpStatusCode.OK, response.StatusCode)
            Assert.StartsWith("image/", response.Content.Headers.ContentType.MediaType)
        Next
    End Sub

    Private Shared Function Mask(row As String) As String
        ' The mask is the non-blank text in a row's full-width div, and it is empty when the row
        ' has no such div.
        Return Regex.Match(row, "<div style=""width: 100%;"">\s*(\S*)\s*</div>").Groups(1).Value
    End Function

    <Fact>
    Public Sub MaskIsAsLongAsThePasswordOrTheSetLength()
        AddPassword(listID, "A", "abc")
        AddPassword(listID, "B", "averylongpassword")

        ' With length 0, each mask follows its password: 3 and 17 asterisks. With length 8, both
        ' masks are eight asterisks whatever the password's length.
        browser.Open(userID, listID, "PasswordMaskingLength=0")
        Assert.Equal({"***", New String("*"c, 17)}, browser.Rows().Select(AddressOf Mask))

        browser.Open(userID, listID, "PasswordMaskingLength=8")
        Assert.Equal({"********", "********"}, browser.Rows().Select(AddressOf Mask))
    End Sub

    ''' <summary>
    ''' hideFields holds three flags, for user name, description and notes, and an empty value hides
    ''' nothing. The notes icon needs both its flag False and Notes_Visible True, as the last two
    ''' rows show.
    ''' </summary>
    <Theory>
    <InlineData("", "True", True, True, True)>
    <InlineData("True:False:False", "True", False, True, True)>
    <InlineData("False:True:False", "True", True, False, True)>
    <InlineData("False:False:True", "True", True, True, False)>
    <InlineData("False:False:False", "False", True, True, False)>
    Public Sub HideFieldDecidesColumnsAndNotesIcon(hideFields As String, notesVisible As String, userName As Boolean, description As Boolean, notesIcon As Boolean)
        AddPassword(listID, "A", notes:="Some note")

        browser.Open(userID, listID, "HideFieldsRequestAccess=" & hideFields, "Notes_Visible=" & notesVisible)

        Assert.Equal(userName, browser.Html.Contains(">User Name</a></th>"))
        Assert.Equal(description, browser.Html.Contains(">Description</a></th>"))
        Assert.Equal(notesIcon, browser.Html.Contains("comment.png"))
    End Sub

    <Fact>
    Public Sub PermissionTicksAndDisablesItsRequestItem()
        AddPassword(listID, "A", userID:=userID, permission:="V")
        AddPassword(listID, "B", userID:=userID, permission:="M")
        AddPassword(listID, "C")

        browser.Open(userID, listID)
        Dim rows As String() = browser.Rows()

        ' A holds view, B holds modify and C holds nothing. Each tick lands in its own column, and
        ' the request item for a permission already held is disabled. C has no disabled request
        ' item, so its match is empty.
        Assert.Equal({"yes.png", "spacer.gif", "spacer.gif"}, rows.Select(Function(row) Regex.Match(row, "ViewPermissionsImage_\d"" src=""../../images/([^""]+)").Groups(1).Value))
        Assert.Equal({"spacer.gif", "yes.png", "spacer.gif"}, rows.Select(Function(row) Regex.Match(row, "ModifyPermissionsImage_\d"" src=""../../images/([^""]+)").Groups(1).Value))
        Assert.Equal({"View", "Modify", ""}, rows.Select(Function(row) Regex.Match(row, "rmDisabled""><img[^>]*> Request &#39;(\w+)").Groups(1).Value))
        Assert.DoesNotContain("<select disabled", browser.Html)

        ' On a passive node all six menu links are rendered disabled, and so is the layout combo.
        browser.Open(userID, listID, "PassiveNode=True")
        Assert.Equal(6, Regex.Matches(browser.Html, "rmLink rmDisabled").Count)
        Assert.Contains("<select disabled=""disabled"" id=""GridActionsComboBox""", browser.Html)
    End Sub

    <Fact>
    Public Sub ExpiryTooltipUsesUserCultureElseSiteCulture()
        ' Only A has an expiry, so there is exactly one tooltip. The user culture wins over the
        ' site culture, and an empty user culture falls back to the site culture.
        AddPassword(listID, "A", userID:=userID, permission:="V", expiresAt:=New DateTime(2027, 3, 1, 14, 30, 0))
        AddPassword(listID, "B", userID:=userID, permission:="M")

        browser.Open(userID, listID, "UserCultureInfo=de-DE", "CultureInfo=en-US")
        Assert.Equal({"Access will expire at 01.03.2027 14:30"}, Regex.Matches(browser.Html, "title=""(Access[^""]*)""").Select(Function(m) m.Groups(1).Value))

        browser.Open(userID, listID, "UserCultureInfo=", "CultureInfo=de-DE")
        Assert.Contains("title=""Access will expire at 01.03.2027 14:30""", browser.Html)
    End Sub

    <Fact>
    Public Sub AllRecordsTurnsPagingOffAndHideFieldOverridesSavedColumns()
        ' Choosing 0 shows all 12 rows with no pager. A new browser that hides no fields still
        ' gets every row and both columns, so the saved page size is kept and
        ' HideFieldsRequestAccess decides the columns over the saved layout.
        AddPasswords(12)
        browser.Open(userID, listID, "HideFieldsRequestAccess=True:True:False")

        browser.PostBack("GridActionsComboBox", "", "GridActionsComboBox", "0")
        Assert.Equal(12, browser.Rows().Length)
        Assert.DoesNotContain("rgPager", browser.Html)

        Dim again As New Browser()
        again.Open(userID, listID, "HideFieldsRequestAccess=False:False:False")
        Assert.Equal(12, again.Rows().Length)
        Assert.Contains(">User Name</a></th>", again.Html)
        Assert.Contains(">Description</a></th>", again.Html)
    End Sub

    <Fact>
    Public Sub FilterMenuOffersTheElevenKeptFunctions()
        ' The Title column's filter list offers exactly these eleven functions, in this order.
        browser.Open(userID, listID)

        Dim functions = Regex.Match(browser.Html, "<select name=""RadGrid1\$Function\$Title""[\s\S]*?</select>").Value
        Assert.Equal({"NoFilter", "Contains", "DoesNotContain", "StartsWith", "EndsWith", "EqualTo", "NotEqualTo", "GreaterThan", "LessThan",
                      "GreaterThanOrEqualTo", "LessThanOrEqualTo"}, Regex.Matches(functions, "<option[^>]*>(\w+)</option>").Select(Function(m) m.Groups(1).Value))
    End Sub

End Class
