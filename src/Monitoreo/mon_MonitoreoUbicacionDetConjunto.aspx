<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoUbicacionDetConjunto" %>
<html>
<head><title>Transacciones del pallet en la ubicación</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Transacciones del pallet en la ubicación</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Uso <asp:TextBox id="txtIDUsoUbicacion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreUsoUbicacion" runat="server" ReadOnly="True" />
    Tipo <asp:TextBox id="txtIDTipoUbicacion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoUbicacion" runat="server" ReadOnly="True" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    Nave <asp:TextBox id="txtIDNaveU" runat="server" ReadOnly="True" />
    Área <asp:TextBox id="txtIDAreaU" runat="server" ReadOnly="True" />
    Sector <asp:TextBox id="txtIDSectorU" runat="server" ReadOnly="True" />
    Pasillo <asp:TextBox id="txtIDPasilloU" runat="server" ReadOnly="True" />
    Lado <asp:TextBox id="txtIDLadoU" runat="server" ReadOnly="True" />
    Posición X <asp:TextBox id="txtPosX" runat="server" ReadOnly="True" />
    Posición Y <asp:TextBox id="txtPosY" runat="server" ReadOnly="True" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
