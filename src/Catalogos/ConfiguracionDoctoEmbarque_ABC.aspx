<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionDoctoEmbarque_ABC" %>
<html>
<head><title>Configuración de documento de embarque</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" /><br />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" /><br />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" /><br />
    Tipo de embarque <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <input type="button" value="Tipo de embarque" id="cmdTipoEmbarque" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoEmbarque')" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" ReadOnly="True" /><br />
    Entidad <asp:DropDownList id="ddlEntidad" runat="server" AutoPostBack="True" /><br />
    Campo <asp:DropDownList id="ddlCampo" runat="server" AutoPostBack="True" /><br />
    Visible <asp:DropDownList id="ddlVisible" runat="server" /><br />
    Editable <asp:DropDownList id="ddlEditable" runat="server" /><br />
    Modificable <asp:DropDownList id="ddlModificable" runat="server" /><br />
    Valor default <asp:DropDownList id="ddlSINO" runat="server" />
    <asp:TextBox id="txtCadena" runat="server" />
    <input type="button" value="Índice" id="cmdIndice" runat="server" onclick="var c = document.getElementById('ddlCampo').value; if (c.indexOf('Fecha') == 0) window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtCadena', 'Calendario', 'width=400,height=300'); else window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=' + c.substring(2));" />
    <asp:TextBox id="txtNombreCadena" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtValorDefault" runat="server" style="display:none" /><br />
    Obligatorio <asp:DropDownList id="ddlObligatorio" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionDoctoEmbarque.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionDoctoEmbarque.aspx'" />
</form>
</body>
</html>
