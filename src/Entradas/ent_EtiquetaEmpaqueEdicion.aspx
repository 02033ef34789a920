<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_EtiquetaEmpaqueEdicion" %>
<html>
<head><title>Edición de etiquetas de empaque</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    Etiqueta de empaque <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    <input type="submit" value="Carga" id="cmdCargaGrid" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="ID" HeaderText="ID" />
            <asp:BoundColumn DataField="TipoSalida" HeaderText="TipoSalida" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" />
            <asp:BoundColumn DataField="EtiquetaEmpaque" HeaderText="EtiquetaEmpaque" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Caja" HeaderText="Caja" />
            <asp:TemplateColumn HeaderText="Caja">
                <ItemTemplate> <asp:TextBox id="txtCaja" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Guardar" id="cmdGuardar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
