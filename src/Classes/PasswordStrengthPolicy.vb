Imports MySqlConnector

Namespace Passwordstate

    Public Class PasswordStrengthPolicy

        ''' <summary>
        ''' The password strength policy whose id is values(0), or no row when there is none.
        ''' </summary>
        Public Shared Function QueryPasswordStrengthPolicy(ByVal values() As String) As DataTable

            Return Common.QueryDatabase("SELECT * FROM PasswordStrengthPolicy WHERE PasswordStrengthPolicyID = @PasswordStrengthPolicyID",
                New MySqlParameter("@PasswordStrengthPolicyID", values(0)))

        End Function

    End Class

End Namespace
