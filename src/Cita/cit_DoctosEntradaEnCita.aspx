<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.cit_DoctosEntradaEnCita" %>
<html>
<head><title>Documentos de entrada de la cita</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Cita <asp:TextBox id="txtIDCitaTransporte" runat="server" ReadOnly="True" />
    Recepción <asp:TextBox id="txtIDRecepcion" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de recepción <asp:TextBox id="txtIDTipoRecepcion" runat="server" ReadOnly="True" />
    Tipo de transporte <asp:TextBox id="txtIDTipoTransporte" runat="server" ReadOnly="True" />
    Estado de cita <asp:TextBox id="txtIDEstadoCita" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Anden.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&TipoTransporteID=' + document.Form1.txtIDTipoTransporte.value + '&UsoAndenID=1', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtAplicaModuloPatios" runat="server" style="display:none" />
    <asp:TextBox id="txtIngresoIncumplida" runat="server" style="display:none" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Cita/cit_IngresoCita.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDDocumentoIngreso" SortExpression="DI.IDDocumentoIngreso">
                <ItemTemplate><asp:HyperLink id="lnkDocumento" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") %>' NavigateUrl='<%# "/LORSANIX/Entradas/ent_RecepcionDocto.aspx?IDDocumentoIngreso=" + DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") + "&IDCitaTransporte=" + txtIDCitaTransporte.Text + "&IDAnden=" + txtIDAnden.Text + "&Url=/LORSANIX/Cita/cit_DoctosEntradaEnCita.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" SortExpression="TI.Nombre" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="IDEstadoIngreso" SortExpression="IDEstadoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" SortExpression="EI.Nombre" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" SortExpression="O.Nombre" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" SortExpression="DI.DocumentoReferencia" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" SortExpression="DI.FechaDocumento" />
            <asp:BoundColumn DataField="AplicaModuloCitas" HeaderText="AplicaModuloCitas" />
            <asp:BoundColumn DataField="AplicaModuloPatios" HeaderText="AplicaModuloPatios" />
            <asp:BoundColumn DataField="IDEstadoRecepcion" HeaderText="IDEstadoRecepcion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Cita/cit_IngresoCita.aspx'" />
</form>
</body>
</html>
