<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ProcesoSubmodulo" %>
<html>
<head><title>Procesos del submódulo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <br />Sistema: <asp:TextBox id="txtIDSistema" runat="server" ReadOnly="True" /> <asp:TextBox id="txtNombreSistema" runat="server" ReadOnly="True" />
    <br />Módulo: <asp:TextBox id="txtIDModulo" runat="server" ReadOnly="True" /> <asp:TextBox id="txtNombreModulo" runat="server" ReadOnly="True" />
    <br />Submódulo: <asp:TextBox id="txtIDSubmodulo" runat="server" ReadOnly="True" /> <asp:TextBox id="txtNombreSubmodulo" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtIDSistemaPadre" runat="server" Visible="False" />
    <asp:TextBox id="txtIDModuloPadre" runat="server" Visible="False" />
    <asp:TextBox id="txtIDSubmoduloPadre" runat="server" Visible="False" />
    <asp:TextBox id="txtNodoRaiz" runat="server" Visible="False" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    <br />Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.getElementById('txtUrl').value" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDProceso" HeaderText="IDProceso" SortExpression="IDProceso" />
            <asp:BoundColumn DataField="NombreProceso" HeaderText="NombreProceso" />
            <asp:BoundColumn DataField="IDSistema" HeaderText="IDSistema" SortExpression="IDSistema" />
            <asp:BoundColumn DataField="NombreSistema" HeaderText="NombreSistema" />
            <asp:BoundColumn DataField="IDModulo" HeaderText="IDModulo" SortExpression="IDModulo" />
            <asp:BoundColumn DataField="NombreModulo" HeaderText="NombreModulo" />
            <asp:BoundColumn DataField="IDSubModulo" HeaderText="IDSubModulo" SortExpression="IDProcesoSubmodulo" />
            <asp:BoundColumn DataField="NombreSubModulo" HeaderText="NombreSubModulo" />
            <asp:BoundColumn DataField="IDEstadoSeguridad" HeaderText="IDEstadoSeguridad" SortExpression="IDEstadoSeguridad" />
            <asp:BoundColumn DataField="NombreEstadoSeguridad" HeaderText="NombreEstadoSeguridad" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.getElementById('txtUrl').value" />
</form>
</body>
</html>
