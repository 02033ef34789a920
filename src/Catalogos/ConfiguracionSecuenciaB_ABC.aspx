<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionSecuenciaB_ABC" %>
<html>
<head><title>Configuración de secuencia por bodega</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" /><br />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" /><br />
    Tipo de secuencia <asp:DropDownList id="ddlTipoSecuenciaB" runat="server" /><br />
    Año <asp:DropDownList id="ddlAnio" runat="server" /><br />
    Mes <asp:DropDownList id="ddlMes" runat="server" /><br />
    Día <asp:DropDownList id="ddlDia" runat="server" /><br />
    Nmónico bodega <asp:DropDownList id="ddlNmonicoBodega" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionSecuenciaB.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionSecuenciaB.aspx'" />
</form>
</body>
</html>
