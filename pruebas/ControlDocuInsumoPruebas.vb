Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports Xunit

Public Class ControlDocuInsumoPruebas
    ''' <summary>
    ''' Four directories above the test binaries; the tests expect App_Data/samm.db and
    ''' plantillas/temp below it.
    ''' </summary>
    Private Shared ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../"))
    ''' <summary>
    ''' The nine dropdowns of the page. drp_documento comes first, and each later entry at index i
    ''' matches Titulos(i - 1); Importar relies on this pairing.
    ''' </summary>
    Private Shared ReadOnly Listas As String() = {"drp_documento", "drp_catalogo", "drp_descripcion", "drp_cantidad", "drp_valor", "drp_descuento", "drp_subtotal", "drp_iva", "drp_total"}
    ''' <summary>
    ''' Header names of the eight item columns in a sheet.
    ''' </summary>
    Private Shared ReadOnly Titulos As String() = {"catalogo", "descripcion", "cantidad", "valorUnitario", "descuento", "subtotal", "iva", "total"}

    ''' <summary>
    ''' Builds .xls bytes in memory with one sheet. Entry i becomes row i, and a Nothing entry
    ''' leaves that row out, so ({"a"}, Nothing, {"b"}) writes rows 0 and 2. Only Double and String
    ''' values create cells, so a Nothing value leaves its cell blank.
    ''' </summary>
    Private Shared Function Hoja(ByVal p_str_nombre As String, ByVal ParamArray p_obj_filas As Object()()) As Byte()
        Dim t_obj_libro As New HSSFWorkbook
        Dim t_obj_hoja = t_obj_libro.CreateSheet(p_str_nombre)
        For t_int_fila As Integer = 0 To p_obj_filas.Length - 1
            If p_obj_filas(t_int_fila) Is Nothing Then Continue For
            Dim t_obj_fila = t_obj_hoja.CreateRow(t_int_fila)
            For t_int_columna As Integer = 0 To p_obj_filas(t_int_fila).Length - 1
                Dim t_obj_valor As Object = p_obj_filas(t_int_fila)(t_int_columna)
                If TypeOf t_obj_valor Is Double Then t_obj_fila.CreateCell(t_int_columna).SetCellValue(CDbl(t_obj_valor))
                If TypeOf t_obj_valor Is String Then t_obj_fila.CreateCell(t_int_columna).SetCellValue(CStr(t_obj_valor))
            Next
        Next
        Dim t_obj_archivo As New MemoryStream
        t_obj_libro.Write(t_obj_archivo)
        Return t_obj_archivo.ToArray()
    End Function

    Private Shared Function ListasLlenas(ByVal p_obj_pagina As Navegador) As Integer
        ' Counts the dropdowns rendered with at least one option; a dropdown missing from the page
        ' counts as empty.
        Return Listas.Count(Function(l) p_obj_pagina.Opciones(l).Length > 0)
    End Function

    ''' <summary>
    ''' Reads item rows straight from the SQLite file the site uses, ordered by id so rows come back
    ''' in insertion order. The filter is pasted into the SQL as given.
    ''' </summary>
    Private Shared Function Items(ByVal p_str_filtro As String) As DataTable
        Using t_obj_conexion As DbConnection = DbProviderFactories.GetFactory("Mono.Data.Sqlite").CreateConnection()
            t_obj_conexion.ConnectionString = "Data Source=" & Raiz & "App_Data/samm.db"
            t_obj_conexion.Open()
            Dim t_obj_comando = t_obj_conexion.CreateCommand()
            t_obj_comando.CommandText = "SELECT * FROM doc_itemDocumento WHERE " & p_str_filtro & " ORDER BY id"
            Dim t_dtt_items As New DataTable
            t_dtt_items.Load(t_obj_comando.ExecuteReader())
            Return t_dtt_items
        End Using
    End Function

    <Fact>
    Public Sub PaginaMuestraEtiquetasYDocumentoSoloSinD()
        Dim t_obj_pagina As New Navegador(1, "")
        Assert.Equal({"Documento", "Catálogo", "Descripción", "Cantidad", "Valor unitario", "% Descuento", "Subtotal", "% IVA", "Total"},
                     Listas.Select(Function(l) t_obj_pagina.Texto(l.Replace("drp_", "lbl_"))).ToArray())
        Assert.Contains("ctl_drp_documento", t_obj_pagina.Html)
        ' With ?d=1 the document is fixed by the query, so the document dropdown is not rendered.
        Assert.DoesNotContain("ctl_drp_documento", New Navegador(1, "?d=1").Html)
    End Sub

    <Fact>
    Public Sub PlantillaTraeSusColumnas()
        For Each t_str_consulta As String In {"", "?d=1"}
            Dim t_obj_pagina As New Navegador(1, t_str_consulta)
            ' Posting __EVENTTARGET with the link's name has the page run the plantilla link's
            ' postback.
            Dim t_obj_respuesta = t_obj_pagina.Enviar({"__EVENTTARGET", "ctl$lnk_plantilla"})
            Assert.Equal("doc_itemdocumento.xls", t_obj_respuesta.Content.Headers.ContentDisposition.FileName)
            Dim t_obj_titulos = New HSSFWorkbook(t_obj_respuesta.Content.ReadAsStreamAsync().Result).GetSheetAt(0).GetRow(0)
            ' The template starts with a Documento column only when no d is given, since each row
            ' must then name its document.
            Dim t_str_esperados = If(t_str_consulta = "", {"Documento"}.Concat(Titulos), Titulos)
            Assert.Equal(t_str_esperados, t_obj_titulos.Cells.Select(Function(c) c.StringCellValue))
        Next
    End Sub

    <Fact>
    Public Sub HojaSubidaLlenaLasListasConSusColumnas()
        Dim t_obj_pagina As New Navegador(3, "?d=1")
        t_obj_pagina.Enviar({"ctl$txt_hoja", "items", "ctl$imbAceptar.x", "1", "ctl$imbAceptar.y", "1"}, Hoja("items", Titulos))
        ' The upload is kept under plantillas/temp with the user id in its name, here 3.
        Assert.True(File.Exists(Raiz & "plantillas/temp/doc_itemDocumento_3.xls"))
        ' Eight and not nine, because ?d=1 hides the document dropdown.
        Assert.Equal(8, ListasLlenas(t_obj_pagina))
        ' Each dropdown offers Seleccione... followed by the sheet's header names in sheet order.
        Assert.Equal({"Seleccione..."}.Concat(Titulos), t_obj_pagina.Opciones("drp_total"))

        t_obj_pagina = New Navegador(4, "?d=1")
        t_obj_pagina.Enviar({"ctl$txt_hoja", "otra", "ctl$imbAceptar.x", "1", "ctl$imbAceptar.y", "1"}, Hoja("items", Titulos))
        ' Here the sheet is named items but otra is asked for, so the read fails, the message
        ' reaches the log, and no dropdown gets options.
        Assert.Contains("La hoja otra no existe", t_obj_pagina.Texto("txtLog"))
        Assert.Equal(0, ListasLlenas(t_obj_pagina))
    End Sub

    Private Shared Function Importar(ByVal p_obj_pagina As Navegador, ByVal p_str_columnas As String(), ByVal ParamArray p_obj_filas As Object()()) As String
        ' The same import with every matching dropdown chosen.
        Return Importar(p_obj_pagina, p_str_columnas, "", p_obj_filas)
    End Function

    Private Shared Function Importar(ByVal p_obj_pagina As Navegador, ByVal p_str_columnas As String(), ByVal p_str_sinElegir As String, ByVal p_obj_filas As Object()()) As String
        ' The first post uploads a sheet whose row 0 is p_str_columnas, followed by p_obj_filas.
        p_obj_pagina.Enviar({"ctl$txt_hoja", "items", "ctl$imbAceptar.x", "1", "ctl$imbAceptar.y", "1"}, Hoja("items", {CType(p_str_columnas, Object())}.Concat(p_obj_filas).ToArray()))
        Dim t_str_campos As New List(Of String) From {"ctl$txt_hoja", "items", "ctl$bti_actualizar.x", "1", "ctl$bti_actualizar.y", "1"}
        For Each t_str_lista In Listas
            ' Finds the sheet column for the dropdown's header. For drp_cantidad, at index 3, the
            ' header is Titulos(2) = "cantidad", at column 2 of Titulos. The If operator evaluates
            ' only the chosen branch, so Titulos(-1) is never read for drp_documento.
            Dim t_int_columna As Integer = Array.IndexOf(p_str_columnas, If(t_str_lista = "drp_documento", "Documento", Titulos(Array.IndexOf(Listas, t_str_lista) - 1)))
            ' A header missing from the sheet, or the one dropdown named in p_str_sinElegir, is
            ' left out of the post, as if nothing had been selected.
            If t_int_columna >= 0 AndAlso t_str_lista <> p_str_sinElegir Then t_str_campos.AddRange({"ctl$" & t_str_lista, CStr(t_int_columna)})
        Next
        ' The second post presses the update button with the chosen column indexes; the log text
        ' on the returned page is the result.
        p_obj_pagina.Enviar(t_str_campos.ToArray())
        Return p_obj_pagina.Texto("txtLog")
    End Function

    <Fact>
    Public Sub ImportaLasFilasDelDocumentoConSusValoresPorDefecto()
        Dim t_obj_pagina As New Navegador(1, "?d=1")
        ' Six sheet rows: a complete one, a blank row, one with only a quantity, one with blank
        ' price and zero discount, an unknown catalog code, and a non-numeric quantity.
        Dim t_str_log = Importar(t_obj_pagina, Titulos,
            New Object() {"INV-001", "con d completo", 10.0, 1000.0, 5.0, 10000.0, 19.0, 9500.0},
            Nothing,
            New Object() {"C-002", "con d por defecto", 4.0},
            New Object() {"Arandela", "con d sin comision", 2.0, Nothing, 0.0},
            New Object() {"XYZ-999", "con d desconocido", 1.0},
            New Object() {"INV-002", "con d sin cantidad", "muchos", 800.0, 0.0})
        Assert.Equal("La actualización se realizó satisfactoriamente.", t_str_log)

        Dim t_dtt_items = Items("itemDocumento LIKE 'con d %'")
        ' Only three rows are stored; the other two, and the blank row, add none.
        Assert.Equal(3, t_dtt_items.Rows.Count)
        ' The defaults satisfy subtotal = quantity × price and total = subtotal × (1 − discount /
        ' 100). For example, 4 × 800 = 3200 and 3200 × 0.875 = 2800. The first row keeps its own
        ' sheet values.
        Dim t_dbl_esperados As Double()() = {
            New Double() {1, 1, 10, 1000, 5, 10000, 19, 9500},
            New Double() {1, 2, 4, 800, 12.5, 3200, 0, 2800},
            New Double() {1, 3, 2, 300, 0, 600, 0, 600}}
        Dim t_fun_valores = Function(r As DataRow) {"id_documento", "id_catalogo", "cantidadPlaneado", "valorUnitarioPlaneado", "porcdto", "subtotalPlaneado", "porciva", "totalPlaneado"}.Select(Function(c) CDbl(r(c)))
        For t_int_fila As Integer = 0 To 2
            Assert.Equal(t_dbl_esperados(t_int_fila), t_fun_valores(t_dtt_items.Rows(t_int_fila)))
        Next

        ' The log link is relative to the page's folder, so it is resolved against that folder
        ' before it is downloaded.
        Dim t_str_url = System.Text.RegularExpressions.Regex.Match(t_obj_pagina.Html, "id=""ctl_hprLog"" href=""([^""]*)""").Groups(1).Value
        Dim t_str_archivo = t_obj_pagina.Cliente.GetStringAsync(New Uri(New Uri(Navegador.Sitio & "001_sammcomponentes/src/"), t_str_url)).Result
        ' The log file counts inserted rows first, then rows not found.
        Assert.StartsWith("3 registro(s) insertados" & vbNewLine & "2 registro(s) no encontrados", t_str_archivo)

        ' Las columnas opcionales sin elegir toman los mismos valores por defecto que sus celdas vacías;
        ' sin columna de catálogo elegida ninguna fila se guarda.
        Assert.Equal("La actualización se realizó satisfactoriamente.", Importar(t_obj_pagina, {"catalogo", "descripcion", "cantidad"}, New Object() {"C-002", "sin opcionales", 4.0}))
        Assert.Equal(t_dbl_esperados(1), t_fun_valores(Items("itemDocumento = 'sin opcionales'").Rows(0)))
        ' The update still reports success, although no row is saved.
        Assert.Equal("La actualización se realizó satisfactoriamente.", Importar(t_obj_pagina, Titulos, "drp_catalogo", {New Object() {"INV-001", "sin catalogo", 1.0}}))
        Assert.Equal(0, Items("itemDocumento = 'sin catalogo'").Rows.Count)
    End Sub

    <Fact>
    Public Sub ImportaSinDBuscandoElDocumentoDeCadaFila()
        Dim t_obj_pagina As New Navegador(1, "")
        ' Without d, each row names its document in the first column.
        Dim t_str_log = Importar(t_obj_pagina, {"Documento"}.Concat(Titulos).ToArray(),
            New Object() {"PED-N-200", "INV-003", "sin d guion", 1.0, 300.0, 0.0},
            New Object() {"FAC-100", "INV-003", "sin d simple", 1.0, 300.0, 0.0},
            New Object() {"FAC-10", "INV-003", "sin d numero contenido en otro", 1.0, 300.0, 0.0})
        ' All nine dropdowns are filled, because the document dropdown is rendered when no d is
        ' given.
        Assert.Equal(9, ListasLlenas(t_obj_pagina))
        Assert.Equal("La actualización se realizó satisfactoriamente.", t_str_log)
        ' Rows come back in insertion order. FAC-10 must find its own document 3 and not
        ' FAC-100's, which is 1.
        Assert.Equal({2L, 1L, 3L}, Items("itemDocumento LIKE 'sin d %'").Rows.Cast(Of DataRow).Select(Function(r) CLng(r("id_documento"))))
    End Sub
End Class
