<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ProductoSustituto_ABCBloque" %>
<html>
<head><title>Productos sustitutos en bloque</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto base <asp:TextBox id="txtIDProductoBase" runat="server" />
    <input type="button" value="Producto base" id="cmdProductoBase" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProductoBase" runat="server" ReadOnly="True" />
    Producto sustituto <asp:TextBox id="txtIDProductoSustituto" runat="server" />
    <input type="button" value="Producto sustituto" id="cmdProductoSustituto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProductoSustituto" runat="server" ReadOnly="True" />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" />
    Factor de sustitución A <asp:TextBox id="txtFactorSustitucionA" runat="server" />
    Factor de sustitución B <asp:TextBox id="txtFactorSustitucionB" runat="server" />
    Fecha inicio <asp:TextBox id="txtFechaInicio" runat="server" />
    <input type="button" value="..." id="cmdFechaInicio" runat="server" />
    Fecha fin <asp:TextBox id="txtFechaFin" runat="server" />
    <input type="button" value="..." id="cmdFechaFin" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" />
            <asp:BoundColumn DataField="NombreZona" HeaderText="NombreZona" />
            <asp:TemplateColumn HeaderText="Selecciona">
                <ItemTemplate>
                    <asp:CheckBox id="chkSelecciona" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/ProductoSustituto.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ProductoSustituto.aspx'" />
</form>
</body>
</html>
