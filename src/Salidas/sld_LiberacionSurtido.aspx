<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_LiberacionSurtido" %>
<html>
<head><title>Liberación de surtido</title></head>
<body>
<form id="Form1" runat="server">
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_LiberacionEmbarques.aspx?BodegaID=' + document.Form1.txtBodegaID.value" />
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Menu/Transporte/men_trans_Embarque.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Generar surtido" id="cmdGenerarSurtido" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetEmbarque" runat="server" />
    Bodega <asp:TextBox id="txtBodegaDesc" runat="server" />
    <asp:TextBox id="txtBodegaID" runat="server" />
    Tipo de transporte <asp:TextBox id="txtTipoUnidadID" runat="server" />
    Unidad de transporte <asp:TextBox id="txtUnidadID" runat="server" />
    <asp:TextBox id="txtUnidadDesc" runat="server" />
    Andén <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    <input type="button" value="Tipo de transporte" id="cmdTipoUnidadID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoTransporte', 'TipoTransporte', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Unidad de transporte" id="cmdUnidadID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UnidadTransporte.aspx?TipoTransporteID=' + document.Form1.txtTipoUnidadID.value, 'UnidadTransporte', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Andén" id="cmdAndenID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Anden.aspx?BodegaID=' + document.Form1.txtBodegaID.value + '&TipoTransporteID=' + document.Form1.txtTipoUnidadID.value, 'Anden', 'width=600,height=500,scrollbars=yes')" />
    Tipo de agrupación <asp:DropDownList id="ddlTipoAgrupacion" runat="server" AutoPostBack="True" />
    Tipo de secuencia de carga <asp:DropDownList id="ddlTipoSecuenciaCarga" runat="server" AutoPostBack="True" />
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
    <input type="button" value="Secuencia automática" id="cmdSecAuto" runat="server" onclick="var n = 1; Array.prototype.forEach.call(document.Form1.elements, function (e) { if (/txtSecuenciaCarga$/.test(e.name)) e.value = n++; })" />
    <asp:TextBox id="txtUnidadIDAnt" runat="server" style="display:none" />
    <asp:TextBox id="txtAndenIDAnt" runat="server" style="display:none" />
    <asp:Label id="lblTipoTransporte" runat="server" Text="Tipo de transporte" />
    <asp:Label id="lblUnidadTransporte" runat="server" Text="Unidad de transporte" />
    Tipo de embarque <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtTipoUnidadIDAnt" runat="server" style="display:none" />
    <asp:Label id="lblPesoVolumen" runat="server" Text="Volumen / Peso" />
    <asp:TextBox id="txtTipoUnidadDesc" runat="server" />
    <asp:Label id="lblIDTipoAgrupacion" runat="server" Text="Tipo de agrupación" />
    <asp:Label id="lblTipoSecuenciaCarga" runat="server" Text="Tipo de secuencia de carga" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
    <asp:Label id="lblDiagonal" runat="server" Text="/" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    <asp:Label id="lblAplicaSurtidoConsolidado" runat="server" Text="Aplica surtido consolidado" />
    <asp:DropDownList id="ddlAplicaSurtidoConsolidado" runat="server" />
</form>
</body>
</html>
