Imports System.Data

Namespace samm_datos

    ''' <summary>
    ''' Reads the price and subtype of one catalog entry by id.
    ''' </summary>
    Public Class cat_catalogo
        Public Property a_dbl_precioVenta As Double
        Public Property a_int_id_subTipoCatalogo As Integer

        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_usuario As Integer)
            Dim t_dtt_catalogo As DataTable = conexion.f_dtt_consultar("SELECT precioVenta, id_subTipoCatalogo FROM cat_catalogo WHERE id = @p0", p_int_id)
            ' When no row matches, both properties keep their defaults of 0. A NULL in either
            ' column makes the assignment below throw.
            If t_dtt_catalogo.Rows.Count > 0 Then
                a_dbl_precioVenta = t_dtt_catalogo.Rows(0)("precioVenta")
                a_int_id_subTipoCatalogo = t_dtt_catalogo.Rows(0)("id_subTipoCatalogo")
            End If
        End Sub

        ''' <summary>
        ''' Lists catalog rows through conexion.f_dtt_listar; filter, order and fields follow that
        ''' method's rules.
        ''' </summary>
        Public Shared Function f_dttcat_catalogos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_dato As String) As DataTable
            Return conexion.f_dtt_listar("cat_catalogo", p_str_filtro, p_str_orden, p_str_campos)
        End Function
    End Class

    ''' <summary>
    ''' One document line held in memory. The caller fills its properties and then calls s_insertar,
    ''' which writes them all in a single row.
    ''' </summary>
    Public Class doc_itemDocumento
        Public Property a_int_id_catalogo As Integer
        Public Property a_str_itemDocumento As String
        Public Property a_dbl_cantidadPlaneado As Double
        Public Property a_dbl_valorUnitarioPlaneado As Double
        Public Property a_dbl_porcdto As Double
        Public Property a_dbl_subtotalPlaneado As Double
        Public Property a_dbl_porciva As Double
        Public Property a_dbl_totalPlaneado As Double
        Public Property a_int_id_documento As Integer

        ''' <summary>
        ''' Sets nothing, so numeric properties start at 0 and the text starts as Nothing.
        ''' </summary>
        Public Sub New(ByVal p_int_usuario As Integer)
        End Sub

        Public Sub s_insertar()
            ' The values are passed in the same order as the column list, @p0 id_documento through
            ' @p8 totalPlaneado. Reordering either side alone would store values in the wrong
            ' columns.
            conexion.s_ejecutar("INSERT INTO doc_itemDocumento (id_documento, id_catalogo, itemDocumento, cantidadPlaneado, valorUnitarioPlaneado, porcdto, subtotalPlaneado, porciva, totalPlaneado) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                                a_int_id_documento, a_int_id_catalogo, a_str_itemDocumento, a_dbl_cantidadPlaneado, a_dbl_valorUnitarioPlaneado, a_dbl_porcdto, a_dbl_subtotalPlaneado, a_dbl_porciva, a_dbl_totalPlaneado)
        End Sub
    End Class

    Public Class doc_documento
        ''' <summary>
        ''' Lists document rows with the filter and order rules of conexion.f_dtt_listar.
        ''' </summary>
        Public Shared Function f_dttdoc_documentos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_dato As String) As DataTable
            Return conexion.f_dtt_listar("doc_documento", p_str_filtro, p_str_orden, p_str_campos)
        End Function
    End Class

    Public Class com_comision
        ''' <summary>
        ''' Lists commission rows the same way.
        ''' </summary>
        Public Shared Function f_dttcom_comisiones(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_dato As String) As DataTable
            Return conexion.f_dtt_listar("com_comision", p_str_filtro, p_str_orden, p_str_campos)
        End Function
    End Class

End Namespace
