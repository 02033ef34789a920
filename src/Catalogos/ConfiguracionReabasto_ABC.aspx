<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionReabasto_ABC" %>
<html>
<head><title>Configuración de reabasto</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <input type="button" value="Etiqueta" id="cmdEtiqueta" runat="server" style="display:none" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionReabasto.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionReabasto.aspx'" />
    Estación <asp:TextBox id="txtIDEstacion" runat="server" />
    Nombre estación <asp:TextBox id="txtNombreEstacion" runat="server" ReadOnly="True" />
    Tipo reabasto <asp:DropDownList id="ddlIDTipoReabasto" runat="server" />
    Utilizar contenedor <asp:DropDownList id="ddlUtilizarContenedor" runat="server" />
    <asp:Label id="Label7" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <input type="button" value="Estación" id="cmdEstacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Estacion&IDBodega=' + document.getElementById('txtIDBodega').value)" />
    Nombre prioridad reabasto <asp:TextBox id="txtNombrePrioridadReabasto" runat="server" ReadOnly="True" />
    Prioridad reabasto <asp:TextBox id="txtIDPrioridadReabasto" runat="server" />
    <input type="button" value="Prioridad reabasto" id="cmdPrioridadReabasto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=PrioridadReabasto')" />
    <asp:Label id="Label2" runat="server" />
</form>
</body>
</html>
