Imports System.Data

Namespace seguridad

    Public Class seg_usuario
        Public Property a_int_id_cargo As Integer

        ''' <summary>
        ''' Looks up the user's cargo within the given company. With no matching row, a_int_id_cargo
        ''' stays 0.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_empresa As Integer)
            Dim t_dtt_usuario As DataTable = conexion.f_dtt_consultar("SELECT id_cargo FROM seg_usuario WHERE id = @p0 AND id_empresa = @p1", p_int_id, p_int_empresa)
            If t_dtt_usuario.Rows.Count > 0 Then a_int_id_cargo = t_dtt_usuario.Rows(0)("id_cargo")
        End Sub
    End Class

End Namespace
