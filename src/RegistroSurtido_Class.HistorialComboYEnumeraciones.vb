' Copies a shipment detail's picking rows into history, fills a drop-down with the outbound
' documents found for the current label list, and declares the option enumerations that the public
' Selecciona, Modifica, Elimina and CuentaPorCondicion methods take to pick their query. Both
' methods read their filters from instance properties (IDEmbarque, IDDetalleEmbarque, IDBodega,
' IDCompania, ListaEtiquetaMaestra), so those must be set before calling. Failures are reported
' through the shared _Err and _ErrorStr fields, which callers check afterward.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Partial Public Class RegistroSurtido_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Builds one INSERT ... SELECT so every RegistroSurtido row of the shipment detail is copied
    ''' in a single statement. The two column lists are matched by position, so they must keep the
    ''' same order and count; a column added to only one list makes the statement fail. Any
    ''' exception raised while building or running it sets _Err and _ErrorStr instead of
    ''' propagating.
    ''' </summary>
    Private Sub _AgregaHistRegistroSurtido()
        Try
            Dim oData As New DBNew_Class()
            Dim Str As String
            Str = "INSERT INTO HistRegistroSurtido (IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
            Str &= " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
            Str &= " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
            Str &= " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
            Str &= " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
            Str &= " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
            Str &= " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
            Str &= " CantidadCargada, CantidadFaltante,IDConjunto,NumeroPaquete,NumeroSubPaquete)"
            Str &= " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
            Str &= " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
            Str &= " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
            Str &= " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
            Str &= " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
            Str &= " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
            Str &= " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
            Str &= " CantidadCargada, CantidadFaltante,IDConjunto,NumeroPaquete,NumeroSubPaquete"
            ' NOLOCK reads without waiting on locks held by other transactions, so rows still
            ' being written elsewhere can be copied.
            Str &= " FROM RegistroSurtido(NOLOCK)"
            ' IDEmbarque is compared as a text literal, so its single quotes are doubled to keep
            ' it one literal; IDDetalleEmbarque is numeric and goes in unquoted.
            Str &= " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
            Str &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
            oData.EjecutaQuery(Str)
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the combo with the distinct outbound documents whose picking rows are in state 2 for
    ''' the current warehouse, company and label list; each document ID becomes both the item text
    ''' and its value.
    ''' </summary>
    Private Sub _CargaComboDoctoSalida(ByRef ComboBox As DropDownList)
        Dim objData As Object = TipoDB("strConnSQL")
        Dim Str As String

        Str = "SELECT DISTINCT IDDocumentoSalida"
        Str &= " FROM RegistroSurtido(NOLOCK)"
        Str &= " WHERE IDEstadoRegistroSurtido = 2"
        Str &= " AND IDBodega = " & IDBodega.ToString
        Str &= " AND IDCompania = " & IDCompania.ToString

        ' ListaEtiquetaMaestra is spliced into IN (...) as it stands, so it must already be a
        ' comma-separated list of SQL literals, e.g. 'A1','B2'.
        str = str & " AND EtiquetaMaestra IN (" & ListaEtiquetaMaestra & ")"

        Dim DataSet As DataSet = objData.SeleccionaDB(Str, "RegistroSurtido")
        ' The data layer reports failure through its Err and ErrorStr properties rather than an
        ' exception; copying them here makes the outcome visible to the caller.
        _Err = objData.Err
        _ErrorStr = objData.ErrorStr
        Dim dtb As DataTable = Nothing
        If _Err = False Then
            dtb = DataSet.Tables(0)
            ' Items are cleared only on success, so after a failed query the combo keeps its
            ' previous entries, while a query with no rows leaves it empty.
            ComboBox.Items.Clear()
            If dtb.Rows.Count > 0 Then
                For Each row As DataRow In dtb.Rows
                    ComboBox.Items.Add(row("IDDocumentoSalida"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = row("IDDocumentoSalida")
                Next
            End If
        End If
        'SE LIBERAN RECURSOS
        If DataSet IsNot Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If
        ' dtb stays Nothing when the query failed, so this check skips it.
        If dtb IsNot Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Each member carries an explicit number, so inserting an option mid-list would not renumber
    ''' the others.
    ''' </summary>
    Public Enum TipoConsulta
        CierreDeEmbarque = 0
        ValidaEtiquetaMaestra = 1
        ValidaEtiquetaMaestraReuso = 2
        PorCargarConEtiqueta = 3
        EnProcesoOCargadaConEtiqueta = 4
        EnProcesoUltimoEnSurtir = 5
        TotalProductoEtiqueta = 6
        DetalleProductoEtiqueta = 7
        SinCargarParaEmbarque = 8
        DocumentosParaMermaCarga = 9
        DetallesParaMermaCarga = 10
        PorCargarCargandoCargadaEtiquetaMaestra = 11
        PorCargarCargandoCargadaUnaEtiquetaMaestra = 12
        PorUbicarEnAnden = 13
        DetalleTarMtrasEsperaDeCarga = 14
        DetalleTarMtrasCargadas = 15
        DetalleAndenesEsperaDeCarga = 16
        DetalleAndenesCargadas = 17
        RegistroDeSurtido = 18
        'APARTADO 28/06/2012
        TodoDeDetalleEmbarque = 19
        EnUbicacionParaUbicarEnAnden = 20
        DatosProductoPorProcesarUbicarAnden = 21
        RegistrosDePaquetePorUbicar = 22
        AndenesEnDondeUbicar = 23
        ProductosPorUbicar = 24
        'NUEVO 26/07/2012
        AgrupaSubPaquetesEntrega = 25
        ConjuntosDeSubpaqueteParaUbicar = 26
        EmbarquesDeSubpaqueteParaUbicar = 27
        SecuenciasDeCargaParaEtiqueta = 28
        DetalleSubPaqueteAUbicar = 29
        'NUEVO DETALLE DE PRODUCTO MARKETING
        DetalleProductoEtiquetaSinApartar = 30
        'NUEVO OBTIENE LAS CANTIDADES DE PRODUCTO POR SURTIR DE UNA ETIQUETA MAESTRA
        TotalProductoEtiquetaPorCargar = 31
        EtiquetasConRegistrosPorCargar = 32
        ProductosPorCargarParaEtiqueta = 33
        DetalleProductoPorCargarParaEtiqueta = 34
        'DATOS DE EL FORMATO DESPLEGABLE
        DatosGralesEtiqueta = 35
        'DATOS DE CAMIÓN Y REMISIÓN PARA EL DETALLE
        DatosCamionRemision = 36
        DatosEmbarqueRemision = 37
        'TRAE TODO LO GENERAL O ESPECIFICO QUE NECESITA PARA ACTUALIZAR LA ETIQUETA, 
        'PARA CAMBIAR LO DE NO EMPACADO A EMPACADO DE LAS ETIQUETAS
        DatosPorGenerarEtiquetaDeEmpaque = 38
        'NUEVO CUENTA CARTONES EN EMPAQUE
        CuentaEnEmpaque = 39
        'NUEVO MUESTRA LISTADO DE DOCUMENTOS SELECCIONABLE
        DocumentosSalidaDeEtiquetasMaestras = 40
    End Enum
    Public Enum TipoElimina
        DeEmbarque = 0
        CamionRemision = 1

    End Enum
    Public Enum TipoModificacion
        UbicaEnAnden = 0
        ApartaParaCarga1 = 1
        ApartaParaCarga2 = 2
        CantidadCargada = 3
        EstadoRegistroSurtido = 4
        LiberaDeCarga = 5
        RegistraFaltante = 6
        ApartaParaProcesarUbicarenAnden = 7
        AsignaPaqueteProcesarUbicarEnAnden = 8
        DesApartaParaProcesarUbicarenAnden = 9
        LiberaDeProcesoParaUbicarEnAnden = 10
        AsignaSubPaqueteUnico = 11
        AsignaSubPaqueteProcesarUbicarEnAnden = 12
        UbicaEnAndenRegistrosConCarga = 13
        UbicaEnAndenRegistrosSinCarga = 14
        'APARTADO 28/06/2012
        SustituyeConjuntoSurtido = 15
        EstadoRegistroSurtidoXEtiqueta = 16
    End Enum

    Private Enum TipoBusqueda
        IDDocumentoSalida = 0
        IDDetalleSalida = 1
        IDSubDetalleSalida = 2
        FechaHoraSurtido = 3
        IDCompania = 4
        IDProducto = 5
        IDUsuario = 6
        IDEquipo = 7
        IDEmbarque = 8
        IDDetalleEmbarque = 9
        IDBodega = 10
        IDUbicacion = 11
        CantidadSurtida = 12
        IDEstadoRegistroSurtido = 13
        EtiquetaMaestra = 14
        EtiquetaEmpaque = 15
        Peso = 16
        Volumen = 17
    End Enum

    ''' <summary>
    ''' _CreaCuentaCondicion, in the other part of the class, routes each value to the builder of
    ''' its count query.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaTarMtrasEsperaDeCarga = 0
        CuentaTarMtrasCargadas = 1
        CuentaAndenesEsperaDeCarga = 2
        CuentaAndenesCargadas = 3
        MaxPaquetesActual = 4
        CuentaEnTransito = 5
        CuentaEnEmpaque = 6
        CuentaPendientesEmpaque = 7
        CuentaListaCarga = 8
        CuentaCargando = 9
        CuentaCargada = 10
        CuentaEnStagin = 11
        CuentaEnAndenEsperaDeCarga = 12
        CuentaPorDocumentosSalTipoSalida = 13
        CuentaPorEmbarqueDetEmbarque = 14
        CuentaListoCierre = 15
    End Enum

End Class
