Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq

Namespace Global.samcore

    ''' <summary>
    ''' A signer takes the object's id and table plus the attachment bytes, and returns the
    ''' signature as a string.
    ''' </summary>
    Public Interface IFirmas
        Function f_str_firmarObjeto(ByVal p_int_idObjeto As Integer, ByVal p_str_tabla As String, ByVal p_str_dato1 As String, ByVal p_by_adjuntos As Byte(), ByVal p_bln_dato As Boolean, ByVal p_str_dato2 As String, ByVal p_str_dato3 As String) As String
    End Interface

    Public Class FabricaFirmas
        ''' <summary>
        ''' Only type "01" is known and yields a FirmaRsa bound to the user. Any other type returns
        ''' Nothing, so callers must check before signing.
        ''' </summary>
        Public Shared Function f_obj_obtenerFirma(ByVal p_str_tipo As String, ByVal p_int_usuario As Integer) As IFirmas
            If p_str_tipo = "01" Then Return New FirmaRsa(p_int_usuario)
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Firma tipo "01": SHA-256 con RSA y la llave propia del usuario, que el almacén de llaves
    ''' de la máquina guarda desde su primer uso.
    ''' </summary>
    Public Class FirmaRsa
        Implements IFirmas

        Private m_int_usuario As Integer

        Public Sub New(ByVal p_int_usuario As Integer)
            m_int_usuario = p_int_usuario
        End Sub

        Public Function f_str_firmarObjeto(ByVal p_int_idObjeto As Integer, ByVal p_str_tabla As String, ByVal p_str_dato1 As String, ByVal p_by_adjuntos As Byte(), ByVal p_bln_dato As Boolean, ByVal p_str_dato2 As String, ByVal p_str_dato3 As String) As String Implements IFirmas.f_str_firmarObjeto
            Dim t_obj_llave As New CspParameters()
            ' The container name depends only on the user id. Each call for the same user
            ' therefore opens the same persisted key pair, and the 2048-bit size applies only when
            ' that pair is first created.
            t_obj_llave.KeyContainerName = "samm_firma_" & m_int_usuario
            Using t_obj_rsa As New RSACryptoServiceProvider(2048, t_obj_llave)
                Dim t_obj_json As New JObject()
                t_obj_json("tabla") = p_str_tabla
                t_obj_json("idObjeto") = p_int_idObjeto
                t_obj_json("usuario") = m_int_usuario
                ' The digest is a plain SHA-256 of the attachments, so a receiver can compare
                ' content without the key.
                t_obj_json("digesto") = Convert.ToBase64String(SHA256.Create().ComputeHash(p_by_adjuntos))
                ' The signature covers the same bytes as the digest, and the public key written
                ' below is enough to verify it.
                t_obj_json("firma") = Convert.ToBase64String(t_obj_rsa.SignData(p_by_adjuntos, "SHA256"))
                ' False exports only the public half of the pair, never the private parameters.
                t_obj_json("llavePublica") = t_obj_rsa.ToXmlString(False)
                Return t_obj_json.ToString()
            End Using
        End Function
    End Class

End Namespace
