Imports System.Configuration
Imports System.Web
Imports MySqlConnector

Namespace Passwordstate

    Public Class Common

        ''' <summary>
        ''' Sends a request with no signed-in user to the sign-in page, which returns to Path.
        ''' </summary>
        Public Shared Sub QuerySessionStatus(ByVal Path As String)

            If HttpContext.Current.Session("UserID") & "" = "" Then
                HttpContext.Current.Response.Redirect("/login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(Path))
            End If

        End Sub

        ''' <summary>
        ''' The site's styling for the head: the BaseColor class from the BaseColor setting.
        ''' </summary>
        Public Shared Function ReturnCSSStyling() As String

            Return "<style type=""text/css"">.BaseColor { background-color: " & ConfigurationManager.AppSettings("BaseColor") & "; color: #ffffff; }</style>"

        End Function

        ''' <summary>
        ''' Runs strSQL with its parameters on the site's database and returns what it selects.
        ''' </summary>
        Friend Shared Function QueryDatabase(ByVal strSQL As String, ParamArray Parameters() As MySqlParameter) As DataTable

            Dim dt As New DataTable

            Using conn As New MySqlConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString)
                Using cmd As New MySqlCommand(strSQL, conn)
                    cmd.Parameters.AddRange(Parameters)
                    Using da As New MySqlDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                End Using
            End Using

            Return dt

        End Function

    End Class

End Namespace
