<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.SubModuloHijo" %>
<html>
<head><title>Submódulos hijo</title></head>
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
    <br />Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:TemplateColumn HeaderText="Hijo">
                <ItemTemplate><asp:HyperLink id="lnkHijo" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "Hijo") %>' NavigateUrl='<%# "SubModuloHijo.aspx?IDSistemaHijo=" + DataBinder.Eval(Container.DataItem, "IDSistema") + "&IDModuloHijo=" + DataBinder.Eval(Container.DataItem, "IDModulo") + "&IDSubmoduloHijo=" + DataBinder.Eval(Container.DataItem, "IDSubModulo") + "&NodoRaiz=0&IDSistemaPadre=" + txtIDSistema.Text + "&IDModuloPadre=" + txtIDModulo.Text + "&IDSubmoduloPadre=" + txtIDSubmodulo.Text %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Proceso">
                <ItemTemplate><asp:HyperLink id="lnkProceso" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "Proceso") %>' NavigateUrl='<%# "ProcesoSubmodulo.aspx?IDSistema=" + DataBinder.Eval(Container.DataItem, "IDSistema") + "&IDModulo=" + DataBinder.Eval(Container.DataItem, "IDModulo") + "&IDSubmodulo=" + DataBinder.Eval(Container.DataItem, "IDSubModulo") + "&Url=SubModuloHijo.aspx&IDSistemaHijo=" + txtIDSistema.Text + "&IDModuloHijo=" + txtIDModulo.Text + "&IDSubmoduloHijo=" + txtIDSubmodulo.Text + "&NodoRaiz=" + txtNodoRaiz.Text + "&IDSistemaPadre=" + txtIDSistemaPadre.Text + "&IDModuloPadre=" + txtIDModuloPadre.Text + "&IDSubmoduloPadre=" + txtIDSubmoduloPadre.Text %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDSistema" HeaderText="IDSistema" SortExpression="IDSistema" />
            <asp:BoundColumn DataField="NombreSistema" HeaderText="NombreSistema" />
            <asp:BoundColumn DataField="IDModulo" HeaderText="IDModulo" SortExpression="IDModulo" />
            <asp:BoundColumn DataField="NombreModulo" HeaderText="NombreModulo" />
            <asp:BoundColumn DataField="IDSubModulo" HeaderText="IDSubModulo" SortExpression="IDSubModulo" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDEstadoSeguridad" HeaderText="IDEstadoSeguridad" />
            <asp:BoundColumn DataField="NombreEstadoSeguridad" HeaderText="NombreEstadoSeguridad" />
            <asp:BoundColumn DataField="Descripcion" HeaderText="Descripcion" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
