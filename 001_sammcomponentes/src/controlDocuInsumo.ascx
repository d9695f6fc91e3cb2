<%@ Control AutoEventWireup="false" Inherits="samm_componentes.controles_doc_inc_cargarItemDocumento" %>
<%@ Register Assembly="sammcontroles" Namespace="controles" TagPrefix="samm" %>
<table>
    <tr>
        <td colspan="2"><asp:FileUpload ID="ful_archivo" runat="server" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_hoja" runat="server" Text="Hoja" /></td>
        <td><asp:TextBox ID="txt_hoja" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_hoja_1" runat="server" ControlToValidate="txt_hoja" ValidationGroup="cargar" Text="*" />
            <asp:RequiredFieldValidator ID="rfv_hoja_2" runat="server" ControlToValidate="txt_hoja" ValidationGroup="actualizar" Text="*" />
            <samm:BotonImagen ID="imbAceptar" runat="server" ImageUrl="~/imagenes/boton.png" AlternateText="Cargar" ToolTip="Cargar" ValidationGroup="cargar" />
            <asp:LinkButton ID="lnk_plantilla" runat="server" CausesValidation="false" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_documento" runat="server" Visible="false" /></td>
        <td><asp:DropDownList ID="drp_documento" runat="server" Visible="false" />
            <asp:RequiredFieldValidator ID="rfv_documento" runat="server" ControlToValidate="drp_documento" ValidationGroup="actualizar" Text="*" Visible="false" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_catalogo" runat="server" /></td>
        <td><asp:DropDownList ID="drp_catalogo" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_catalogo" runat="server" ControlToValidate="drp_catalogo" ValidationGroup="actualizar" Text="*" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_descripcion" runat="server" /></td>
        <td><asp:DropDownList ID="drp_descripcion" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_description" runat="server" ControlToValidate="drp_descripcion" ValidationGroup="actualizar" Text="*" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_cantidad" runat="server" /></td>
        <td><asp:DropDownList ID="drp_cantidad" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_cantidad" runat="server" ControlToValidate="drp_cantidad" ValidationGroup="actualizar" Text="*" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_valor" runat="server" /></td>
        <td><asp:DropDownList ID="drp_valor" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_valor" runat="server" ControlToValidate="drp_valor" ValidationGroup="actualizar" Text="*" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_descuento" runat="server" /></td>
        <td><asp:DropDownList ID="drp_descuento" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_descuento" runat="server" ControlToValidate="drp_descuento" ValidationGroup="actualizar" Text="*" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_subtotal" runat="server" /></td>
        <td><asp:DropDownList ID="drp_subtotal" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_subtotal" runat="server" ControlToValidate="drp_subtotal" ValidationGroup="actualizar" Text="*" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_iva" runat="server" /></td>
        <td><asp:DropDownList ID="drp_iva" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_iva" runat="server" ControlToValidate="drp_iva" ValidationGroup="actualizar" Text="*" /></td>
    </tr>
    <tr>
        <td><asp:Label ID="lbl_total" runat="server" /></td>
        <td><asp:DropDownList ID="drp_total" runat="server" />
            <asp:RequiredFieldValidator ID="rfv_total" runat="server" ControlToValidate="drp_total" ValidationGroup="actualizar" Text="*" /></td>
    </tr>
    <tr>
        <td colspan="2"><samm:BotonImagen ID="bti_actualizar" runat="server" ImageUrl="~/imagenes/boton.png" AlternateText="Actualizar" ToolTip="Actualizar" ValidationGroup="actualizar" /></td>
    </tr>
    <tr>
        <td colspan="2"><asp:TextBox ID="txtLog" runat="server" TextMode="MultiLine" Rows="6" Columns="60" /><br />
            <asp:HyperLink ID="hprLog" runat="server" /></td>
    </tr>
</table>
