<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_DoctosEntEnAnden" %>
<html>
<head><title>Documentos en andén</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Anden <asp:TextBox id="txtIDAnden" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Nombre anden <asp:TextBox id="txtNombreAnden" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    <input type="button" value="Anden" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&EstadoAndenID=2&UsoAndenID=1', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="AplicaModuloPatios" HeaderText="AplicaModuloPatios" />
            <asp:BoundColumn DataField="AplicaModuloCitas" HeaderText="AplicaModuloCitas" />
            <asp:TemplateColumn HeaderText="Asociar">
                <ItemTemplate> <asp:CheckBox id="chkAsocia" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    Busqueda <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso" />
            <asp:TemplateColumn HeaderText="Desasociar">
                <ItemTemplate> <asp:CheckBox id="chkDesasocia" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Reporte" id="cmdReporte" runat="server" />
    <input type="submit" value="Asocia" id="cmdAsocia" runat="server" />
    <input type="submit" value="Desasocia" id="cmdDesasocia" runat="server" />
    Recepcion <asp:TextBox id="txtIDRecepcion" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    Aplica modulo patios <asp:TextBox id="txtAplicaModuloPatios" runat="server" />
    Tipo transporte <asp:TextBox id="txtIDTipoTransporte" runat="server" />
</form>
</body>
</html>
