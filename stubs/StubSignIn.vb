' Stand-in for the site's sign-in and the claim's earlier steps, served at ~/Obsalia/Login.aspx:
' signs in the user named in the query (?user=NAME&cart=CARTID&promotion=PROMOTIONID), puts the
' cart and promotion into that user's profile and goes on to step 3. No password is asked for.
Imports System.Web.Profile
Imports System.Web.Security

Public Class StubSignIn
    Implements IHttpHandler

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim user As String = context.Request.QueryString("user")
        FormsAuthentication.SetAuthCookie(user, False)

        Dim profile As ProfileBase = ProfileBase.Create(user, True)
        profile("CartID") = CInt(Val(context.Request.QueryString("cart")))
        profile("PromotionID") = CInt(Val(context.Request.QueryString("promotion")))
        profile.Save()

        context.Response.Redirect("~/step3.aspx")
    End Sub

End Class
