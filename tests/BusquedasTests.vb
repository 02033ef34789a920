Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

' The shared look-up pop-ups, opened as their calling page opens them (the window.open of
' its button, with the values of its fields), searched, sorted and paged, and the row they hand back
' to the opener (the Selecciona call of the chosen row).
Public Class BusquedasTests
    Inherits PruebaEnSitio

    ' From the location labels page, the warehouse look-up finds the test warehouse by name;
    ' handed back to the caller it names it; the building look-up of that warehouse pages and sorts
    ' its buildings and hands back the chosen one.
    <Fact>
    Public Sub EntidadIDNomBuscaPaginaOrdenaYDevuelveLaBodega()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Nave Where IDBodega = 7301; Delete From Bodega Where IDBodega = 7301"
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Insert Into Bodega (IDBodega, Nombre, NMonico, RazonSocial, CalleNumero, DelegacionMunicipio, CodigoPostal, Telefono1, Fax, ColoniaPoblacion, EstadoFederativo, Pais, Lada, Contacto, CorreoElectronico, RFC, Telefono2, Observacion, Nota1, Nota2)" &
                " Values (7301, 'Q3 Bodega Emergente', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '')")
            For I As Integer = 1 To 12
                DB.EjecutaQuery("Insert Into Nave (IDBodega, IDNave, Nombre) Values (7301, " & I & ", 'Q3 Nave " & I.ToString("00") & "')")
            Next
            Dim Llamador As String = "/LORSANIX/Catalogos/ubi_EtiquetaUbicacion.aspx"
            Dim N As Navegador = Navegador.Firmado()
            N.Abre(Llamador)
            N.Abre(N.Ventana("cmdBodega"))
            Assert.Contains("Selección de bodegas", N.Texto)
            N.Busca("Nombre", "Q3 Bodega")
            Assert.Equal({"7301|Q3 Bodega Emergente"}, N.Selecciones())

            ' What the row hands back in txtIDBodega is what the caller names on applying its filter.
            N.Abre(Llamador)
            N.Llena(N.Nombre("txtIDBodega"), "7301").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("value=""Q3 Bodega Emergente""", N.Html)
            Dim Url As String = N.Ventana("cmdNave")
            Assert.Contains("Entidad=Nave&IDBodega=7301", Url)
            N.Abre(Url)
            Assert.Contains("Selección de naves", N.Texto)
            Assert.Equal(10, N.Selecciones().Count)
            Assert.Equal("1|Q3 Nave 01", N.Selecciones()(0))
            N.LigaDelGrid(">")
            Assert.Equal({"11|Q3 Nave 11", "12|Q3 Nave 12"}, N.Selecciones())
            ' Sorting keeps the page: the second click on Nombre sorts descending, page 2 ends with 02 and 01.
            N.LigaDelGrid("Nombre")
            N.LigaDelGrid("Nombre")
            Assert.Equal({"2|Q3 Nave 02", "1|Q3 Nave 01"}, N.Selecciones())
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' A catalogue name the page does not know, and a building look-up opened without its
    ' warehouse, stop with the error page; a search that matches nothing leaves the grid empty.
    <Fact>
    Public Sub EntidadIDNomSinEntidadSinBodegaOSinCoincidencias()
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Q3Desconocida")
        Assert.Contains("NullReferenceException", N.ErrorServidor)
        N.Abre("/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave")
        Assert.Contains("InvalidCastException", N.ErrorServidor)
        N.Abre("/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega")
        Assert.NotEmpty(N.Selecciones())
        N.Busca("Nombre", "Q3 Ninguna")
        Assert.Equal("", N.ErrorServidor)
        Assert.Empty(N.Selecciones())
    End Sub

    ' The documents-at-dock page opens the dock look-up on the trucks' (occupied) unloading
    ' docks of its warehouse, the radio list turns it to the free ones; the free-dock look-ups by
    ' transport type and without it list only the docks of that use and state; the yard-bay
    ' look-ups page the bays of the warehouse chosen; each row hands back its keys.
    <Fact>
    Public Sub AndenYCajonListanLosLibresYDevuelvenElElegido()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Anden Where IDBodega = 1 And IDAnden Between 7301 And 7303;" &
            " Delete From BodegaCompaniaAnden Where IDBodega = 1 And IDAnden Between 7301 And 7303;" &
            " Delete From TipoTransporteAnden Where IDBodega = 1 And IDAnden Between 7301 And 7303;" &
            " Delete From Cajon Where IDBodega = 1 And IDAreaCajon = 7301; Delete From BodegaCompaniaCajon Where IDBodega = 1 And IDAreaCajon = 7301;" &
            " Delete From TipoTransporteCajon Where IDBodega = 1 And IDAreaCajon = 7301; Delete From LadoCajon Where IDBodega = 1 And IDAreaCajon = 7301;" &
            " Delete From PasilloCajon Where IDBodega = 1 And IDAreaCajon = 7301; Delete From AreaCajon Where IDBodega = 1 And IDAreaCajon = 7301;" &
            " Delete From DetalleEmbarque Where IDEmbarque = 'Q3EMB'; Delete From RecepcionTransporte Where IDRecepcionTransporte Like 'Q3REC%'"
        DB.EjecutaQuery(Limpia)
        Try
            ' Dock 7301 free for unloading, 7302 occupied for unloading, 7303 free for loading.
            DB.EjecutaQuery("Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre) Values" &
                " (1, 7301, 4, 1, 1, 1, 'Q3 Anden Libre'), (1, 7302, 4, 2, 1, 1, 'Q3 Anden Ocupado'), (1, 7303, 4, 1, 2, 1, 'Q3 Anden Carga');" &
                " Insert Into BodegaCompaniaAnden (IDBodega, IDCompania, IDAnden) Values (1, 1, 7301), (1, 1, 7302), (1, 1, 7303);" &
                " Insert Into TipoTransporteAnden (IDTipoTransporte, IDBodega, IDAnden) Values (1, 1, 7301), (1, 1, 7302), (1, 1, 7303);" &
                " Insert Into AreaCajon (IDBodega, IDAreaCajon, Nombre) Values (1, 7301, 'Q3 Patio');" &
                " Insert Into PasilloCajon (IDBodega, IDAreaCajon, IDPasilloCajon, Nombre) Values (1, 7301, 'Q3P', 'Q3 Pasillo');" &
                " Insert Into LadoCajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon) Values (1, 7301, 'Q3P', 1)")
            For I As Integer = 1 To 11
                DB.EjecutaQuery("Insert Into Cajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon, IDEstadoCajon, IDBloqueo) Values (1, 7301, 'Q3P', 1, " & I & ", 1, 1)")
                If I <= 10 Then
                    DB.EjecutaQuery("Insert Into BodegaCompaniaCajon (IDBodega, IDCompania, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon) Values (1, 1, 7301, 'Q3P', 1, " & I & ");" &
                        " Insert Into TipoTransporteCajon (IDTipoTransporte, IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon) Values (1, 1, 7301, 'Q3P', 1, " & I & ")")
                End If
            Next
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Entradas/ent_DoctosEntEnAnden.aspx")
            Dim Url As String = N.Ventana("cmdAnden", "txtIDBodega", "1")
            Assert.Equal("/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=1&EstadoAndenID=2&UsoAndenID=1", Url)
            N.Abre(Url)
            Assert.Contains("7302|Q3 Anden Ocupado", N.Selecciones())
            Assert.DoesNotContain("7301|Q3 Anden Libre", N.Selecciones())
            N.Llena(N.Nombre("rdblConsulta"), "1").Evento(N.Nombre("rdblConsulta") & "$0")
            Assert.Contains("7301|Q3 Anden Libre", N.Selecciones())
            Assert.DoesNotContain("7302|Q3 Anden Ocupado", N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_Anden.aspx?BodegaID=1&TipoTransporteID=1&UsoAndenID=1")
            N.Busca("Nombre", "Q3")
            Assert.Equal({"7301|Q3 Anden Libre"}, N.Selecciones())
            ' A shipment line loading and a reception, both with no dock, and dock 7303 of warehouse
            ' 7300 loading and receiving leave dock 7303 of warehouse 1 free.
            DB.EjecutaQuery("Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega, IDAnden) Values ('Q3EMB', 1, 4, 7300, 7303), ('Q3EMB', 2, 4, 1, Null);" &
                " Insert Into RecepcionTransporte (IDRecepcionTransporte, IDBodega, IDAnden) Values ('Q3REC1', 7300, 7303), ('Q3REC2', 1, Null)")
            N.Abre("/LORSANIX/Catalogos/comm_AndenSTT.aspx?BodegaID=1&EstadoAndenID=1&UsoAndenID=2")
            Assert.Contains("7303|Q3 Anden Carga", N.Selecciones())
            Assert.DoesNotContain("7301|Q3 Anden Libre", N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_Cajon.aspx?IDBodega=1")
            Assert.Contains("7301|Q3 Patio|Q3P|Q3 Pasillo|1|1", N.Selecciones())
            N.LigaDelGrid(">")
            Assert.Contains("7301|Q3 Patio|Q3P|Q3 Pasillo|1|11", N.Selecciones())
            ' The free bays for a transport type are those of the company linked to that type (1 to 10).
            N.Abre("/LORSANIX/Catalogos/comm_CajonCTT.aspx?IDBodega=1&IDTipoTransporte=1")
            Assert.Contains("7301|Q3 Patio|Q3P|Q3 Pasillo|1|10", N.Selecciones())
            Assert.DoesNotContain("7301|Q3 Patio|Q3P|Q3 Pasillo|1|11", N.Selecciones())
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The cyclic-count closing page opens the location look-up on its warehouse; choosing
    ' the test building narrows the lists below it and the grid to its locations, which page; the
    ' row hands back the location and its coordinates.
    <Fact>
    Public Sub UbicacionDatosFiltraPorJerarquiaYDevuelveLaUbicacion()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Ubicacion Where IDBodega = 1 And IDNave = 7301; Delete From Lado Where IDBodega = 1 And IDNave = 7301;" &
            " Delete From Pasillo Where IDBodega = 1 And IDNave = 7301; Delete From Sector Where IDBodega = 1 And IDNave = 7301;" &
            " Delete From Area Where IDBodega = 1 And IDNave = 7301; Delete From Nave Where IDBodega = 1 And IDNave = 7301;" &
            " Delete From Volumen Where IDVolumen = 7301; Delete From GrupoUbicacion Where IDGrupoUbicacion = 7301"
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 7301, 'Q3 Nave');" &
                " Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 7301, 1, 'Q3 Area');" &
                " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 7301, 1, 1, 'Q3 Sector');" &
                " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 7301, 1, 1, 'Q3P', 'Q3 Pasillo');" &
                " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 7301, 1, 1, 'Q3P', 1);" &
                " Insert Into Volumen (IDVolumen, Volumen) Values (7301, 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (7301, 'Q3 Grupo')")
            For I As Integer = 1 To 11
                DB.EjecutaQuery("Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
                    " Values (1, " & (7300 + I) & ", 7301, 1, 1, 'Q3P', 1, 1, 7301, 7301, 1, 1, 1, " & I & ", 2, 10, 'Q3-" & I & "')")
            Next
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Inventario/inv_CierreInventarioCiclico.aspx?IDBodega=1&IDTipoIngreso=1&IDOrigen=Q3")
            Dim Url As String = N.Ventana("cmdUbicacion")
            Assert.Equal("/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=1&IDNave=&IDArea=&IDSector=&IDPasillo=&IDLado=", Url)
            N.Abre(Url)
            N.Llena(N.Nombre("ddlNave"), "7301").Evento(N.Nombre("ddlNave"))
            Assert.Contains("<option selected=""selected"" value=""Q3P"">", N.Html)
            Assert.Equal(10, N.Selecciones().Count)
            Assert.Equal("7301|7301|1|1|Q3P|1|1|2|10", N.Selecciones()(0))
            N.LigaDelGrid(">")
            Assert.Equal({"7311|7301|1|1|Q3P|1|11|2|10"}, N.Selecciones())
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The pallet-exit page opens the product look-up (searched by name, paged, sorted) and
    ' the quality-state one; the product page opens the product-unit one; the pallet-build look-up
    ' of a product and the volume look-up; each row hands back its key (and name).
    <Fact>
    Public Sub ProductoYSusCatalogosBuscanYDevuelvenElElegido()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Armado Where IDArmado Between 7301 And 7302; Delete From Producto Where IDCompania = 1 And IDProducto Like 'Q3P%';" &
            " Delete From TipoProducto Where IDTipoProducto = 7301; Delete From LineaVenta Where IDLineaVenta = 7301;" &
            " Delete From UnidadProducto Where IDUnidadProducto = 'Q3U'; Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 7301;" &
            " Delete From Caducidad Where IDCaducidad = 7301; Delete From Volumen Where IDVolumen = 7301"
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Insert Into TipoProducto (IDTipoProducto, Nombre) Values (7301, 'Q3 Tipo'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (7301, 'Q3 Linea');" &
                " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('Q3U', 'PZA', 'PZA', 1, 1);" &
                " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, Nombre) Values (7301, 'Q3 Definicion'); Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (7301, 0, 0);" &
                " Insert Into Volumen (IDVolumen, LadoFrontal, Altura, Profundidad, Volumen) Values (7301, 1, 2, 3, 6);" &
                " Insert Into Armado (IDArmado, IDCompania, IDProducto, IDUnidadTiempo, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (7301, 1, 'Q3P01', 1, 10, 1, 2), (7302, 1, 'Q3P01', 1, 20, 1, 4)")
            For I As Integer = 1 To 11
                DB.EjecutaQuery("Insert Into Producto (IDCompania, IDProducto, Nombre, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion)" &
                    " Values (1, 'Q3P" & I.ToString("00") & "', 'Q3 Producto " & I.ToString("00") & "', 7301, 7301, 'Q3U', 7301, 7301, 1)")
            Next
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Documentos/doc_SalidaPalletXDestino.aspx")
            Dim Calidad As String = N.Ventana("cmdEdoCalidad")
            N.Abre(N.Ventana("cmdProducto"))
            N.Busca("Nombre", "Q3 Producto")
            Assert.Equal(10, N.Selecciones().Count)
            Assert.Equal("Q3P01|Q3 Producto 01", N.Selecciones()(0))
            N.LigaDelGrid(">")
            Assert.Equal({"Q3P11|Q3 Producto 11"}, N.Selecciones())
            N.LigaDelGrid("Nombre")
            N.LigaDelGrid("Nombre")
            Assert.Equal({"Q3P01|Q3 Producto 01"}, N.Selecciones())

            N.Abre(Calidad)
            ' The class's search reads no filter: the text typed leaves every state listed.
            N.Llena(N.Nombre("txtEstadoCalidad"), "Q").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("Q|Cuarentena", N.Selecciones())
            Assert.Contains("A|Aprobado", N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/Producto_ABC.aspx?IDCompania=0&IDProducto=0")
            N.Abre(N.Ventana("cmdUnidad"))
            N.Busca("IDUnidadProducto", "Q3U")
            Assert.Equal({"Q3U"}, N.Selecciones())

            N.Abre("/LORSANIX/Catalogos/comm_Armado.aspx?CompaniaID=1&CompaniaDesc=Compania%201&ProductoID=Q3P01&ProductoDesc=Q3%20Producto%2001")
            Assert.Contains("Q3 Producto 01", N.Texto)
            Assert.Equal({"7302", "7301"}, N.Selecciones())
            N.Abre("/LORSANIX/Catalogos/comm_Volumen.aspx")
            N.Busca("IDVolumen", "7301")
            Assert.Equal({"7301|6"}, N.Selecciones())
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' A dock look-up opened without its warehouse lists no dock (the missing key reads
    ' as warehouse 0); a pallet-build look-up opened without its company stops with the error page; a
    ' product search that matches nothing leaves the grid empty.
    <Fact>
    Public Sub BusquedasSinLlaveOSinCoincidencias()
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Catalogos/comm_Anden.aspx?UsoAndenID=1")
        Assert.Equal("", N.ErrorServidor)
        Assert.Empty(N.Selecciones())
        N.Abre("/LORSANIX/Catalogos/comm_Armado.aspx?ProductoID=Q3P01")
        Assert.Contains("InvalidCastException", N.ErrorServidor)
        N.Abre("/LORSANIX/Catalogos/comm_Producto.aspx")
        N.Busca("Nombre", "Q3 Ninguno")
        Assert.Equal("", N.ErrorServidor)
        Assert.Empty(N.Selecciones())
    End Sub

    ' The dock look-up by state offers each field of "Buscar por" once.
    <Fact>
    Public Sub AndenSTTBuscaPorCadaCampoUnaVez()
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Catalogos/comm_AndenSTT.aspx?BodegaID=1&EstadoAndenID=1&UsoAndenID=2")
        Dim Lista As String = Regex.Match(N.Html, "<select[^>]*ddlBusqueda[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Assert.Equal("IDAnden,Nombre", String.Join(",", Regex.Matches(Lista, ">([^<]*)</option>").Cast(Of Match)().Select(Function(M) M.Groups(1).Value)))
    End Sub
End Class
