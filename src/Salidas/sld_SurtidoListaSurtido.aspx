<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoListaSurtido" %>
<html>
<head><title>Surtido por Lista</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtEmbarque" runat="server" />
    <asp:TextBox id="txtDetEmbarque" runat="server" />
    <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    <asp:DropDownList id="ddlTipoAgrupacion" runat="server" />
    <asp:DropDownList id="ddlTipoSecuenciaCarga" runat="server" />
    <asp:Label id="lblPesoVolumen" runat="server" />
    <asp:Label id="lblTipoTransporte" runat="server" />
    <asp:TextBox id="txtTipoUnidadID" runat="server" />
    <asp:TextBox id="txtTipoUnidadDesc" runat="server" />
    <asp:Label id="lblUnidadTransporte" runat="server" />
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
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegistraSurtido" id="cmdRegistraSurtido" runat="server" />
    <input type="submit" value="cmdRegresar2" id="cmdRegresar2" runat="server" />
    <input type="submit" value="cmdCerrar3" id="cmdCerrar3" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <asp:TextBox id="txtVolumen" runat="server" />
    <asp:Label id="lblDiagonal" runat="server" />
    <asp:TextBox id="txtPeso" runat="server" />
    <asp:TextBox id="txtIDEstacion" runat="server" />
    <asp:TextBox id="txtNombreEstacion" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtIDTarea" runat="server" />
    <asp:TextBox id="txtConfirma" runat="server" />
</form>
</body>
</html>
