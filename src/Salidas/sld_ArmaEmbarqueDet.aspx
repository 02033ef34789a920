<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ArmaEmbarqueDet" %>
<html>
<head><title>Armado de detalle de embarque</title></head>
<body>
<form id="Form1" runat="server">
    <asp:DataGrid id="DGDocumentos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" SortExpression="IDDocumentoSalida" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDTipoSalida" HeaderText="IDTipoSalida" SortExpression="IDTipoSalida" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="NombreZona" HeaderText="NombreZona" />
            <asp:BoundColumn DataField="IDPrioridad" HeaderText="IDPrioridad" SortExpression="IDPrioridad" />
            <asp:BoundColumn DataField="FechaInicio" HeaderText="FechaInicio" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="CantidadTotal" HeaderText="CantidadTotal" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:TemplateColumn HeaderText="Agregar">
                <ItemTemplate>
                    <input type="checkbox" id="chkAgrega" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_DetalleEmbarque.aspx?EmbarqueID=' + document.Form1.txtEmbarque.value + '&BodegaID=' + document.Form1.txtBodegaID.value + '&TipoEmbarqueID=' + document.Form1.txtIDTipoEmbarque.value" />
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_Embarques.aspx'" />
    <asp:DataGrid id="DGDocumentosEmb" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" SortExpression="IDDocumentoSalida" />
            <asp:ButtonColumn CommandName="Delete" Text="Quitar" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Agrega" id="cmdAgrega" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAceptar" runat="server" />
    <asp:Label id="lblSort1" runat="server" Visible="False" />
    <asp:Label id="lblSort2" runat="server" Visible="False" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    <asp:TextBox id="txtRefresh" runat="server" Visible="False" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetalleEmbarque" runat="server" />
    Peso del embarque <asp:TextBox id="txtPesoEmb" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <input type="button" value="Reporte de armado" id="cmdReporteArmado" runat="server" onclick="window.open('/LORSANIX/Salidas/sld_ReporteArmado.aspx?EmbarqueID=' + document.Form1.txtEmbarque.value + '&DetalleEmbarqueID=' + document.Form1.txtDetalleEmbarque.value, 'ReporteArmado', 'width=800,height=600,scrollbars=yes')" />
    Tipo de embarque <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    <asp:Label id="lblPeso" runat="server" />
    <asp:Label id="lblVolumen" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    Tipo de transporte <asp:TextBox id="txtIDTipoTransporte" runat="server" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
    Volumen del embarque <asp:TextBox id="txtVolumenEmb" runat="server" />
    <asp:Label id="lblTipoTransporte" runat="server" />
    <asp:Label id="lblPesoTT" runat="server" />
    Peso del tipo de transporte <asp:TextBox id="txtPesoTT" runat="server" />
    <asp:Label id="lblVolumenTT" runat="server" />
    Volumen del tipo de transporte <asp:TextBox id="txtVolumenTT" runat="server" />
    <input type="button" value="Índice" id="cmdIndice" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
    Tipo de cubicación <asp:TextBox id="txtIDTipoCubicacion" runat="server" />
    <asp:TextBox id="txtNombreBusqueda" runat="server" />
    <input type="button" value="Inicio" id="cmdInicio" runat="server" onclick="location.href='/LORSANIX/Index.aspx'" />
    <asp:Label id="lblDelEmbarque" runat="server" />
    <input type="button" value="Cruce de andén" id="cmdCruceAnden" runat="server" onclick="location.href='/LORSANIX/Documentos/doc_DoctoCruceAnden.aspx'" />
    <asp:CheckBox id="chkTodos" runat="server" AutoPostBack="True" Text="Todos" />
    Prioridad <asp:TextBox id="txtIDPrioridad" runat="server" />
</form>
</body>
</html>
