Imports System.Data
Imports System.IO
Imports System.Configuration
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel

''' <summary>
''' Base de los controles de usuario que cargan archivos: sube la hoja de Excel (.xls), la lee
''' como tabla y exporta tablas como hojas.
''' </summary>
Public Class cargueArchivos
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Path of the uploaded sheet on disk; f_str_cargarHoja opens this path, so it must be set
    ''' before that call.
    ''' </summary>
    Protected m_str_nombreArchivo As String
    Protected m_str_tabla As String
    ''' <summary>
    ''' Rows read by f_str_cargarHoja, with every value as text or DBNull; the other members that
    ''' use it expect a successful load first.
    ''' </summary>
    Protected m_dtt_archivo As DataTable

    ''' <summary>
    ''' Saves the posted file to p_str_ruta. Like the other f_str_ helpers, it returns "" on success
    ''' or a message ending in a newline, so callers can append results into one log. A missing
    ''' upload or a zero-length upload is reported without touching the disk.
    ''' </summary>
    Protected Function f_str_subirArchivo(ByVal p_str_ruta As String, ByVal p_obj_archivo As HttpPostedFile, ByVal p_str_extension As String) As String
        If p_obj_archivo Is Nothing OrElse p_obj_archivo.ContentLength = 0 Then Return "No se seleccionó ningún archivo" & vbNewLine
        Try
            p_obj_archivo.SaveAs(p_str_ruta)
        Catch ex As Exception
            Return "No se pudo guardar el archivo: " & ex.Message & vbNewLine
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Lee la hoja en m_dtt_archivo: la primera fila da los nombres de las columnas y las celdas
    ''' vacías quedan en DBNull. Si no se puede leer, m_dtt_archivo queda en Nothing.
    ''' </summary>
    Protected Function f_str_cargarHoja(ByVal p_str_extension As String, ByVal p_str_hoja As String) As String
        Dim t_obj_hoja As ISheet
        Dim t_obj_fila As IRow
        Dim t_drw_fila As DataRow
        Dim t_dtt_hoja As New DataTable
        m_dtt_archivo = Nothing
        Try
            ' HSSFWorkbook reads the whole stream when it is built, so the file is closed before
            ' any row is read and is not held open during the loops.
            Using t_obj_archivo As New FileStream(m_str_nombreArchivo, FileMode.Open, FileAccess.Read)
                t_obj_hoja = New HSSFWorkbook(t_obj_archivo).GetSheet(p_str_hoja)
            End Using
            If t_obj_hoja Is Nothing Then Return "La hoja " & p_str_hoja & " no existe en el archivo" & vbNewLine
            ' The header is the first row the sheet actually has, not always row 0. An empty sheet
            ' gives Nothing here, and the resulting exception comes back through the catch as an
            ' unreadable file.
            t_obj_fila = t_obj_hoja.GetRow(t_obj_hoja.FirstRowNum)
            ' LastCellNum is one past the last cell index. A blank header cell gets a default
            ' column name from DataTable, and two equal headers throw, which the catch reports.
            For t_int_columna As Integer = 0 To t_obj_fila.LastCellNum - 1
                t_dtt_hoja.Columns.Add(Convert.ToString(t_obj_fila.GetCell(t_int_columna)))
            Next
            ' Data runs from the row after the header through LastRowNum inclusive. A row missing
            ' in the sheet comes back from GetRow as Nothing and becomes an all-DBNull row.
            For t_int_fila As Integer = t_obj_hoja.FirstRowNum + 1 To t_obj_hoja.LastRowNum
                t_obj_fila = t_obj_hoja.GetRow(t_int_fila)
                t_drw_fila = t_dtt_hoja.NewRow
                For t_int_columna As Integer = 0 To t_dtt_hoja.Columns.Count - 1
                    Dim t_str_valor As String = If(t_obj_fila Is Nothing, "", Convert.ToString(t_obj_fila.GetCell(t_int_columna)))
                    ' Empty strings are left as DBNull, so a blank cell and a missing cell look
                    ' the same to s_removerFilasVacias and to later checks.
                    If t_str_valor <> "" Then t_drw_fila(t_int_columna) = t_str_valor
                Next
                t_dtt_hoja.Rows.Add(t_drw_fila)
            Next
        Catch ex As Exception
            Return "No se pudo leer el archivo: " & ex.Message & vbNewLine
        End Try
        m_dtt_archivo = t_dtt_hoja
        Return ""
    End Function

    Protected Sub s_removerFilasVacias()
        ' Walks backwards so that RemoveAt does not shift rows still to be visited. m_dtt_archivo
        ' must not be Nothing, so call this only after f_str_cargarHoja returned "".
        For t_int_fila As Integer = m_dtt_archivo.Rows.Count - 1 To 0 Step -1
            If m_dtt_archivo.Rows(t_int_fila).ItemArray.All(Function(p_obj_valor) IsDBNull(p_obj_valor)) Then
                m_dtt_archivo.Rows.RemoveAt(t_int_fila)
            End If
        Next
    End Sub

    ''' <summary>
    ''' p_str_nombre names both the sheet and the downloaded file, so exporting a table named items
    ''' sends items.xls with a sheet called items.
    ''' </summary>
    Protected Sub s_exportarExcel(ByVal p_dtt_datos As DataTable, ByVal p_str_nombre As String, ByVal p_obj_dato As Object)
        Dim t_obj_libro As New HSSFWorkbook
        Dim t_obj_hoja As ISheet = t_obj_libro.CreateSheet(p_str_nombre)
        Dim t_obj_fila As IRow = t_obj_hoja.CreateRow(0)
        For Each t_dtc_columna As DataColumn In p_dtt_datos.Columns
            t_obj_fila.CreateCell(t_dtc_columna.Ordinal).SetCellValue(t_dtc_columna.ColumnName)
        Next
        For Each t_drw_dato As DataRow In p_dtt_datos.Rows
            ' Each row goes under the last one written: after the header LastRowNum is 0, so the
            ' first data row lands at 1. Every value is written as text, with DBNull becoming "".
            t_obj_fila = t_obj_hoja.CreateRow(t_obj_hoja.LastRowNum + 1)
            For Each t_dtc_columna As DataColumn In p_dtt_datos.Columns
                t_obj_fila.CreateCell(t_dtc_columna.Ordinal).SetCellValue(Convert.ToString(t_drw_dato(t_dtc_columna)))
            Next
        Next
        ' Clear drops any page output already buffered, so the response carries only the workbook.
        ' Response.End then stops the request, and no code after this call runs.
        Response.Clear()
        Response.ContentType = "application/vnd.ms-excel"
        Response.AddHeader("Content-Disposition", "attachment; filename=" & p_str_nombre & ".xls")
        t_obj_libro.Write(Response.OutputStream)
        Response.End()
    End Sub

    ''' <summary>
    ''' Writes the text to p_str_ruta, replacing any existing file, and returns "" or an error line
    ''' in the same style as the upload.
    ''' </summary>
    Protected Function f_str_guardarArchivoPlano(ByVal p_str_ruta As String, ByVal p_str_texto As String) As String
        Try
            File.WriteAllText(p_str_ruta, p_str_texto)
        Catch ex As Exception
            Return "No se pudo guardar el archivo: " & ex.Message & vbNewLine
        End Try
        Return ""
    End Function

    Protected Function f_str_textoDesdeArchivoRecurso(ByVal p_str_archivo As String, ByVal p_str_llave As String) As String
        ' Resolves any global resource by file and key for derived controls; a missing key gives
        ' Nothing.
        Return CStr(HttpContext.GetGlobalResourceObject(p_str_archivo, p_str_llave))
    End Function

    ''' <summary>
    ''' El usuario y la empresa que el ingreso al programa deja en la sesión.
    ''' </summary>
    Protected Function f_int_usuarioActual() As Integer
        Return CInt(Session("id_usuario"))
    End Function

    ''' <summary>
    ''' Kept as text, unlike the user id; Nothing when the session holds no company.
    ''' </summary>
    Protected Function f_str_empresaActual() As String
        Return CStr(Session("id_empresa"))
    End Function

    ''' <summary>
    ''' Value of the licencia key in appSettings, or Nothing when the key is absent.
    ''' </summary>
    Protected Function f_str_licencia(ByVal p_bln_dato As Boolean) As String
        Return ConfigurationManager.AppSettings("licencia")
    End Function

End Class
