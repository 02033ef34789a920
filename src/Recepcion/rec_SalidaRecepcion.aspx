<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.rec_SalidaRecepcion" %>
<html>
<head><title>Salida de recepción de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de recepción <asp:TextBox id="txtIDTipoRecepcion" runat="server" />
    <input type="button" value="Tipo de recepción" id="cmdTipoRecepcion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoRecepcion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoRecepcion" runat="server" ReadOnly="True" />
    Opción <asp:DropDownList id="ddlOpcion" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDEstadoRecepcion" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEstadoOperacion" runat="server" style="display:none" />
    <asp:TextBox id="txtConfirma" runat="server" style="display:none" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDRecepcionTransporte" HeaderText="IDRecepcionTransporte" SortExpression="IDRecepcionTransporte" />
            <asp:BoundColumn DataField="IDTipoRecepcion" HeaderText="IDTipoRecepcion" SortExpression="R.IDTipoRecepcion" />
            <asp:BoundColumn DataField="NombreTipoRecepcion" HeaderText="NombreTipoRecepcion" SortExpression="TR.Nombre" />
            <asp:BoundColumn DataField="IDEstadoRecepcion" HeaderText="IDEstadoRecepcion" SortExpression="R.IDEstadoRecepcion" />
            <asp:BoundColumn DataField="NombreEstadoRecepcion" HeaderText="NombreEstadoRecepcion" SortExpression="ER.Nombre" />
            <asp:BoundColumn DataField="IDEstadoOperacion" HeaderText="IDEstadoOperacion" SortExpression="R.IDEstadoOperacion" />
            <asp:BoundColumn DataField="NombreEstadoOperacion" HeaderText="NombreEstadoOperacion" SortExpression="EO.Nombre" />
            <asp:BoundColumn DataField="IDSubtipoRecepcion" HeaderText="IDSubtipoRecepcion" />
            <asp:BoundColumn DataField="NombreSubtipoRecepcion" HeaderText="NombreSubtipoRecepcion" />
            <asp:BoundColumn DataField="IDTipoTransporte" HeaderText="IDTipoTransporte" SortExpression="IDTipoTransporte" />
            <asp:BoundColumn DataField="NombreTipoTransporte" HeaderText="NombreTipoTransporte" SortExpression="TipoTransporte" />
            <asp:BoundColumn DataField="IDUnidadTransporte" HeaderText="IDUnidadTransporte" />
            <asp:BoundColumn DataField="NombreUnidadTransporte" HeaderText="NombreUnidadTransporte" />
            <asp:BoundColumn DataField="IDCitaTransporte" HeaderText="IDCitaTransporte" SortExpression="R.IDCitaTransporte" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="R.IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="NombreOperador" HeaderText="NombreOperador" />
            <asp:BoundColumn DataField="PlacaTractor" HeaderText="PlacaTractor" SortExpression="R.PlacaTractor" />
            <asp:BoundColumn DataField="PlacaRemolque1" HeaderText="PlacaRemolque1" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "/LORSANIX/Recepcion/rec_RecepcionDet.aspx?IDRecepcionTransporte=" + DataBinder.Eval(Container.DataItem, "IDRecepcionTransporte") + "&Url=/LORSANIX/Recepcion/rec_SalidaRecepcion.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Salida">
                <ItemTemplate> <asp:CheckBox id="chkSalida" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Enviar" id="Submit1" runat="server" style="display:none" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
</form>
</body>
</html>
