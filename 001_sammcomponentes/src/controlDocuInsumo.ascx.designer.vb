Option Strict On
Option Explicit On

Partial Public Class controles_doc_inc_cargarItemDocumento
    
    '''<summary>
    '''ful_archivo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ful_archivo As Global.System.Web.UI.WebControls.FileUpload
    
    '''<summary>
    '''lbl_hoja control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_hoja As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''txt_hoja control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_hoja As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''rfv_hoja_1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_hoja_1 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''rfv_hoja_2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_hoja_2 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''imbAceptar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents imbAceptar As Global.controles.BotonImagen
    
    '''<summary>
    '''lnk_plantilla control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnk_plantilla As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lbl_documento control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_documento As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''drp_documento control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drp_documento As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfv_documento control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_documento As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbl_catalogo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_catalogo As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''drp_catalogo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drp_catalogo As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfv_catalogo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_catalogo As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbl_descripcion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_descripcion As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''drp_descripcion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drp_descripcion As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfv_description control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_description As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbl_cantidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_cantidad As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''drp_cantidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drp_cantidad As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfv_cantidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_cantidad As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbl_valor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_valor As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''drp_valor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drp_valor As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfv_valor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_valor As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbl_descuento control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_descuento As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''drp_descuento control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drp_descuento As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfv_descuento control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_descuento As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbl_subtotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_subtotal As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''drp_subtotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drp_subtotal As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfv_subtotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_subtotal As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbl_iva control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_iva As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''drp_iva control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drp_iva As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfv_iva control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_iva As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''lbl_total control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_total As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''drp_total control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drp_total As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''rfv_total control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rfv_total As Global.System.Web.UI.WebControls.RequiredFieldValidator
    
    '''<summary>
    '''bti_actualizar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bti_actualizar As Global.controles.BotonImagen
    
    '''<summary>
    '''txtLog control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtLog As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''hprLog control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hprLog As Global.System.Web.UI.WebControls.HyperLink
End Class
