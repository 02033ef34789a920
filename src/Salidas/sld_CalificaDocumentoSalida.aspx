<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_CalificaDocumentoSalida" %>
<html>
<head><title>Calificación de documentos de salida</title></head>
<body>
<form id="form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="Bodega" id="cmdBodegaID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:TemplateColumn HeaderText="Prioridad">
                <ItemTemplate> <asp:TextBox id="txtPrioridad" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDPrioridad" HeaderText="IDPrioridad" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDTipoSalida" HeaderText="IDTipoSalida" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDPrioridadDestino" HeaderText="IDPrioridadDestino" />
            <asp:BoundColumn DataField="PrioridadTotal" HeaderText="PrioridadTotal" />
            <asp:BoundColumn DataField="NombreZona" HeaderText="NombreZona" />
            <asp:BoundColumn DataField="FechaInicio" HeaderText="FechaInicio" />
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" />
            <asp:BoundColumn DataField="Lineas" HeaderText="Lineas" />
            <asp:BoundColumn DataField="TotalPz" HeaderText="TotalPz" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
