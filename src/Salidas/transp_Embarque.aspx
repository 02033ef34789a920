<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.transp_Embarque" %>
<html>
<head><title>Reporte de embarques</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Fecha <asp:Label id="lblTimeStamp" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Estado de embarque <asp:TextBox id="txtIDEstadoEmbarque" runat="server" />
    <asp:TextBox id="txtNombreEstadoEmbarque" runat="server" />
    <input type="button" value="Estado de embarque" id="cmdEstadoEmbarque" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoEmbarque', 'EstadoEmbarque', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDEmbarque" HeaderText="IDEmbarque" />
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="NombreEstadoEmbarque" HeaderText="NombreEstadoEmbarque" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="NombreEstadoSurtido" HeaderText="NombreEstadoSurtido" />
            <asp:BoundColumn DataField="NombreEstadoCarga" HeaderText="NombreEstadoCarga" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
