<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_CierreInventarioCiclico" %>
<html>
<head><title>inv_CierreInventarioCiclico</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDNave" runat="server" />
    <asp:TextBox id="txtNombreNave" runat="server" />
    <asp:TextBox id="txtIDArea" runat="server" />
    <asp:TextBox id="txtNombreArea" runat="server" />
    <asp:TextBox id="txtIDSector" runat="server" />
    <asp:TextBox id="txtNombreSector" runat="server" />
    <asp:TextBox id="txtIDPasillo" runat="server" />
    <asp:TextBox id="txtNombrePasillo" runat="server" />
    <asp:TextBox id="txtIDLado" runat="server" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:TextBox id="txtIDNaveU" runat="server" />
    <asp:TextBox id="txtIDAreaU" runat="server" />
    <asp:TextBox id="txtIDSectorU" runat="server" />
    <asp:TextBox id="txtIDPasilloU" runat="server" />
    <asp:TextBox id="txtIDLadoU" runat="server" />
    <asp:TextBox id="txtPosX" runat="server" />
    <asp:TextBox id="txtPosY" runat="server" />
    <asp:TextBox id="txtCapacidad" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkAsigAll" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" SortExpression="U.IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" />
            <asp:BoundColumn DataField="IDNave" />
            <asp:BoundColumn DataField="IDUbicacion" SortExpression="U.IDUbicacion" />
            <asp:BoundColumn DataField="IDPasillo" />
            <asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdNave" id="cmdNave" runat="server" />
    <input type="submit" value="cmdArea" id="cmdArea" runat="server" />
    <input type="submit" value="cmdSector" id="cmdSector" runat="server" />
    <input type="submit" value="cmdPasillo" id="cmdPasillo" runat="server" />
    <input type="submit" value="cmdLado" id="cmdLado" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value + '&IDPasillo=' + document.Form1.txtIDPasillo.value + '&IDLado=' + document.Form1.txtIDLado.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" />
    <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    <input type="submit" value="cmdTipoIngreso" id="cmdTipoIngreso" runat="server" />
    <input type="submit" value="cmdOrigen" id="cmdOrigen" runat="server" />
    <asp:Button id="Button1" runat="server" />
</form>
</body>
</html>
