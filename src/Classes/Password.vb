Imports System.Web
Imports MySqlConnector

Namespace Passwordstate

    Public Class Password

        ''' <summary>
        ''' Every password in the list, with the signed-in user's permission on it ('V', 'M' or '')
        ''' and when that access expires (NULL when it does not).
        ''' </summary>
        Public Shared Function QueryPasswords_RequestAccess(ByVal PasswordListID As String) As DataTable

            Return Common.QueryDatabase("SELECT p.PasswordID, p.Title, p.UserName, p.Description, p.SiteLocation, p.Password, p.Notes, " &
                "IFNULL(a.Permissions, '') AS Permissions, a.AccessExpiresAt FROM Passwords p " &
                "LEFT JOIN PasswordPermissions a ON a.PasswordID = p.PasswordID AND a.UserID = @UserID " &
                "WHERE p.PasswordListID = @PasswordListID ORDER BY p.Title",
                New MySqlParameter("@UserID", HttpContext.Current.Session("UserID")),
                New MySqlParameter("@PasswordListID", PasswordListID))

        End Function

    End Class

End Namespace
