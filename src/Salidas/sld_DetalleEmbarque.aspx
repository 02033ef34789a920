<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_DetalleEmbarque" %>
<html>
<head><title>Detalle de embarque</title></head>
<body>
<form id="Form1" runat="server">
    Embarque <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    <asp:Label id="lblObservacion" runat="server" />
    Observación <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" />
    <asp:Label id="lblLiberaTareasSecuencias" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="Armado">
                <ItemTemplate><asp:HyperLink id="lnkArmado" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "Armado") %>' NavigateUrl='<%# "/LORSANIX/Salidas/sld_ArmaEmbarqueDet.aspx?EmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&DetalleEmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") + "&BodegaID=" + Request.QueryString["BodegaID"] + "&TipoEmbarqueID=" + Request.QueryString["TipoEmbarqueID"] %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" SortExpression="IDDetalleEmbarque" />
            <asp:TemplateColumn HeaderText="Consulta">
                <ItemTemplate><asp:HyperLink id="lnkConsulta" runat="server" Text="Consulta" NavigateUrl='<%# "/LORSANIX/Salidas/sld_DetalleEmbarqueDet.aspx?IDEmbarque=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&DetalleID=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") + "&BodegaID=" + Request.QueryString["BodegaID"] + "&TipoEmbarqueID=" + Request.QueryString["TipoEmbarqueID"] + "&Url=/LORSANIX/Salidas/sld_DetalleEmbarque.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Productos">
                <ItemTemplate><asp:HyperLink id="lnkProductos" runat="server" Text="Productos" NavigateUrl='<%# "/LORSANIX/Salidas/sld_EmbarquesDetProductos.aspx?IDEmbarque=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&IDDetalleEmbarque=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDEstadoEmbarque" HeaderText="IDEstadoEmbarque" SortExpression="IDEstadoEmbarque" />
            <asp:BoundColumn DataField="NombreEstadoembarque" HeaderText="NombreEstadoembarque" />
            <asp:BoundColumn DataField="IDTipoAgrupacion" HeaderText="IDTipoAgrupacion" SortExpression="IDTipoAgrupacion" />
            <asp:BoundColumn DataField="NombreTipoAgrupacion" HeaderText="NombreTipoAgrupacion" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="DE.IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" SortExpression="DE.Placas" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" SortExpression="DE.Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" SortExpression="DE.Volumen" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="Nuevo" id="cmdNuevo" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_Embarques.aspx'" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    Estado del embarque <asp:TextBox id="txtEstadoEmbarqueID" runat="server" />
    <asp:TextBox id="txtNombreEstadoEmbarque" runat="server" />
    Tipo de agrupación <asp:TextBox id="txtTipoAgrupacionID" runat="server" />
    <asp:TextBox id="txtNombreTipoAgrupacion" runat="server" />
    <input type="button" value="Tipo de agrupación" id="cmdTipoAgrupacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoAgrupacion', 'TipoAgrupacion', 'width=600,height=500,scrollbars=yes')" />
    <asp:Label id="lblPlacas" runat="server" />
    <asp:Label id="lblNumeroEconomico" runat="server" />
    Placas <asp:TextBox id="txtPlacas" runat="server" />
    Número económico <asp:TextBox id="txtNumeroEconomico" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetalleEmbarque" runat="server" />
    Tipo de embarque <asp:TextBox id="txtTipoEmbarqueID" runat="server" />
    Tipo de transporte <asp:TextBox id="txtTipoTransporteID" runat="server" />
    Unidad de transporte <asp:TextBox id="txtUnidadTransporteID" runat="server" />
    Recepción <asp:TextBox id="txtIDRecepcion" runat="server" />
    Tipo de secuencia de carga <asp:TextBox id="txtIDTipoSecuenciaCarga" runat="server" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    Estado de empaque <asp:TextBox id="txtIDEstadoEmpaque" runat="server" />
    Estado de presurtido <asp:TextBox id="txtIDEstadoPresurtido" runat="server" />
    Estado de carga <asp:TextBox id="txtIDEstadoCarga" runat="server" />
    Estado de surtido <asp:TextBox id="txtIDEstadoSurtido" runat="server" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    Aplica surtido consolidado <asp:DropDownList id="ddlAplicaSurtidoConsolidado" runat="server" />
    Libera tareas por secuencia <asp:DropDownList id="ddlLiberaTareasSecuencias" runat="server" />
    <asp:Label id="lblAplicaSurtidoConsolidado" runat="server" />
    Factor volumen <asp:TextBox id="txtFactorVolumen" runat="server" />
    <asp:Label id="lblFactorVolumen" runat="server" />
    Factor peso <asp:TextBox id="txtFactorPeso" runat="server" />
    <asp:Label id="lblFactorPeso" runat="server" />
    Múltiple andén <asp:DropDownList id="ddlMultipleAnden" runat="server" />
    <asp:Label id="lblMultipleAnden" runat="server" />
    <asp:Label id="lblCargaPiso" runat="server" />
    Carga en piso <asp:DropDownList id="ddlCargaPiso" runat="server" />
    <asp:Label id="lblCargaCamion" runat="server" />
    Carga en camión <asp:DropDownList id="ddlCargaCamion" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_Embarques.aspx'" />
    <asp:Label id="lblTipoCargaCamion" runat="server" />
    Tipo de carga de camión <asp:TextBox id="txtIDTipoCargaCamion" runat="server" />
    <asp:TextBox id="txtNombreTipoCargaCamion" runat="server" />
    <input type="button" value="Tipo de carga de camión" id="cmdTipoCargaCamion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoCargaCamion', 'TipoCargaCamion', 'width=600,height=500,scrollbars=yes')" />
    <asp:Label id="lblCierraEmbarqueAutomatico" runat="server" />
    Cierra embarque automático <asp:DropDownList id="ddlCierraEmbarqueAutomatico" runat="server" />
</form>
</body>
</html>
