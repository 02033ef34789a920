<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_AnalisisDoctoIngreso" %>
<html>
<head><title>Análisis de documento de ingreso</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTimeStamp" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    <input type="button" value="..." id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Origen', 'width=600,height=500,scrollbars=yes')" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <input type="button" value="..." id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Destino', 'width=600,height=500,scrollbars=yes')" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="button" value="..." id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto', 'width=600,height=500,scrollbars=yes')" />
    Tipo de producto <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" />
    <input type="button" value="..." id="cmdTipo" runat="server" />
    División <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <asp:TextBox id="txtNombreDivision" runat="server" />
    <input type="button" value="..." id="cmdDivision" runat="server" />
    Grupo <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    <asp:TextBox id="txtNombreGrupo" runat="server" />
    <input type="button" value="..." id="cmdGrupo" runat="server" />
    Familia <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    <asp:TextBox id="txtNombreFamilia" runat="server" />
    <input type="button" value="..." id="cmdFamilia" runat="server" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" />
    <input type="button" value="..." id="cmdLinea" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    <input type="button" value="..." id="cmdFechaInicial" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="..." id="cmdFechaFinal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    Fecha de surtido inicial <asp:TextBox id="txtFechaSurtidoInicial" runat="server" />
    <input type="button" value="..." id="cmdFechaSurtidoInicial" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaSurtidoInicial', 'Calendario', 'width=400,height=300')" />
    Fecha de surtido final <asp:TextBox id="txtFechaSurtidoFinal" runat="server" />
    <input type="button" value="..." id="cmdFechaSurtidoFinal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaSurtidoFinal', 'Calendario', 'width=400,height=300')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltroT" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="history.back()" />
    <asp:CheckBox id="chkVisible" runat="server" AutoPostBack="True" Text="Cantidades de los documentos de ingreso" />
    <asp:Label id="lblOpcion" runat="server" Text="Agrupar" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Por documento</asp:ListItem>
        <asp:ListItem Value="2">Por partida</asp:ListItem>
        <asp:ListItem Value="3">Por origen</asp:ListItem>
        <asp:ListItem Value="4">Por destino</asp:ListItem>
        <asp:ListItem Value="5">Por producto</asp:ListItem>
        <asp:ListItem Value="6">Por origen y producto</asp:ListItem>
        <asp:ListItem Value="7">Por destino y producto</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadDisponible" HeaderText="CantidadDisponible" />
            <asp:BoundColumn DataField="CantidadImportada" HeaderText="CantidadImportada" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:TemplateColumn HeaderText="CantidadPorRecibir" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:TemplateColumn HeaderText="Porcentaje" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkVisible1" runat="server" AutoPostBack="True" Text="Documentos por estado" />
    <asp:Label id="lblOpcion1" runat="server" Text="Agrupar" />
    <asp:RadioButtonList id="rblOpcion1" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Por documento</asp:ListItem>
        <asp:ListItem Value="2">Por origen</asp:ListItem>
        <asp:ListItem Value="3">Por destino</asp:ListItem>
        <asp:ListItem Value="4">Por distribución de ingreso</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro1" runat="server" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="TotalDocumentos" HeaderText="TotalDocumentos" />
            <asp:BoundColumn DataField="PorRecibir" HeaderText="PorRecibir" />
            <asp:BoundColumn DataField="RecibidoParcial" HeaderText="RecibidoParcial" />
            <asp:BoundColumn DataField="Recibido" HeaderText="Recibido" />
            <asp:TemplateColumn HeaderText="Porcentaje" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkVisible2" runat="server" AutoPostBack="True" Text="Pallets y contenedores recibidos" />
    <asp:Label id="lblOpcion2" runat="server" Text="Agrupar" />
    <asp:RadioButtonList id="rblOpcion2" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="25" Selected="True">Por documento</asp:ListItem>
        <asp:ListItem Value="26">Por partida</asp:ListItem>
        <asp:ListItem Value="27">Por origen</asp:ListItem>
        <asp:ListItem Value="29">Por destino</asp:ListItem>
        <asp:ListItem Value="31">Por producto</asp:ListItem>
        <asp:ListItem Value="28">Por origen y producto</asp:ListItem>
        <asp:ListItem Value="30">Por destino y producto</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro2" runat="server" />
    <asp:DataGrid id="DGDatos2" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:TemplateColumn HeaderText="PalletSinContenedor" />
            <asp:TemplateColumn HeaderText="PalletEnContenedor" />
            <asp:TemplateColumn HeaderText="Pallet" />
            <asp:TemplateColumn HeaderText="Contenedor" />
            <asp:TemplateColumn HeaderText="PalletContenedor" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkVisible3" runat="server" AutoPostBack="True" Text="Embarques de lo recibido" />
    <asp:Label id="lblOpcion3" runat="server" Text="Agrupar" />
    <asp:RadioButtonList id="rblOpcion3" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Por documento</asp:ListItem>
        <asp:ListItem Value="2">Por destino</asp:ListItem>
        <asp:ListItem Value="3">Por embarque</asp:ListItem>
        <asp:ListItem Value="4">Por producto</asp:ListItem>
        <asp:ListItem Value="5">Por conjunto</asp:ListItem>
        <asp:ListItem Value="6">Por contenedor</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro3" runat="server" />
    <asp:DataGrid id="DGDatos3" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDEmbarque" HeaderText="IDEmbarque" />
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadP" HeaderText="CantidadP" />
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" />
            <asp:BoundColumn DataField="CantidadC" HeaderText="CantidadC" />
            <asp:BoundColumn DataField="Embarques" HeaderText="Embarques" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkVisible4" runat="server" AutoPostBack="True" Text="Documentos de salida que usaron lo recibido" />
    <asp:Label id="lblOpcion4" runat="server" Text="Agrupar" />
    <asp:RadioButtonList id="rblOpcion4" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Por documento</asp:ListItem>
        <asp:ListItem Value="2">Por partida</asp:ListItem>
        <asp:ListItem Value="3">Por origen</asp:ListItem>
        <asp:ListItem Value="4">Por destino</asp:ListItem>
        <asp:ListItem Value="5">Por producto</asp:ListItem>
        <asp:ListItem Value="6">Por origen y producto</asp:ListItem>
        <asp:ListItem Value="7">Por destino y producto</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro4" runat="server" />
    <input type="button" value="Configuración" id="cmdConfiguracion4" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte4.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones4.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas4.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <asp:DataGrid id="DGDatos4" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadImportada" HeaderText="CantidadImportada" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" />
            <asp:TemplateColumn HeaderText="CantidadPorSurtir" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:TemplateColumn HeaderText="Porcentaje" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkVisible5" runat="server" AutoPostBack="True" Text="Pallets y contenedores en historia" />
    <asp:Label id="lblOpcion5" runat="server" Text="Agrupar" />
    <asp:RadioButtonList id="rblOpcion5" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Por documento</asp:ListItem>
        <asp:ListItem Value="2">Por partida</asp:ListItem>
        <asp:ListItem Value="3">Por origen</asp:ListItem>
        <asp:ListItem Value="4">Por destino</asp:ListItem>
        <asp:ListItem Value="5">Por producto</asp:ListItem>
        <asp:ListItem Value="6">Por origen y producto</asp:ListItem>
        <asp:ListItem Value="7">Por destino y producto</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro5" runat="server" />
    <asp:DataGrid id="DGDatos5" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:TemplateColumn HeaderText="PalletSinContenedor" />
            <asp:TemplateColumn HeaderText="PalletEnContenedor" />
            <asp:TemplateColumn HeaderText="Pallet" />
            <asp:TemplateColumn HeaderText="Contenedor" />
            <asp:TemplateColumn HeaderText="PalletContenedor" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkVisible6" runat="server" AutoPostBack="True" Text="Surtido de lo recibido" />
    <asp:Label id="lblOpcion6" runat="server" Text="Agrupar" />
    <asp:RadioButtonList id="rblOpcion6" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Por documento</asp:ListItem>
        <asp:ListItem Value="2">Por partida</asp:ListItem>
        <asp:ListItem Value="3">Por origen</asp:ListItem>
        <asp:ListItem Value="4">Por destino</asp:ListItem>
        <asp:ListItem Value="5">Por producto</asp:ListItem>
        <asp:ListItem Value="6">Por origen y producto</asp:ListItem>
        <asp:ListItem Value="7">Por destino y producto</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro6" runat="server" />
    <asp:DataGrid id="DGDatos6" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:TemplateColumn HeaderText="CantidadSurtida" />
            <asp:TemplateColumn HeaderText="Peso" />
            <asp:TemplateColumn HeaderText="Volumen" />
            <asp:TemplateColumn HeaderText="Porcentaje" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkVisible7" runat="server" AutoPostBack="True" Text="Conjuntos de lo recibido" />
    <asp:Label id="lblOpcion7" runat="server" Text="Agrupar" />
    <asp:RadioButtonList id="rblOpcion7" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Por documento</asp:ListItem>
        <asp:ListItem Value="2">Por partida</asp:ListItem>
        <asp:ListItem Value="3">Por origen</asp:ListItem>
        <asp:ListItem Value="4">Por destino</asp:ListItem>
        <asp:ListItem Value="5">Por producto</asp:ListItem>
        <asp:ListItem Value="6">Por origen y producto</asp:ListItem>
        <asp:ListItem Value="7">Por destino y producto</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro7" runat="server" />
    <input type="button" value="Configuración" id="cmdConfiguracion7" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte7.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones7.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas7.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <asp:DataGrid id="DGDatos7" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkVisible8" runat="server" AutoPostBack="True" Text="Pallets y contenedores vigentes" />
    <asp:Label id="lblOpcion8" runat="server" Text="Agrupar" />
    <asp:RadioButtonList id="rblOpcion8" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Por documento</asp:ListItem>
        <asp:ListItem Value="2">Por partida</asp:ListItem>
        <asp:ListItem Value="3">Por origen</asp:ListItem>
        <asp:ListItem Value="4">Por destino</asp:ListItem>
        <asp:ListItem Value="5">Por producto</asp:ListItem>
        <asp:ListItem Value="6">Por origen y producto</asp:ListItem>
        <asp:ListItem Value="7">Por destino y producto</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro8" runat="server" />
    <asp:DataGrid id="DGDatos8" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:TemplateColumn HeaderText="PalletSinContenedor" />
            <asp:TemplateColumn HeaderText="PalletEnContenedor" />
            <asp:TemplateColumn HeaderText="Pallet" />
            <asp:TemplateColumn HeaderText="Contenedor" />
            <asp:TemplateColumn HeaderText="PalletContenedor" />
        </Columns>
    </asp:DataGrid>
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreReporte4" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones4" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas4" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreReporte7" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones7" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas7" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadDisponible" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadImportada" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadPedida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRecibida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAduana" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadPorRecibir" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPeso" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalVolumen" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalDocumentos" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPendientes" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalRecibidosParcial" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalRecibidos" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalEmbarques" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadImportadaS" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRequerida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAsignada" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadSurtida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadCargada" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadPorSurtir" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPesoS" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalVolumenS" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAduanaDI" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadSurtidaDI" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPesoI" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalVolumenI" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidad" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadV" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPesoV" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalVolumenV" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletSinContenedor" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletEnContenedor" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPallet" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalContenedor" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletContenedor" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletSinContenedorV" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletEnContenedorV" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletV" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalContenedorV" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletContenedorV" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletSinContenedorH" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletEnContenedorH" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletH" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalContenedorH" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPalletContenedorH" runat="server" style="display:none" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="history.back()" />
</form>
</body>
</html>
