Namespace Global.controles

    ''' <summary>
    ''' Adds nothing to ImageButton, so it renders and posts back exactly as one.
    ''' </summary>
    Public Class BotonImagen
        Inherits System.Web.UI.WebControls.ImageButton
    End Class

End Namespace
