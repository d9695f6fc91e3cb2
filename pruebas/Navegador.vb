Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' Lo que hace un navegador con la página del control en el sitio iniciado por samm.sh: entra
''' por el ingreso de prueba, guarda la sesión y envía los postbacks con los campos ocultos.
''' </summary>
Public Class Navegador
    ''' <summary>
    ''' The tests expect the site on this local port.
    ''' </summary>
    Public Const Sitio As String = "http://127.0.0.1:8085/"
    ''' <summary>
    ''' The cookie container carries the ASP.NET session cookie, so the values set at sign-in reach
    ''' every later request of this instance.
    ''' </summary>
    Public ReadOnly Cliente As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(Sitio)}
    ''' <summary>
    ''' The last page received. Enviar reads hidden fields from it, so each postback depends on the
    ''' page returned by the previous one.
    ''' </summary>
    Public Html As String
    Private ReadOnly m_str_pagina As String

    Public Sub New(ByVal p_int_usuario As Integer, ByVal p_str_consulta As String)
        ' p_str_consulta is appended as given, such as "" or "?d=1".
        m_str_pagina = "001_sammcomponentes/src/cargarItemDocumento.aspx" & p_str_consulta
        ' Signs in as the user, with company 1. The client follows the redirect to the page, so
        ' Html starts out as the page itself and not as the sign-in response.
        Html = Cliente.GetStringAsync("stubs/ingreso.aspx?usuario=" & p_int_usuario & "&empresa=1&volver=" & Uri.EscapeDataString("/" & m_str_pagina)).Result
    End Sub

    Public Function Enviar(ByVal p_str_campos As String(), Optional ByVal p_by_hoja As Byte() = Nothing) As HttpResponseMessage
        Dim t_obj_campos As New Dictionary(Of String, String)
        ' Copies hidden inputs such as view state. The pattern matches only inputs written with
        ' attributes in the order type, name, id, value.
        For Each t_obj_oculto As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            t_obj_campos(t_obj_oculto.Groups(1).Value) = t_obj_oculto.Groups(2).Value
        Next
        ' p_str_campos is a flat list of name, value pairs, so its length must be even. A pair
        ' with a name already present replaces the hidden value.
        For t_int_campo As Integer = 0 To p_str_campos.Length - 1 Step 2
            t_obj_campos(p_str_campos(t_int_campo)) = p_str_campos(t_int_campo + 1)
        Next
        Dim t_obj_contenido As New MultipartFormDataContent
        For Each t_obj_campo In t_obj_campos
            t_obj_contenido.Add(New StringContent(t_obj_campo.Value), t_obj_campo.Key)
        Next
        ' The sheet is sent under the upload control's posted name, with the file name hoja.xls.
        If p_by_hoja IsNot Nothing Then t_obj_contenido.Add(New ByteArrayContent(p_by_hoja), "ctl$ful_archivo", "hoja.xls")
        Dim t_obj_respuesta As HttpResponseMessage = Cliente.PostAsync(m_str_pagina, t_obj_contenido).Result
        ' Saved so the next Enviar, Texto or Opciones call reads this response.
        Html = t_obj_respuesta.Content.ReadAsStringAsync().Result
        Return t_obj_respuesta
    End Function

    Public Function Texto(ByVal p_str_id As String) As String
        ' Text from the element whose id is ctl_ plus p_str_id up to its first tag, decoded and
        ' trimmed. Returns "" when no such element is found.
        Return WebUtility.HtmlDecode(Regex.Match(Html, "id=""ctl_" & p_str_id & """[^>]*>([^<]*)<").Groups(1).Value).Trim()
    End Function

    Public Function Opciones(ByVal p_str_lista As String) As String()
        ' The lazy match stops at the first closing select. A missing dropdown gives "", and then
        ' an empty array.
        Dim t_str_lista As String = Regex.Match(Html, "id=""ctl_" & p_str_lista & """>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Return Regex.Matches(t_str_lista, ">([^<]*)</option>").Cast(Of Match).Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).ToArray()
    End Function
End Class
