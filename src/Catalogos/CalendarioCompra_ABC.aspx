<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CalendarioCompra_ABC" %>
<html>
<head><title>Calendario de compra</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    División de producto <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <input type="button" value="División de producto" id="cmdDivisionProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DivisionProducto')" />
    <asp:TextBox id="txtNombreDivisionProducto" runat="server" ReadOnly="True" />
    Día <asp:DropDownList id="ddlDia" runat="server" />
    Días de cálculo <asp:TextBox id="txtDiasCalculo" runat="server" />
    Fecha inicio <asp:TextBox id="txtFechaInicio" runat="server" />
    Fecha fin <asp:TextBox id="txtFechaFin" runat="server" />
    Tipo de promedio <asp:DropDownList id="ddlTipoPromedio" runat="server" />
    Tipo de cálculo <asp:DropDownList id="ddlTipoCalculo" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/CalendarioCompra.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/CalendarioCompra.aspx'" />
</form>
</body>
</html>
