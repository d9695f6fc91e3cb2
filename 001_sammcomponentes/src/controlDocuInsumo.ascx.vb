Imports System.Data
Imports samm_controles
Imports capadatos.samm_datos
Imports capadatos.seguridad
Imports System.Web.UI.WebControls
Imports samm_logica
Imports System.Web.UI
Imports samm_span
Imports samm_web.web
Imports System.Web.UI.MasterPage

Partial Class controles_doc_inc_cargarItemDocumento
    Inherits cargueArchivos
    ''' <summary>
    ''' The document id lives in ViewState, so it survives postbacks. Zero means no fixed document:
    ''' each spreadsheet row must then name its own document in a column chosen from drp_documento.
    ''' </summary>
    Private Property m_int_idDocumento() As Integer
        Get
            Return ViewState("m_int_idDocumento")
        End Get
        Set(ByVal value As Integer)
            ViewState("m_int_idDocumento") = value
        End Set
    End Property
    ''' <summary>
    ''' Ordinal of the spreadsheet column that holds the document number, taken from drp_documento's
    ''' selected value. f_str_registrarItemDocumento reads it through ItemArray, and it only matters
    ''' when m_int_idDocumento is 0.
    ''' </summary>
    Private Property m_int_columnaDocumento() As Integer
        Get
            Return ViewState("m_int_columnaDocumento")
        End Get
        Set(ByVal value As Integer)
            ViewState("m_int_columnaDocumento") = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every request, including postbacks, so the query-string id, the temp file path and
    ''' the table name are set again before any click handler uses them.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Call s_inicializarcontroles()
    End Sub
    Protected Sub lnk_plantilla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnk_plantilla.Click
        Call s_plantillaItemDocumento()
    End Sub
    ''' <summary>
    ''' Imports the rows of the sheet already uploaded. It relies on imbAceptar having run first, so
    ''' that the column drop-downs hold a mapping.
    ''' </summary>
    Protected Sub bti_actualizar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_actualizar.Click
        Call s_cargarInformacion(f_str_empresaActual)
    End Sub
    ''' <summary>
    ''' First step of the import: it uploads the file and fills every mapping drop-down with the
    ''' sheet's column headers.
    ''' </summary>
    Protected Sub imbAceptar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbAceptar.Click
        Call cargarDrops()
    End Sub
    Private Sub s_inicializarcontroles()
        ' The implicit conversion turns a missing "d" parameter into 0, which puts the control in
        ' per-row document mode.
        m_int_idDocumento = Request.QueryString("d")
        ' The temp workbook name carries the current user id, so users uploading at the same time
        ' write to different files on the same server path.
        m_str_nombreArchivo = Server.MapPath("../../plantillas/temp/") & "doc_itemDocumento_" & f_int_usuarioActual() & ".xls"
        m_str_tabla = "doc_itemDocumento"
        lbl_catalogo.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cat_catalogo_catalogo")
        lbl_descripcion.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_itemdocumento")
        lbl_cantidad.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_cantidadplaneado")
        lbl_valor.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_valorunitarioplaneado")
        lbl_descuento.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_porcdto")
        lbl_subtotal.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_subtotalplaneado")
        lbl_descripcion.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_itemdocumento")
        lbl_iva.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_porciva")
        lbl_total.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_itemdocumento_totalplaneado")
        lnk_plantilla.Text = f_str_textoDesdeArchivoRecurso("res_controles", "descargar")
        ' The document-column label, drop-down and its validator are shown only when no document
        ' id came in the query string, matching the extra "Documento" column in the template.
        If m_int_idDocumento = 0 Then
            lbl_documento.Text = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_documento_catalogo_tempario_id_documento")
            lbl_documento.Visible = True
            drp_documento.Visible = True
            rfv_documento.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Builds an empty table with only headers and exports it as a template. With a fixed document
    ''' it has 8 columns; with m_int_idDocumento = 0 a leading "Documento" column makes 9.
    ''' </summary>
    Private Sub s_plantillaItemDocumento()
        Dim m_dtt_datos As New DataTable
        If m_int_idDocumento = 0 Then
            m_dtt_datos.Columns.Add("Documento")
        End If
        m_dtt_datos.Columns.Add("catalogo")
        m_dtt_datos.Columns.Add("descripcion")
        m_dtt_datos.Columns.Add("cantidad")
        m_dtt_datos.Columns.Add("valorUnitario")
        m_dtt_datos.Columns.Add("descuento")
        m_dtt_datos.Columns.Add("subtotal")
        m_dtt_datos.Columns.Add("iva")
        m_dtt_datos.Columns.Add("total")
        Call s_exportarExcel(m_dtt_datos, "doc_itemdocumento", Nothing)
    End Sub

    Private Sub cargarDrops()
        Dim m_drw_nuevo As DataRow
        Dim m_dtt_columnas As DataTable
        Dim m_int_contador As Integer
        Dim m_dtc_columna As DataColumn

        ' The upload writes the posted file to the per-user path, then the sheet named in txt_hoja
        ' is loaded. Both return messages that are appended to txtLog.
        txtLog.Text = f_str_subirArchivo(m_str_nombreArchivo, ful_archivo.PostedFile, "*")
        txtLog.Text &= f_str_cargarHoja("*", txt_hoja.Text)
        m_dtt_columnas = New DataTable
        m_dtt_columnas.Columns.Add("columna")
        m_dtt_columnas.Columns.Add("numero")
        ' Column ordinals start at 0 and follow the sheet's header order. For example, headers
        ' catalogo, descripcion, cantidad give the rows ("catalogo",0), ("descripcion",1),
        ' ("cantidad",2).
        m_int_contador = 0
        ' m_dtt_archivo being Nothing after the load is treated as a failed load and reported with
        ' the generic save error.
        If m_dtt_archivo IsNot Nothing Then
            For Each m_dtc_columna In m_dtt_archivo.Columns
                m_drw_nuevo = m_dtt_columnas.NewRow
                m_drw_nuevo("numero") = m_int_contador
                m_int_contador += 1
                m_drw_nuevo("columna") = m_dtc_columna.ColumnName
                m_dtt_columnas.Rows.Add(m_drw_nuevo)
            Next
            ' drp_documento is bound only in per-row document mode, mirroring when it was made
            ' visible in s_inicializarcontroles.
            If m_int_idDocumento = 0 Then
                s_dropsData(drp_documento, m_dtt_columnas)
            End If
            s_dropsData(drp_catalogo, m_dtt_columnas)
            s_dropsData(drp_descripcion, m_dtt_columnas)
            s_dropsData(drp_cantidad, m_dtt_columnas)

            s_dropsData(drp_valor, m_dtt_columnas)
            s_dropsData(drp_descuento, m_dtt_columnas)
            s_dropsData(drp_subtotal, m_dtt_columnas)
            s_dropsData(drp_iva, m_dtt_columnas)
            s_dropsData(drp_total, m_dtt_columnas)
        Else
            txtLog.Text &= Resources.res_mensajes.errorGuardar
        End If
    End Sub
    ''' <summary>
    ''' Each item shows a header name and carries its ordinal as the value. A placeholder with an
    ''' empty value is inserted at index 0 and selected, so no column is mapped until the user picks
    ''' one. f_int_valorSeleccionadoDRP turns that empty value into -1.
    ''' </summary>
    Private Sub s_dropsData(ByRef p_drp As DropDownList, ByVal p_dtt As DataTable)
        p_drp.DataTextField = "columna"
        p_drp.DataValueField = "numero"
        p_drp.DataSource = p_dtt
        p_drp.DataBind()
        p_drp.Items.Insert(0, New ListItem(Resources.res_controles.seleccione, ""))
        p_drp.SelectedIndex = 0
    End Sub
    Public Sub s_cargarInformacion(ByVal p_str_eid As String)
        Dim m_str_log As String = ""
        Dim m_str_mensaje_1 As String = ""
        Dim m_int_insertado As Integer = 0
        Dim m_int_noEncontrado As Integer = 0
        Dim m_drw_nuevo As DataRow
        Dim m_str_mensaje As String = ""
        Dim m_str_idCatalogo_noEncontrado As String = ""
        txtLog.Text = ""
        ' The sheet is loaded again from the per-user temp file on this postback rather than kept
        ' between requests. Processing continues only if this load wrote nothing to the cleared
        ' txtLog.
        txtLog.Text &= f_str_cargarHoja("*", txt_hoja.Text)
        If m_dtt_archivo IsNot Nothing Then
            ' A sheet with 9 columns, the template width when "Documento" is included, takes this
            ' branch. The Else branch runs the same per-row steps.
            If m_dtt_archivo.Columns.Count = 9 Then
                If txtLog.Text = "" Then
                    ' Empty rows are handled before s_obtenerDetalleIdDocumento adds the
                    ' id_catalogo column that every row is tested against below.
                    Call s_removerFilasVacias()
                    Call s_obtenerDetalleIdDocumento()
                    For Each m_drw_nuevo In m_dtt_archivo.Rows
                        m_str_mensaje_1 = ""
                        m_str_mensaje = ""
                        ' An id_catalogo of 0 means the code in the mapped catalog column matched
                        ' no catalog. The row is counted as not found and its code is listed in
                        ' the log.
                        If m_drw_nuevo("id_catalogo") = 0 Then
                            m_str_idCatalogo_noEncontrado &= "no existe el catalogo:" & m_drw_nuevo("catalogo") & vbNewLine
                            m_int_noEncontrado += 1
                        Else
                            If m_int_idDocumento = 0 Then
                                ' The document column ordinal is refreshed from the drop-down on
                                ' every row, just before f_str_registrarItemDocumento reads it.
                                m_int_columnaDocumento = drp_documento.SelectedValue
                            End If
                            ' An empty return means the item was saved. Any message, from
                            ' validation or from the save itself, counts the row as not found.
                            m_str_mensaje = f_str_registrarItemDocumento(m_drw_nuevo)
                            If m_str_mensaje = "" Then
                                m_int_insertado += 1
                            Else
                                m_int_noEncontrado += 1
                            End If
                        End If
                    Next
                End If
            Else
                If txtLog.Text = "" Then
                    Call s_removerFilasVacias()
                    Call s_obtenerDetalleIdDocumento()
                    For Each m_drw_nuevo In m_dtt_archivo.Rows
                        m_str_mensaje_1 = ""
                        m_str_mensaje = ""
                        If m_drw_nuevo("id_catalogo") = 0 Then
                            m_str_idCatalogo_noEncontrado &= "no existe el catalogo:" & m_drw_nuevo("catalogo") & vbNewLine
                            m_int_noEncontrado += 1
                        Else
                            If m_int_idDocumento = 0 Then
                                m_int_columnaDocumento = drp_documento.SelectedValue
                            End If
                            m_str_mensaje = f_str_registrarItemDocumento(m_drw_nuevo)
                            If m_str_mensaje = "" Then
                                m_int_insertado += 1
                            Else
                                m_int_noEncontrado += 1
                            End If
                        End If
                    Next
                End If
            End If
            ' Summary for the log file. For example, 5 saved rows and 2 failures give "5
            ' registro(s) insertados" and "2 registro(s) no encontrados", followed by the missing
            ' catalog codes. The failure count includes rows rejected for reasons other than a
            ' missing catalog.
            m_str_mensaje_1 = m_int_insertado & " registro(s) insertados" & vbNewLine
            m_str_mensaje_1 &= m_int_noEncontrado & " registro(s) no encontrados" & vbNewLine & "CODIGOS NO ENCONTRADOS" & vbNewLine & m_str_idCatalogo_noEncontrado
            m_str_log = m_str_mensaje_1 & m_str_log
            ' The log name drops the first four characters of m_str_tabla. "doc_itemDocumento" (17
            ' characters) keeps its last 13, "itemDocumento", giving "logitemDocumento_<user>.txt"
            ' in the temp folder.
            txtLog.Text &= f_str_guardarArchivoPlano(Server.MapPath("../../plantillas/temp") & "/log" & Right(m_str_tabla, m_str_tabla.Length - 4) & "_" & f_int_usuarioActual() & ".txt", m_str_log)
            hprLog.Text = f_str_textoDesdeArchivoRecurso("res_controles", "verLog")
            ' The link uses the same relative folder and file name as the saved log, so it opens
            ' the file just written.
            hprLog.NavigateUrl = "../../plantillas/temp/log" & Right(m_str_tabla, m_str_tabla.Length - 4) & "_" & f_int_usuarioActual() & ".txt"
            ' The success message replaces the log text only when neither the sheet load nor the
            ' log save added any message.
            If txtLog.Text = "" Then
                txtLog.Text = Resources.res_mensajes.actualizacionSatisfactoria
            End If
        Else
            txtLog.Text &= Resources.res_mensajes.errorGuardar
        End If
    End Sub


    ''' <summary>
    ''' Returns the mapped column ordinal, or -1 when the placeholder (empty value) is selected.
    ''' Callers test for -1 before reading optional columns.
    ''' </summary>
    Private Function f_int_valorSeleccionadoDRP(ByRef p_drp As DropDownList) As Integer
        If IsNumeric(p_drp.SelectedValue) Then
            Return p_drp.SelectedValue
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Resolves catalog ids with a single query: it builds one quoted list of all codes and matches
    ''' it against codigoInventario, catalogo_codigo or catalogo. Each row is then looked up in
    ''' memory, trying those three columns in that order.
    ''' </summary>
    Private Sub s_obtenerIdsDetalle()
        Dim m_str_idCatalogo As String = ""
        Dim m_dtt_catalogo As DataTable = Nothing
        Dim m_drw_nuevo As DataRow
        Dim m_drw_COD As DataRow
        ' The code column is identified by the drop-down's display text, that is the header name,
        ' not by its ordinal value.
        Dim m_str_campoCodigo As String = drp_catalogo.SelectedItem.Text
        If m_dtt_archivo.Columns.Contains(m_str_campoCodigo) Then
            m_dtt_archivo.Columns.Add("id_catalogo")
            For Each m_drw_nuevo In m_dtt_archivo.Rows
                ' Single quotes are doubled to keep each code a valid SQL literal, and each code
                ' is prefixed with a comma. For codes A1 and B'2 this builds ",'A1','B''2'", and
                ' the leading comma is removed further down.
                m_str_idCatalogo &= ",'" & Convert.ToString(m_drw_nuevo(m_str_campoCodigo)).Replace("'", "''") & "'"
            Next
        End If
        If m_str_idCatalogo <> "" Then
            m_str_idCatalogo = m_str_idCatalogo.Remove(0, 1)
            m_dtt_catalogo = f_dtt_consultar("cat_catalogo", "codigoInventario in( " & m_str_idCatalogo & ") or catalogo_codigo in(" & m_str_idCatalogo & ") or [catalogo] in (" & m_str_idCatalogo & ")")
        End If
        For Each m_drw_COD In m_dtt_archivo.Rows
            With m_dtt_catalogo.DefaultView
                ' CurrentRows keeps deleted rows of the catalog result out of the filtered view.
                .RowStateFilter = DataViewRowState.CurrentRows
                .RowFilter = "codigoInventario='" & m_drw_COD(m_str_campoCodigo) & "'"
                If .ToTable().Rows.Count > 0 Then
                    m_drw_COD("id_catalogo") = .ToTable().Rows(0)("id")
                Else
                    .RowFilter = "catalogo_codigo='" & m_drw_COD(m_str_campoCodigo) & "'"
                    If .ToTable().Rows.Count > 0 Then
                        m_drw_COD("id_catalogo") = .ToTable().Rows(0)("id")
                    Else
                        .RowFilter = "catalogo='" & m_str_campoCodigo & "'"
                        If .ToTable().Rows.Count > 0 Then
                            m_drw_COD("id_catalogo") = .ToTable().Rows(0)("id")
                        Else
                            m_drw_COD("id_catalogo") = 0
                        End If
                    End If

                End If
            End With
        Next
    End Sub


    ''' <summary>
    ''' Resolves each row's catalog code to an id with one query per row. A row gets the first
    ''' matching catalog's id, or 0 when nothing matches.
    ''' </summary>
    Private Sub s_obtenerDetalleIdDocumento()
        Dim m_str_idCatalogo As String = ""
        Dim m_dtt_catalogo As DataTable = Nothing
        Dim m_drw_nuevo As DataRow
        Dim m_str_campoCodigo As String = drp_catalogo.SelectedItem.Text

        ' Columns.Add with only a name creates a String column, so ids are stored as text and
        ' converted back when compared with 0 or assigned to a_int_id_catalogo.
        If m_dtt_archivo.Columns.Contains(m_str_campoCodigo) Then
            m_dtt_archivo.Columns.Add("id_catalogo")
        Else
            ' When the selected header is not in the sheet (for example the placeholder text),
            ' id_catalogo becomes a computed Integer column with expression "0". Every row then
            ' reads 0 and is reported as a missing catalog.
            m_dtt_archivo.Columns.Add("id_catalogo", GetType(Integer), "0")
            Exit Sub
        End If
        For Each m_drw_nuevo In m_dtt_archivo.Rows
            Dim m_str_codigo As String = Convert.ToString(m_drw_nuevo(m_str_campoCodigo)).Replace("'", "''")
            ' The same code is tried against three catalog columns joined by OR, after quote
            ' doubling. If several catalogs match, the first row returned wins.
            m_dtt_catalogo = f_dtt_consultar("cat_catalogo", "codigoInventario = '" & m_str_codigo & "' or catalogo_codigo ='" & m_str_codigo & "' or [catalogo] = '" & m_str_codigo & "'")
            If m_dtt_catalogo.Rows.Count > 0 Then
                m_drw_nuevo("id_catalogo") = m_dtt_catalogo.Rows(0)("id")
            Else
                m_drw_nuevo("id_catalogo") = 0
            End If
        Next


    End Sub

    ''' <summary>
    ''' Every query goes through cat_catalogo.f_dttcat_catalogos with the given filter and optional
    ''' field list. A Nothing filter returns Nothing without querying.
    ''' </summary>
    Private Function f_dtt_consultar(ByVal p_str_tabla As String, ByVal p_str_filtro As String, Optional ByVal p_str_campos As String = "") As DataTable
        Dim m_dtt_consultar As DataTable = Nothing
        If p_str_filtro IsNot Nothing Then m_dtt_consultar = cat_catalogo.f_dttcat_catalogos(p_str_filtro, "", p_str_campos, "")
        Return m_dtt_consultar
    End Function
    ''' <summary>
    ''' Fills a doc_itemDocumento from one sheet row. Each field is taken from its mapped column
    ''' when that column is mapped and not null; otherwise a fallback is used. Every failed check
    ''' appends the generic save error, and the item is saved only if no error was collected.
    ''' </summary>
    Private Function f_str_registrarItemDocumento(ByVal p_dtr_fila As DataRow) As String
        Dim m_str_mensaje As String = ""
        Dim m_obj_itemDocumento As doc_itemDocumento = New doc_itemDocumento(f_int_usuarioActual)
        With m_obj_itemDocumento
            .a_int_id_catalogo = p_dtr_fila("id_catalogo")
            .a_str_itemDocumento = p_dtr_fila(f_int_valorSeleccionadoDRP(drp_descripcion))


            Dim m_obj_catalogo As cat_catalogo
            Dim m_str_cadena As String = ""
            Dim m_dtt_comision As DataTable
            Dim m_obj_usuario As seg_usuario
            Dim m_dbl_valorDcto As Double
            Dim m_dbl_subtotal As Double
            Dim m_dbl_valorNeto As Double

            m_str_cadena = ""
            ' Quantity has no fallback: a null cell is an error, and a non-numeric value fails the
            ' IsNumeric check below.
            If Not IsDBNull(p_dtr_fila(f_int_valorSeleccionadoDRP(drp_cantidad))) Then
                m_str_cadena = p_dtr_fila(f_int_valorSeleccionadoDRP(drp_cantidad))
            Else
                m_str_mensaje &= Resources.res_mensajes.errorGuardar
            End If

            m_obj_catalogo = New cat_catalogo(p_dtr_fila("id_catalogo"), f_int_usuarioActual)

            If (IsNumeric(m_str_cadena)) Then
                .a_dbl_cantidadPlaneado = m_str_cadena
            Else
                m_str_mensaje &= Resources.res_mensajes.errorGuardar
            End If

            ' When the unit price column is unmapped or empty, the catalog's precioVenta is used.
            ' A price of 0 is treated as missing and rejected.
            If f_int_valorSeleccionadoDRP(drp_valor) >= 0 AndAlso Not IsDBNull(p_dtr_fila(f_int_valorSeleccionadoDRP(drp_valor))) Then
                m_str_cadena = p_dtr_fila(f_int_valorSeleccionadoDRP(drp_valor))
                If IsNumeric(m_str_cadena) Then
                    .a_dbl_valorUnitarioPlaneado = m_str_cadena
                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            Else
                If m_obj_catalogo.a_dbl_precioVenta <> 0 Then
                    .a_dbl_valorUnitarioPlaneado = m_obj_catalogo.a_dbl_precioVenta
                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            End If


            ' When the discount column is unmapped or empty, the percentage is the descuentoMaximo
            ' of the first active commission for the current user's cargo and the catalog's
            ' subtipo. If there is no such commission, the row fails.
            If f_int_valorSeleccionadoDRP(drp_descuento) >= 0 AndAlso Not IsDBNull(p_dtr_fila(f_int_valorSeleccionadoDRP(drp_descuento))) Then
                m_str_cadena = p_dtr_fila(f_int_valorSeleccionadoDRP(drp_descuento))
                If IsNumeric(m_str_cadena) Then
                    .a_dbl_porcdto = m_str_cadena
                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            Else
                m_obj_usuario = New seg_usuario(f_int_usuarioActual, CInt(f_str_empresaActual))
                m_dtt_comision = com_comision.f_dttcom_comisiones("active=1 and id_cargo=" & m_obj_usuario.a_int_id_cargo & " and   id_subTipoCatalogo=" & m_obj_catalogo.a_int_id_subTipoCatalogo, "", "", "")
                If m_dtt_comision.Rows.Count > 0 Then
                    .a_dbl_porcdto = m_dtt_comision.Rows(0)("descuentoMaximo")

                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            End If

            ' A missing subtotal is computed as unit price times quantity. For example, 3 × 1500 =
            ' 4500. A result of 0 or less is rejected, which also catches a missing price or
            ' quantity.
            If f_int_valorSeleccionadoDRP(drp_subtotal) >= 0 AndAlso Not IsDBNull(p_dtr_fila(f_int_valorSeleccionadoDRP(drp_subtotal))) Then
                m_str_cadena = p_dtr_fila(f_int_valorSeleccionadoDRP(drp_subtotal))
                If IsNumeric(m_str_cadena) Then
                    .a_dbl_subtotalPlaneado = m_str_cadena
                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            Else
                m_dbl_subtotal = .a_dbl_valorUnitarioPlaneado * .a_dbl_cantidadPlaneado
                If m_dbl_subtotal > 0 Then
                    .a_dbl_subtotalPlaneado = m_dbl_subtotal
                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            End If


            ' IVA is optional and defaults to 0 when unmapped or empty.
            If f_int_valorSeleccionadoDRP(drp_iva) >= 0 AndAlso Not IsDBNull(p_dtr_fila(f_int_valorSeleccionadoDRP(drp_iva))) Then
                m_str_cadena = p_dtr_fila(f_int_valorSeleccionadoDRP(drp_iva))
                If IsNumeric(m_str_cadena) Then
                    .a_dbl_porciva = m_str_cadena
                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            Else
                .a_dbl_porciva = 0
            End If

            ' A missing total is the subtotal less the discount percentage. For example, 4500 with
            ' 10 gives a discount of 450 and a total of 4050. IVA is not added, and a 100%
            ' discount makes the net 0, which is rejected.
            If f_int_valorSeleccionadoDRP(drp_total) >= 0 AndAlso Not IsDBNull(p_dtr_fila(f_int_valorSeleccionadoDRP(drp_total))) Then
                m_str_cadena = p_dtr_fila(f_int_valorSeleccionadoDRP(drp_total))
                If IsNumeric(m_str_cadena) Then
                    .a_dbl_totalPlaneado = m_str_cadena
                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            Else
                m_dbl_valorDcto = .a_dbl_subtotalPlaneado * .a_dbl_porcdto / 100
                m_dbl_valorNeto = .a_dbl_subtotalPlaneado - m_dbl_valorDcto
                If m_dbl_valorNeto > 0 Then
                    .a_dbl_totalPlaneado = m_dbl_valorNeto
                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            End If


            If m_int_idDocumento = 0 Then
                ' The cell is split on "-". With three or more parts, every part but the last
                ' forms the prefix: "FAC-NORTE-123" gives prefix "FAC-NORTE". With fewer parts,
                ' the first part is the prefix: "FAC-123" gives "FAC", and "123" gives "123".
                Dim m_str_numDocumento As String = p_dtr_fila.ItemArray(m_int_columnaDocumento)
                Dim m_str_prefijo As String = ""
                Dim m_arr_documento As String()
                m_arr_documento = m_str_numDocumento.Split("-")
                Dim m_int_contador As Integer
                If m_arr_documento.Length > 2 Then
                    For m_int_contador = 0 To m_arr_documento.Length - 2
                        m_str_prefijo &= m_arr_documento(m_int_contador) & "-"
                    Next
                    m_str_prefijo = m_str_prefijo.TrimEnd("-")
                Else
                    m_str_prefijo = m_arr_documento(0)
                End If

                ' In SQL, AND binds tighter than OR. The filter therefore matches prefix plus last
                ' segment (spaces removed), or documento_codigo equal to the whole cell. The first
                ' matching document is used.
                Dim m_dtt_documento As DataTable = doc_documento.f_dttdoc_documentos(" prefijo = '" & m_str_prefijo.Replace(" ", "").Replace("'", "''") & "' and documento_numero = '" & m_str_numDocumento.Split("-")(m_str_numDocumento.Split("-").Length - 1).Replace(" ", "").Replace("'", "''") & "' or documento_codigo = '" & m_str_numDocumento.Replace("'", "''") & "'", "", "", "")
                If m_dtt_documento.Rows.Count > 0 Then
                    .a_int_id_documento = m_dtt_documento.Rows(0)("id")
                Else
                    m_str_mensaje &= Resources.res_mensajes.errorGuardar
                End If
            Else
                .a_int_id_documento = m_int_idDocumento
            End If

            If m_str_mensaje = "" Then
                ' The save runs only when every field passed. Its returned message becomes this
                ' function's result.
                m_str_mensaje = Documento.f_str_guardarItemDocumento(m_obj_itemDocumento, True, f_str_licencia(True), f_str_empresaActual, f_int_usuarioActual, True, 0, "")
            End If
        End With
        ' An empty string tells s_cargarInformacion the row was inserted.
        Return m_str_mensaje
    End Function
End Class
