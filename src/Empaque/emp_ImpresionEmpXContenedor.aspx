<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_ImpresionEmpXContenedor" %>
<html>
<head><title>Impresión de empaque por contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Embarque <asp:TextBox id="txtFiltro" runat="server" />
    Documento de salida <asp:TextBox id="txtIDDoctoSalida" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowPaging="True" ShowFooter="True">
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDEmbarque" HeaderText="IDEmbarque" DataNavigateUrlField="IDEmbarque" DataNavigateUrlFormatString="/LORSANIX/Empaque/ImpresionEmpaquePDF.aspx?IDDoctoSalida={0}" />
            <asp:BoundColumn DataField="FechaSurtido" HeaderText="FechaSurtido" />
            <asp:BoundColumn DataField="FechaEntrega" HeaderText="FechaEntrega" />
            <asp:BoundColumn DataField="Pendiente" HeaderText="Pendiente" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:Label id="lblOrdena" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
