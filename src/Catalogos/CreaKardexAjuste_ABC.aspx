<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CreaKardexAjuste_ABC" %>
<html>
<head><title>Kardex por ajuste</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de transacción <asp:TextBox id="txtIDTipoTransaccion" runat="server" />
    <input type="button" value="Tipo de transacción" id="cmdTipoTransaccion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_TipoTransaccion.aspx')" />
    <asp:TextBox id="txtNombreTipoTransaccion" runat="server" ReadOnly="True" />
    Tipo <asp:DropDownList id="ddlTipo" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/CreaKardexAjuste.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/CreaKardexAjuste.aspx'" />
</form>
</body>
</html>
