<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionCompania" %>
<html>
<head><title>Configuración de compañía</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionCompania_ABC.aspx?IDCompania=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDCompania" SortExpression="IDCompania">
                <ItemTemplate><asp:HyperLink id="lnkIDCompania" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDCompania") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionCompania_ABC.aspx?IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" SortExpression="NombreCompania" />
            <asp:BoundColumn DataField="IDTipoCubicacionEmbarque" HeaderText="IDTipoCubicacionEmbarque" SortExpression="IDTipoCubicacionEmbarque" />
            <asp:BoundColumn DataField="NombreTipoCubicacionEmb" HeaderText="NombreTipoCubicacionEmb" />
            <asp:BoundColumn DataField="IDTipoCubicacionEmpaque" HeaderText="IDTipoCubicacionEmpaque" SortExpression="IDTipoCubicacionEmpaque" />
            <asp:BoundColumn DataField="NombreTipoCubicacionEmp" HeaderText="NombreTipoCubicacionEmp" />
            <asp:BoundColumn DataField="AsignaExistencias" HeaderText="AsignaExistencias" />
            <asp:BoundColumn DataField="AsignaSustitutos" HeaderText="AsignaSustitutos" />
            <asp:BoundColumn DataField="EmpacaConjunto" HeaderText="EmpacaConjunto" />
            <asp:BoundColumn DataField="EmpacaCaja" HeaderText="EmpacaCaja" />
            <asp:BoundColumn DataField="EmpacaPieza" HeaderText="EmpacaPieza" />
            <asp:BoundColumn DataField="ValidaArmado" HeaderText="ValidaArmado" />
            <asp:BoundColumn DataField="ValidaCapacidadUbicacion" HeaderText="ValidaCapacidadUbicacion" />
            <asp:BoundColumn DataField="ConsolidadoSurtido" HeaderText="ConsolidadoSurtido" />
            <asp:BoundColumn DataField="IDEtiquetaProducto" HeaderText="IDEtiquetaProducto" />
            <asp:BoundColumn DataField="MultipleEmpaque" HeaderText="MultipleEmpaque" />
            <asp:BoundColumn DataField="EmpacaFraccion" HeaderText="EmpacaFraccion" />
            <asp:BoundColumn DataField="EdicionTraspaso" HeaderText="EdicionTraspaso" />
            <asp:BoundColumn DataField="VinculadoTMS" HeaderText="VinculadoTMS" SortExpression="VinculadoTMS" />
            <asp:BoundColumn DataField="TipoRotacion" HeaderText="TipoRotacion" />
            <asp:BoundColumn DataField="EmpaqueMultipleDoctoSalida" HeaderText="EmpaqueMultipleDoctoSalida" />
            <asp:BoundColumn DataField="SolicitaEstacionOrigen" HeaderText="SolicitaEstacionOrigen" />
            <asp:BoundColumn DataField="SolicitaTipoEmpaque" HeaderText="SolicitaTipoEmpaque" />
            <asp:BoundColumn DataField="RellenaPS" HeaderText="RellenaPS" />
            <asp:BoundColumn DataField="ActualizaCamposProductoInterfaz" HeaderText="ActualizaCamposProductoInterfaz" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
