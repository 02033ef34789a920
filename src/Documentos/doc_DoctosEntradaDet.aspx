<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_DoctosEntradaDet" %>
<html>
<head><title>Detalle del documento de entrada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtTipoIngresoID" runat="server" />
    <asp:TextBox id="txtTipoIngresoDesc" runat="server" />
    Estado de ingreso <asp:TextBox id="txtIDEstadoIngreso" runat="server" />
    <asp:TextBox id="txtNombreEstadoIngreso" runat="server" />
    Procedencia <asp:TextBox id="txtProcedenciaID" runat="server" />
    <asp:TextBox id="txtProcedenciaDesc" runat="server" />
    Condición de ingreso <asp:TextBox id="txtIDCondicionIngreso" runat="server" />
    <asp:TextBox id="txtNombreCondicionIngreso" runat="server" />
    Origen <asp:TextBox id="txtOrigenID" runat="server" />
    <asp:TextBox id="txtOrigenDesc" runat="server" />
    <asp:Label id="lblDocumentoReferencia" runat="server" Text="Documento de referencia" />
    <asp:TextBox id="txtDoctoReferencia" runat="server" />
    <asp:Label id="lblDestino" runat="server" Text="Destino" />
    <asp:TextBox id="txtDestinoID" runat="server" />
    <asp:TextBox id="txtDestinoDesc" runat="server" />
    <asp:Label id="lblFechas" runat="server" Text="Fechas" />
    <asp:Label id="lblFechaDocumento" runat="server" Text="Fecha del documento" />
    <asp:TextBox id="txtFechaDocto" runat="server" />
    <asp:Label id="lblFechaInicio" runat="server" Text="Fecha de inicio" />
    <asp:TextBox id="txtFechaInicio" runat="server" />
    <asp:Label id="lblFechaFin" runat="server" Text="Fecha fin" />
    <asp:TextBox id="txtFechaFin" runat="server" />
    <asp:Label id="lblObsNotas" runat="server" Text="Observaciones y notas" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <asp:TextBox id="txtNota2" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
</form>
</body>
</html>
