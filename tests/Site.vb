Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Threading
Imports MySqlConnector

''' <summary>
''' The running site (start.sh) as a browser sees it, and the database the tests seed.
''' </summary>
Public Module Site

    Public Const SiteAddress As String = "http://127.0.0.1:8080"
    Public Const PagePath As String = "/passwords/shared/requestpasswords.aspx"
    Private Const ConnectionString As String = "Server=127.0.0.1;Database=vault;User ID=vault;Password=vault"
    Private lastListID As Integer = New Random().Next(1000, 1000000) * 1000
    Private ReadOnly PolicyID As New Lazy(Of Integer)(Function() Execute("INSERT INTO PasswordStrengthPolicy (MinimumLowerCaseCharacters, MinimumUpperCaseCharacters, " &
        "MinimumNumericCharacters, MinimumSymbolCharacters, PreferredPasswordLength, RequiresUpperAndLowerCase, CalculationWeightings) VALUES (1, 1, 1, 1, 12, 1, '25;25;25;25')"))

    ''' <summary>Runs sql with @p0, @p1... bound to values; returns the id it inserted.</summary>
    Public Function Execute(sql As String, ParamArray values() As Object) As Integer
        Using conn As New MySqlConnection(ConnectionString)
            conn.Open()
            Using cmd As New MySqlCommand(sql, conn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                cmd.ExecuteNonQuery()
                Return CInt(cmd.LastInsertedId)
            End Using
        End Using
    End Function

    Public Function NewListID() As Integer
        Return Interlocked.Increment(lastListID)
    End Function

    Public Function NewUserID() As String
        Return "user-" & Guid.NewGuid().ToString("N")
    End Function

    ''' <summary>Adds a password to the list, with the user's permission on it when permission is given.</summary>
    Public Function AddPassword(listID As Integer, title As String, Optional password As String = "secret", Optional notes As String = Nothing,
                                Optional userID As String = Nothing, Optional permission As String = Nothing, Optional expiresAt As DateTime? = Nothing) As Integer
        Dim passwordID As Integer = Execute("INSERT INTO Passwords (PasswordListID, Title, UserName, Description, SiteLocation, Password, Notes) " &
            "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", listID, title, "name of " & title, "about " & title, "https://" & title & ".example", password, notes)
        If permission IsNot Nothing Then
            Execute("INSERT INTO PasswordPermissions VALUES (@p0, @p1, @p2, @p3)", passwordID, userID, permission, If(expiresAt, CObj(DBNull.Value)))
        End If
        Return passwordID
    End Function

    ''' <summary>The sign-in values of a user of the list; each "Key=Value" given replaces a default.</summary>
    Public Function SignInQuery(userID As String, listID As Integer, ParamArray settings() As String) As String
        Dim values As New Dictionary(Of String, String) From {
            {"UserID", userID}, {"PasswordListID", listID}, {"PasswordList", "Test list"}, {"PasswordStrengthPolicyID", PolicyID.Value},
            {"ScreenResolution", "1920x1080"}, {"PassiveNode", "False"}, {"UserCultureInfo", ""}, {"CultureInfo", "en-US"},
            {"HideFieldsRequestAccess", "False:False:False"}, {"Notes_Visible", "True"}, {"PasswordMaskingLength", "0"}, {"ReturnUrl", PagePath}}
        For Each setting As String In settings
            values(setting.Split("="c)(0)) = setting.Substring(setting.IndexOf("="c) + 1)
        Next
        Return "/login.aspx?" & String.Join("&", values.Select(Function(pair) pair.Key & "=" & Uri.EscapeDataString(pair.Value)))
    End Function

End Module

''' <summary>One browser: its own cookies, the page it shows, and postbacks from that page.</summary>
Public Class Browser

    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}) With {
        .BaseAddress = New Uri(SiteAddress)}

    Public Property Html As String = ""

    Public Function [Get](path As String) As HttpResponseMessage
        Return Keep(client.GetAsync(path).Result)
    End Function

    ''' <summary>Signs in through the stand-in and follows it to the page.</summary>
    Public Function Open(userID As String, listID As Integer, ParamArray settings() As String) As HttpResponseMessage
        Dim response As HttpResponseMessage = [Get](SignInQuery(userID, listID, settings))
        Return If(response.StatusCode = HttpStatusCode.Redirect, [Get](response.Headers.Location.OriginalString), response)
    End Function

    ''' <summary>Posts the form back as __doPostBack(target, argument) does, with these extra fields.</summary>
    Public Function PostBack(target As String, argument As String, ParamArray fields() As String) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        For Each hidden As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]+"" value=""([^""]*)""")
            form(hidden.Groups(1).Value) = WebUtility.HtmlDecode(hidden.Groups(2).Value)
        Next
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        For i As Integer = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return Keep(client.PostAsync(PagePath, New FormUrlEncodedContent(form)).Result)
    End Function

    Private Function Keep(response As HttpResponseMessage) As HttpResponseMessage
        Html = response.Content.ReadAsStringAsync().Result
        Return response
    End Function

    ''' <summary>The grid's rows on the page shown, in order.</summary>
    Public Function Rows() As String()
        Return Regex.Matches(Html, "<tr id=""RadGrid1_i\d+""[\s\S]*?</tr>").Select(Function(row) row.Value).ToArray()
    End Function

    ''' <summary>The titles in the grid's rows, in order.</summary>
    Public Function Titles() As String()
        Return Rows().Select(Function(row) Regex.Match(row, "</td><td>\s*(\S[^<]*?)\s*<").Groups(1).Value).ToArray()
    End Function

End Class
