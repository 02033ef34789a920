<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionDoctoIngreso_ABC" %>
<html>
<head><title>Configuración de documento de ingreso</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    <input type="button" value="Tipo de ingreso" id="cmdTipoIngreso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoIngreso')" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" ReadOnly="True" />
    Entidad <asp:DropDownList id="ddlEntidad" runat="server" AutoPostBack="True" />
    Campo <asp:DropDownList id="ddlCampo" runat="server" AutoPostBack="True" />
    Visible <asp:DropDownList id="ddlVisible" runat="server" />
    Editable <asp:DropDownList id="ddlEditable" runat="server" />
    Modificable <asp:DropDownList id="ddlModificable" runat="server" />
    Valor default <asp:TextBox id="txtCadena" runat="server" />
    <asp:DropDownList id="ddlSINO" runat="server" />
    <input type="button" value="Índice" id="cmdIndice" runat="server" />
    <asp:TextBox id="txtNombreCadena" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtValorDefault" runat="server" style="display:none" />
    Obligatorio <asp:DropDownList id="ddlObligatorio" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionDoctoIngreso.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionDoctoIngreso.aspx'" />
</form>
</body>
</html>
