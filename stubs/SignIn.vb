''' <summary>
''' Stand-in for the larger program's sign-in page, which is not part of this project.
''' signin.axd?StaffID=2&amp;ReturnUrl=... issues the Forms authentication cookie for that staff and goes back to ReturnUrl.
''' </summary>
Public Class SignInHandler
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Security.FormsAuthentication.SetAuthCookie(context.Request.QueryString("StaffID"), False)
        context.Response.Redirect(If(context.Request.QueryString("ReturnUrl"), "~/Inventory/ReceiveFromPO_New.aspx"))
    End Sub
End Class
