' Stand-in for the sign-in and password-list picker of the larger application, which are not part
' of this project. /login.aspx copies each of the keys below that the query string gives into the
' session, then returns to ReturnUrl. Without a UserID it signs nobody in and lists the keys.
Imports System.Web
Imports System.Web.SessionState

Public Class SignIn
    Implements IHttpHandler, IRequiresSessionState

    Private Shared ReadOnly Keys As String() = {"UserID", "PasswordListID", "PasswordList", "PasswordStrengthPolicyID", "ScreenResolution", "PassiveNode",
        "UserCultureInfo", "CultureInfo", "HideFieldsRequestAccess", "Notes_Visible", "PasswordMaskingLength"}

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request.QueryString("UserID") & "" = "" Then
            context.Response.ContentType = "text/plain"
            context.Response.Write("Nobody is signed in. This sign-in stand-in takes these query-string keys: " & String.Join(", ", Keys) & ", and ReturnUrl.")
            Return
        End If
        For Each key As String In Keys
            If context.Request.QueryString(key) IsNot Nothing Then context.Session(key) = context.Request.QueryString(key)
        Next
        context.Response.Redirect(context.Request.QueryString("ReturnUrl"))
    End Sub

End Class
