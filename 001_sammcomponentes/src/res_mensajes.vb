Namespace Resources

    ''' <summary>
    ''' Exposes two message texts from the global res_mensajes resources. Each read goes through
    ''' HttpContext, so it needs a running ASP.NET request and follows that request's UI culture.
    ''' </summary>
    Public Class res_mensajes
        Public Shared ReadOnly Property errorGuardar() As String
            Get
                Return CStr(HttpContext.GetGlobalResourceObject("res_mensajes", "errorGuardar"))
            End Get
        End Property

        Public Shared ReadOnly Property actualizacionSatisfactoria() As String
            Get
                Return CStr(HttpContext.GetGlobalResourceObject("res_mensajes", "actualizacionSatisfactoria"))
            End Get
        End Property
    End Class

End Namespace
