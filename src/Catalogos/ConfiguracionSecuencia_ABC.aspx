<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionSecuencia_ABC" %>
<html>
<head><title>Configuración de secuencia</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" /><br />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" /><br />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" /><br />
    Tipo de secuencia <asp:DropDownList id="ddlTipoSecuencia" runat="server" /><br />
    Año <asp:DropDownList id="ddlAnio" runat="server" /><br />
    Mes <asp:DropDownList id="ddlMes" runat="server" /><br />
    Día <asp:DropDownList id="ddlDia" runat="server" /><br />
    Nmónico bodega <asp:DropDownList id="ddlNmonicoBodega" runat="server" /><br />
    Nmónico compañía <asp:DropDownList id="ddlNmonicoCompania" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionSecuencia.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionSecuencia.aspx'" />
</form>
</body>
</html>
