<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_VistaReporte" %>
<html>
<head><title>Configuración de reporte</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Configuración de reporte</h3>
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" ReadOnly="True" />
    Reporte <asp:TextBox id="txtNombreReporte" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:BoundColumn DataField="Posicion" HeaderText="Posicion" />
            <asp:BoundColumn DataField="NombreColumna" HeaderText="NombreColumna" />
            <asp:BoundColumn DataField="Visible" HeaderText="Visible" />
            <asp:TemplateColumn HeaderText="Visible">
                <ItemTemplate> <asp:CheckBox id="chkVisible" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="self.opener.document.Form1.submit(); self.close();" />
</form>
</body>
</html>
