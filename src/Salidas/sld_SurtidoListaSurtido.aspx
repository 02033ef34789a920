<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoListaSurtido" %>
<html>
<head><title>Surtido por lista de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetEmbarque" runat="server" />
    Tipo de embarque <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    Andén <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    Tipo de agrupación <asp:DropDownList id="ddlTipoAgrupacion" runat="server" />
    Tipo de secuencia de carga <asp:DropDownList id="ddlTipoSecuenciaCarga" runat="server" />
    <asp:Label id="lblPesoVolumen" runat="server" Text="Volumen / Peso" />
    <asp:Label id="lblTipoTransporte" runat="server" Text="Tipo de transporte" />
    <asp:TextBox id="txtTipoUnidadID" runat="server" />
    <asp:TextBox id="txtTipoUnidadDesc" runat="server" />
    <asp:Label id="lblUnidadTransporte" runat="server" Text="Unidad de transporte" />
    <asp:TextBox id="txtUnidadID" runat="server" />
    <asp:TextBox id="txtUnidadDesc" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="Pesar" HeaderText="Pesar" />
            <asp:ButtonColumn Text="Cerrar" CommandName="Delete" />
            <asp:BoundColumn DataField="IDTarea" HeaderText="Tarea" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="Requerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="Asignada" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="Surtida" />
            <asp:TemplateColumn HeaderText="Cantidad">
                <ItemTemplate>
                    <asp:TextBox id="txtCantidad" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:BoundColumn DataField="IDUbicacionOrigen" HeaderText="Ubicacion" />
            <asp:BoundColumn DataField="NombreSector" HeaderText="Sector" />
            <asp:BoundColumn DataField="NombrePasillo" HeaderText="Pasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="Lado" />
            <asp:BoundColumn DataField="Mensaje" HeaderText="Mensaje" />
            <asp:TemplateColumn HeaderText="Surtir">
                <ItemTemplate>
                    <asp:CheckBox id="chkSelect" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreEstadoTarea" HeaderText="Estado" />
            <asp:BoundColumn DataField="IDEstadoTarea" HeaderText="IDEstado" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="Usuario" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Registra surtido" id="cmdRegistraSurtido" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_SurtidoEmbarquesLS.aspx?BodegaID=' + document.Form1.txtBodegaID.value" />
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
    <asp:Label id="lblDiagonal" runat="server" Text="/" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    Estación <asp:TextBox id="txtIDEstacion" runat="server" />
    <asp:TextBox id="txtNombreEstacion" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" style="display:none" />
    <asp:TextBox id="txtIDTarea" runat="server" style="display:none" />
    <asp:TextBox id="txtConfirma" runat="server" style="display:none" />
</form>
</body>
</html>
