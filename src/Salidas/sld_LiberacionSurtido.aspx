<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_LiberacionSurtido" %>
<html>
<head><title>Liberacion de Surtido</title></head>
<body>
<form id="Form1" runat="server">
    <input type="submit" value="cmdRegresar2" id="cmdRegresar2" runat="server" />
    <input type="submit" value="cmdCerrar3" id="cmdCerrar3" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Generar Surtido" id="cmdGenerarSurtido" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtEmbarque" runat="server" />
    <asp:TextBox id="txtDetEmbarque" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtTipoUnidadID" runat="server" />
    <asp:TextBox id="txtUnidadID" runat="server" />
    <asp:TextBox id="txtUnidadDesc" runat="server" />
    <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    <input type="submit" value="cmdTipoUnidadID" id="cmdTipoUnidadID" runat="server" />
    <input type="submit" value="cmdUnidadID" id="cmdUnidadID" runat="server" />
    <input type="submit" value="cmdAndenID" id="cmdAndenID" runat="server" />
    <asp:DropDownList id="ddlTipoAgrupacion" runat="server" AutoPostBack="True" />
    <asp:DropDownList id="ddlTipoSecuenciaCarga" runat="server" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:TemplateColumn HeaderText="Secuencia">
                <ItemTemplate>
                    <asp:TextBox id="txtSecuenciaCarga" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "SecuenciaCarga") %>' />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="Documento" SortExpression="DOCS.IDDocumentoSalida" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="Referencia" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="DETS.IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre Producto" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="Destino" SortExpression="DOCS.IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="Nombre Destino" SortExpression="D.Nombre" />
            <asp:BoundColumn DataField="CalleNumero" HeaderText="Calle" />
            <asp:BoundColumn DataField="ColoniaPoblacion" HeaderText="Colonia" />
            <asp:BoundColumn DataField="NombreZona" HeaderText="Zona" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="Detalle" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="SubDetalle" />
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="cmdSecAuto" id="cmdSecAuto" runat="server" />
    <asp:TextBox id="txtUnidadIDAnt" runat="server" />
    <asp:TextBox id="txtAndenIDAnt" runat="server" />
    <asp:Label id="lblTipoTransporte" runat="server" />
    <asp:Label id="lblUnidadTransporte" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtTipoUnidadIDAnt" runat="server" />
    <asp:Label id="lblPesoVolumen" runat="server" />
    <asp:TextBox id="txtTipoUnidadDesc" runat="server" />
    <asp:Label id="lblIDTipoAgrupacion" runat="server" />
    <asp:Label id="lblTipoSecuenciaCarga" runat="server" />
    <asp:TextBox id="txtVolumen" runat="server" />
    <asp:Label id="lblDiagonal" runat="server" />
    <asp:TextBox id="txtPeso" runat="server" />
    <asp:Label id="lblAplicaSurtidoConsolidado" runat="server" />
    <asp:DropDownList id="ddlAplicaSurtidoConsolidado" runat="server" />
</form>
</body>
</html>
