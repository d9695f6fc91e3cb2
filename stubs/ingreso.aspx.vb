' Stand-in for the program's sign-in, which is not part of this code: it checks nothing, puts the
' user id and company id it is given into the session, as the sign-in does, and goes on to the
' page named in "volver".
Public Class ingreso
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Session("id_usuario") = CInt(Request.QueryString("usuario"))
        Session("id_empresa") = Request.QueryString("empresa")
        Response.Redirect(Request.QueryString("volver"))
    End Sub

End Class
