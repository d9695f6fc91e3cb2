Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq
Imports samcore

''' <summary>
''' Summary description for firma
''' </summary>
<System.Web.Services.WebService(Description:="firma", Namespace:="http://samm.com/", Name:="samcore")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class firma
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' Signs a stored object for the session's own user: once the session check passes, a signer
    ''' from FabricaFirmas (code "01") receives the object id, table and attachment bytes, and its
    ''' result string is returned.
    ''' </summary>
    Dim t_obj_firmas As IFirmas


    <WebMethod(EnableSession:=True)> _
    Public Function f_str_firmarObjeto(ByVal p_by_adjuntos As Byte(), ByVal p_str_tabla As String, ByVal p_int_idObjeto As Integer, ByVal p_int_usuario As String) As String

        Dim t_str_resultado As String = ""

        ' Rejects a missing session user or one differing from the given id; CInt also throws on
        ' non-numeric input.
        If Session("id_usuario") Is Nothing OrElse Session("id_usuario") <> CInt(p_int_usuario) Then Throw New UnauthorizedAccessException()

        t_obj_firmas = FabricaFirmas.f_obj_obtenerFirma("01", CInt(p_int_usuario))

        ' Only id, table and attachments vary; other arguments are fixed.
        t_str_resultado = t_obj_firmas.f_str_firmarObjeto(p_int_idObjeto, p_str_tabla, "", p_by_adjuntos, False, "", "")

        Return t_str_resultado

    End Function


End Class
