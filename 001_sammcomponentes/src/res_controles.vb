Namespace Resources

    ''' <summary>
    ''' Reads the seleccione entry of the global res_controles resources, in the current request's
    ''' UI culture.
    ''' </summary>
    Public Class res_controles
        Public Shared ReadOnly Property seleccione() As String
            Get
                Return CStr(HttpContext.GetGlobalResourceObject("res_controles", "seleccione"))
            End Get
        End Property
    End Class

End Namespace
