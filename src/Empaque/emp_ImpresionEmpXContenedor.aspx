<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_ImpresionEmpXContenedor" %>
<html>
<head><title>emp_ImpresionEmpXContenedor</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtFiltro" runat="server" />
    <asp:TextBox id="txtIDDoctoSalida" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowPaging="True" ShowFooter="True">
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDEmbarque" HeaderText="Embarque" DataNavigateUrlField="IDEmbarque" DataNavigateUrlFormatString="/LORSANIX/Empaque/ImpresionEmpaquePDF.aspx?IDDoctoSalida={0}" />
            <asp:BoundColumn DataField="FechaSurtido" HeaderText="Fecha Surtido" />
            <asp:BoundColumn DataField="FechaEntrega" HeaderText="Fecha Entrega" />
            <asp:BoundColumn DataField="Pendiente" HeaderText="Facturado" />
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblOrdena" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
