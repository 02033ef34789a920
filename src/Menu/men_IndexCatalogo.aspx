<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexCatalogo" %>
<html>
<head><title>Catálogos</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="ImgSalirSistema" runat="server" />
    <asp:ImageButton id="Imagebutton1" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Catalogos/Anden.aspx">Andenes</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoAnden.aspx">Tipos de andén</a></li>
        <li><a href="/LORSANIX/Catalogos/UbicacionAnden.aspx">Ubicaciones de andén</a></li>
        <li><a href="/LORSANIX/Catalogos/Bodega.aspx">Bodegas</a></li>
        <li><a href="/LORSANIX/Catalogos/Compania.aspx">Compañías</a></li>
        <li><a href="/LORSANIX/Catalogos/BodegaCompania.aspx">Bodegas por compañía</a></li>
        <li><a href="/LORSANIX/Catalogos/BodegaCompaniaAnden.aspx">Andenes por bodega compañía</a></li>
        <li><a href="/LORSANIX/Catalogos/BodegaCompaniaCajon.aspx">Cajones por bodega y compañía</a></li>
        <li><a href="/LORSANIX/Catalogos/Nave.aspx">Naves</a></li>
        <li><a href="/LORSANIX/Catalogos/Area.aspx">Áreas</a></li>
        <li><a href="/LORSANIX/Catalogos/Sector.aspx">Sectores</a></li>
        <li><a href="/LORSANIX/Catalogos/Pasillo.aspx">Pasillos</a></li>
        <li><a href="/LORSANIX/Catalogos/Lado.aspx">Lados de pasillo</a></li>
        <li><a href="/LORSANIX/Catalogos/Zona.aspx">Zonas</a></li>
        <li><a href="/LORSANIX/Catalogos/Ubicacion.aspx">Ubicaciones</a></li>
        <li><a href="/LORSANIX/Catalogos/alm_Ubicacion.aspx">Consulta de ubicaciones</a></li>
        <li><a href="/LORSANIX/Catalogos/ubi_EtiquetaUbicacion.aspx">Etiquetas de ubicación</a></li>
        <li><a href="/LORSANIX/Catalogos/AreaCajon.aspx">Áreas de cajón</a></li>
        <li><a href="/LORSANIX/Catalogos/Cajon.aspx">Cajones</a></li>
        <li><a href="/LORSANIX/Catalogos/PasilloCajon.aspx">Pasillos de cajón</a></li>
        <li><a href="/LORSANIX/Catalogos/Volumen.aspx">Volúmenes</a></li>
        <li><a href="/LORSANIX/Catalogos/Estacion.aspx">Estaciones</a></li>
        <li><a href="/LORSANIX/Catalogos/EstacionUbicacion.aspx">Ubicaciones de estación</a></li>
        <li><a href="/LORSANIX/Catalogos/Impresora.aspx">Impresoras</a></li>
        <li><a href="/LORSANIX/Catalogos/Contenedor.aspx">Contenedores</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoContenedor.aspx">Tipos de contenedor</a></li>
        <li><a href="/LORSANIX/Catalogos/DefinicionAlmacenaje.aspx">Definiciones de almacenaje</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=Bloqueo">Bloqueos</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=ClaseDefinicionAlmacenaje">Clases de definición de almacenaje</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=DivisionProducto">Divisiones de producto</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=FamiliaProducto">Familia de productos</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=GrupoProducto">Grupo de productos</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=GrupoUbicacion">Grupo de ubicaciones</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=LineaVenta">Línea Venta</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=MotivoCancelacion">Motivo de cancelación</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=MotivoControlCalidad">Motivo de control de calidad</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=TipoContenedor">Tipo de contenedores</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=TipoDestino">Tipos de destino</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=TipoIngreso">Tipos de ingreso</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=TipoOrigen">Tipos de origen</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=TipoRuta">Tipos de ruta</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABCStr.aspx?Entidad=EstadoCalidad">Estados Calidad</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABCStr.aspx?Entidad=CentroCosto">Centros de Costo</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABCStr.aspx?Entidad=Filial">Filiales</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx">Catálogos genéricos con clave numérica</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABCStr.aspx">Catálogos genéricos con clave alfanumérica</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx">Tablas de códigos del sistema</a></li>
        <li><a href="/LORSANIX/Catalogos/Producto.aspx">Productos</a></li>
        <li><a href="/LORSANIX/Catalogos/CriterioAlmacenaje.aspx">Criterios de almacenaje</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionProducto.aspx">Configuración de productos</a></li>
        <li><a href="/LORSANIX/Catalogos/CriterioSurtido.aspx">Criterios de surtido</a></li>
        <li><a href="/LORSANIX/Catalogos/Armado.aspx">Armados</a></li>
        <li><a href="/LORSANIX/Catalogos/ArmadoOrigen.aspx">Armados por origen</a></li>
        <li><a href="/LORSANIX/Catalogos/UnidadProducto.aspx">Unidades de producto</a></li>
        <li><a href="/LORSANIX/Catalogos/ConversionProducto.aspx">Conversión de productos</a></li>
        <li><a href="/LORSANIX/Catalogos/ProductoConversion.aspx">Productos de conversión</a></li>
        <li><a href="/LORSANIX/Catalogos/ProductoSustituto.aspx">Productos sustitutos</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoProducto.aspx">Tipos de producto</a></li>
        <li><a href="/LORSANIX/Catalogos/Caducidad.aspx">Caducidades</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoEmpaque.aspx">Tipos de empaque</a></li>
        <li><a href="/LORSANIX/Catalogos/CriterioEmpaque.aspx">Criterios de empaque</a></li>
        <li><a href="/LORSANIX/Catalogos/RotacionABC.aspx">Rotaciones ABC</a></li>
        <li><a href="/LORSANIX/Catalogos/RotacionSector.aspx">Rotación por sector</a></li>
        <li><a href="/LORSANIX/Catalogos/PasilloSurtido.aspx">Pasillos de surtido</a></li>
        <li><a href="/LORSANIX/Productividad/prod_EtiquetaProducto.aspx">Etiquetas de producto</a></li>
        <li><a href="/LORSANIX/Catalogos/CambiarIDProducto.aspx">Cambiar ID de producto</a></li>
        <li><a href="/LORSANIX/Catalogos/Origen.aspx">Orígenes</a></li>
        <li><a href="/LORSANIX/Catalogos/Destino.aspx">Destinos</a></li>
        <li><a href="/LORSANIX/Catalogos/ClienteDestino.aspx">Clientes destino</a></li>
        <li><a href="/LORSANIX/Catalogos/CadenaDireccionFiscal.aspx">Cadena y dirección fiscal</a></li>
        <li><a href="/LORSANIX/Catalogos/DestinoTipoContenedor.aspx">Tipos de contenedor por destino</a></li>
        <li><a href="/LORSANIX/Catalogos/DiasCaducidadDestino.aspx">Días de caducidad por destino</a></li>
        <li><a href="/LORSANIX/Catalogos/LineaTransporte.aspx">Líneas de transporte</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoTransporte.aspx">Tipos de transporte</a></li>
        <li><a href="/LORSANIX/Catalogos/UnidadTransporte.aspx">Unidades de transporte</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoTransporteAnden.aspx">Tipos de transporte por andén</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoTransporteCajon.aspx">Tipos de transporte por cajón</a></li>
        <li><a href="/LORSANIX/Catalogos/Ruta.aspx">Rutas</a></li>
        <li><a href="/LORSANIX/Catalogos/CostoRuta.aspx">Costos de ruta</a></li>
        <li><a href="/LORSANIX/Catalogos/RutaDestino.aspx">Destinos por ruta</a></li>
        <li><a href="/LORSANIX/Catalogos/PeriodoCita.aspx">Periodos de cita</a></li>
        <li><a href="/LORSANIX/Catalogos/FechaNoLaborable.aspx">Fechas no laborables</a></li>
        <li><a href="/LORSANIX/Catalogos/CalendarioCompra.aspx">Calendario de compras</a></li>
    </ul>
</form>
</body>
</html>
