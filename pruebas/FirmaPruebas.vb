Imports System.Net
Imports System.Net.Http
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Linq
Imports Newtonsoft.Json.Linq
Imports Xunit

Public Class FirmaPruebas

    ''' <summary>
    ''' Posts a SOAP 1.1 call to the signing service for table doc_documento and object 7. The
    ''' request goes through the given client, so that client's session cookie, or lack of one,
    ''' decides who is signed in.
    ''' </summary>
    Private Shared Function Pedir(ByVal p_obj_cliente As HttpClient, ByVal p_by_adjuntos As Byte(), ByVal p_int_usuario As Integer) As HttpResponseMessage
        Dim t_str_sobre = "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><f_str_firmarObjeto xmlns=""http://samm.com/"">" &
            "<p_by_adjuntos>" & Convert.ToBase64String(p_by_adjuntos) & "</p_by_adjuntos><p_str_tabla>doc_documento</p_str_tabla>" &
            "<p_int_idObjeto>7</p_int_idObjeto><p_int_usuario>" & p_int_usuario & "</p_int_usuario></f_str_firmarObjeto></soap:Body></soap:Envelope>"
        Dim t_obj_mensaje As New HttpRequestMessage(HttpMethod.Post, Navegador.Sitio & "002_sammcontroles/src/firma.asmx")
        t_obj_mensaje.Content = New StringContent(t_str_sobre, Encoding.UTF8, "text/xml")
        ' ASMX matches SOAP 1.1 calls by this header, whose value must carry the quotes.
        t_obj_mensaje.Headers.Add("SOAPAction", """http://samm.com/f_str_firmarObjeto""")
        Return p_obj_cliente.SendAsync(t_obj_mensaje).Result
    End Function

    Private Shared Function Firmar(ByVal p_by_adjuntos As Byte(), ByVal p_int_usuario As Integer) As JObject
        ' A Navegador signed in as the same user supplies the session the service expects.
        Dim t_str_respuesta = Pedir(New Navegador(p_int_usuario, "").Cliente, p_by_adjuntos, p_int_usuario).Content.ReadAsStringAsync().Result
        ' The method's result is the JSON text inside the f_str_firmarObjetoResult element, in the
        ' service namespace.
        Return JObject.Parse(XDocument.Parse(t_str_respuesta).Descendants(XName.Get("f_str_firmarObjetoResult", "http://samm.com/")).Single().Value)
    End Function

    <Fact>
    Public Sub FirmaLosAdjuntosConLaLlaveDelUsuario()
        Dim t_by_adjuntos = Encoding.UTF8.GetBytes("contenido de los adjuntos")
        Dim t_obj_firma = Firmar(t_by_adjuntos, 1)
        ' idObjeto and usuario are numbers in the JSON, so they are compared as their text, "7"
        ' and "1".
        Assert.Equal({"doc_documento", "7", "1"}, {"tabla", "idObjeto", "usuario"}.Select(Function(c) CStr(t_obj_firma(c))))
        Assert.Equal(Convert.ToBase64String(SHA256.Create().ComputeHash(t_by_adjuntos)), CStr(t_obj_firma("digesto")))
        ' Only the returned public key is used: it must accept the signed bytes and reject other
        ' bytes.
        Using t_obj_rsa As New RSACryptoServiceProvider()
            t_obj_rsa.FromXmlString(CStr(t_obj_firma("llavePublica")))
            Assert.True(t_obj_rsa.VerifyData(t_by_adjuntos, "SHA256", Convert.FromBase64String(CStr(t_obj_firma("firma")))))
            Assert.False(t_obj_rsa.VerifyData(Encoding.UTF8.GetBytes("otros"), "SHA256", Convert.FromBase64String(CStr(t_obj_firma("firma")))))
        End Using
        ' The same user gets the same key on a second call, and user 2 gets a different one, which
        ' shows the key is kept per user.
        Assert.Equal(CStr(t_obj_firma("llavePublica")), CStr(Firmar(t_by_adjuntos, 1)("llavePublica")))
        Assert.NotEqual(CStr(t_obj_firma("llavePublica")), CStr(Firmar(t_by_adjuntos, 2)("llavePublica")))

        ' Solo se firma por el usuario de la sesión: ni otro usuario ni quien no ha ingresado.
        Assert.Equal(HttpStatusCode.InternalServerError, Pedir(New Navegador(1, "").Cliente, t_by_adjuntos, 2).StatusCode)
        Assert.Equal(HttpStatusCode.InternalServerError, Pedir(New HttpClient(), t_by_adjuntos, 1).StatusCode)
    End Sub
End Class
