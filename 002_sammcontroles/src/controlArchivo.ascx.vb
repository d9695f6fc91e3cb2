''' <summary>
''' Holds settings for a file user control: two overridable properties return fixed defaults and
''' discard assignments, while the table, id, file names and editable flag are kept in ViewState so
''' they persist across postbacks.
''' </summary>
Public Class controlArchivo
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' The setter discards its value, so this reads False unless a derived control overrides it.
    ''' </summary>
    Public Overridable Property a_bln_ocultarExaminar() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property


    ''' <summary>
    ''' Like a_bln_ocultarExaminar, it yields an empty title and ignores assignments unless
    ''' overridden.
    ''' </summary>
    Public Overridable Property a_str_titulo() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
        End Set
    End Property


    Public Property a_str_tabla() As String
        Get
            Return CStr(ViewState("a_str_tabla"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_tabla") = value
        End Set
    End Property

    Public Property a_int_id() As Integer
        Get
            ' Before any value is stored, the ViewState entry is Nothing and CInt turns it into 0.
            Return CInt(ViewState("a_int_id"))
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_id") = value
        End Set
    End Property

    Public Property a_str_archivoPrincipal() As String
        Get
            Return CStr(ViewState("a_str_archivoPrincipal"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_archivoPrincipal") = value
        End Set
    End Property

    Public Property a_str_archivoPrincipalLogo() As String
        Get
            Return CStr(ViewState("a_str_archivoPrincipalLogo"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_archivoPrincipalLogo") = value
        End Set
    End Property

    Public Overridable Property a_bln_esEditable() As Boolean
        Get
            ' An unset entry reads as False through CBool.
            Return CBool(ViewState("a_bln_esEditable"))
        End Get
        Set(value As Boolean)
            ViewState("a_bln_esEditable") = value
        End Set
    End Property

End Class
