<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_DoctosEntEnAnden" %>
<html>
<head><title>ent_DoctosEntEnAnden</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar2" id="cmdRegresar2" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="button" value="Anden" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&EstadoAndenID=2&UsoAndenID=1', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="Documento" SortExpression="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="Referencia" />
            <asp:BoundColumn DataField="AplicaModuloPatios" HeaderText="Patios" />
            <asp:BoundColumn DataField="AplicaModuloCitas" HeaderText="Citas" />
            <asp:TemplateColumn HeaderText="Asociar">
                <ItemTemplate> <asp:CheckBox id="chkAsocia" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="Documento" SortExpression="IDDocumentoIngreso" />
            <asp:TemplateColumn HeaderText="Desasociar">
                <ItemTemplate> <asp:CheckBox id="chkDesasocia" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="cmdReporte" id="cmdReporte" runat="server" />
    <input type="submit" value="cmdAsocia" id="cmdAsocia" runat="server" />
    <input type="submit" value="cmdDesasocia" id="cmdDesasocia" runat="server" />
    <asp:TextBox id="txtIDRecepcion" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <asp:TextBox id="txtAplicaModuloPatios" runat="server" />
    <asp:TextBox id="txtIDTipoTransporte" runat="server" />
</form>
</body>
</html>
