Imports capadatos.samm_datos

Namespace Global.samm_logica

    Public Class Documento
        ''' <summary>
        ''' Inserts the item exactly as filled and returns "" for success. A database error is not
        ''' turned into a message; it propagates as an exception.
        ''' </summary>
        Public Shared Function f_str_guardarItemDocumento(ByVal p_obj_item As doc_itemDocumento, ByVal p_bln_dato1 As Boolean, ByVal p_str_licencia As String, ByVal p_str_empresa As String, ByVal p_int_usuario As Integer, ByVal p_bln_dato2 As Boolean, ByVal p_int_dato As Integer, ByVal p_str_dato As String) As String
            p_obj_item.s_insertar()
            Return ""
        End Function
    End Class

End Namespace
