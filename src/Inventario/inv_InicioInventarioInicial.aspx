<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_InicioInventarioInicial" %>
<html>
<head><title>Inicio de inventario inicial</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" /><br />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /><br />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Total de ubicaciones: <asp:TextBox id="txtTotalUbicaciones" runat="server" /><br />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /><br />
</form>
</body>
</html>
