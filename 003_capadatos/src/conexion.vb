Imports System.Data
Imports System.Data.Common
Imports System.Configuration

''' <summary>
''' Conexión a la base de datos que web.config nombra "samm", por su proveedor y su cadena.
''' Los valores van como parámetros @p0, @p1...
''' </summary>
Public Class conexion

    Private Shared Function f_obj_comando(ByVal p_str_consulta As String, ByVal p_obj_valores As Object()) As DbCommand
        Dim t_obj_cadena As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("samm")
        Dim t_obj_conexion As DbConnection = DbProviderFactories.GetFactory(t_obj_cadena.ProviderName).CreateConnection()
        t_obj_conexion.ConnectionString = t_obj_cadena.ConnectionString
        t_obj_conexion.Open()
        Dim t_obj_comando As DbCommand = t_obj_conexion.CreateCommand()
        t_obj_comando.CommandText = p_str_consulta
        For t_int_valor As Integer = 0 To p_obj_valores.Length - 1
            Dim t_obj_parametro As DbParameter = t_obj_comando.CreateParameter()
            t_obj_parametro.ParameterName = "@p" & t_int_valor
            t_obj_parametro.Value = p_obj_valores(t_int_valor)
            t_obj_comando.Parameters.Add(t_obj_parametro)
        Next
        Return t_obj_comando
    End Function

    Public Shared Function f_dtt_consultar(ByVal p_str_consulta As String, ByVal ParamArray p_obj_valores As Object()) As DataTable
        Dim t_dtt_datos As New DataTable
        ' The connection is taken back from the command so the Using closes it as well. Load reads
        ' every row before the block ends.
        Using t_obj_comando As DbCommand = f_obj_comando(p_str_consulta, p_obj_valores), t_obj_conexion As DbConnection = t_obj_comando.Connection
            t_dtt_datos.Load(t_obj_comando.ExecuteReader())
        End Using
        Return t_dtt_datos
    End Function

    ''' <summary>
    ''' SELECT campos FROM tabla WHERE filtro, ordenado por orden si lo hay; el filtro va tal como llega.
    ''' </summary>
    Public Shared Function f_dtt_listar(ByVal p_str_tabla As String, ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String) As DataTable
        ' The WHERE clause is always written, so p_str_filtro must hold a condition. For example,
        ' ("cat_catalogo", "id = 1", "", "") gives SELECT * FROM cat_catalogo WHERE id = 1.
        Dim t_str_consulta As String = "SELECT " & If(p_str_campos = "", "*", p_str_campos) & " FROM " & p_str_tabla & " WHERE " & p_str_filtro
        If p_str_orden <> "" Then t_str_consulta &= " ORDER BY " & p_str_orden
        ' No parameters are passed, so any values must already sit inside the filter text.
        Return f_dtt_consultar(t_str_consulta)
    End Function

    ''' <summary>
    ''' For statements that return no rows; the connection is opened and closed around a single
    ''' execution.
    ''' </summary>
    Public Shared Sub s_ejecutar(ByVal p_str_consulta As String, ByVal ParamArray p_obj_valores As Object())
        Using t_obj_comando As DbCommand = f_obj_comando(p_str_consulta, p_obj_valores), t_obj_conexion As DbConnection = t_obj_comando.Connection
            t_obj_comando.ExecuteNonQuery()
        End Using
    End Sub

End Class
