<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.kar_SumFechaKardex" %>
<html>
<head><title>Resumen de kardex</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    <input type="button" value="..." id="cmdFechaInicial" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="..." id="cmdFechaFinal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    <input type="submit" value="Aplica fechas" id="cmdAplicaFechaFin" runat="server" />
    Inicio <asp:DropDownList id="ddlFechaInicial" runat="server" />
    Fin <asp:DropDownList id="ddlFechaFinal" runat="server" />
    <input type="button" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" disabled="disabled" onclick="window.open('/LORSANIX/Kardex/kar_SumAutoKardex.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&FechaInicial=' + encodeURIComponent(document.Form1.ddlFechaInicial.value) + '&FechaFinal=' + encodeURIComponent(document.Form1.ddlFechaFinal.value), 'Resumen', 'width=800,height=600,scrollbars=yes')" />
    <input type="button" value="Aceptar" id="cmdAceptar" runat="server" onclick="window.close()" />
</form>
</body>
</html>
