' Fills the label generator's state from the database and from related catalog objects, then hands
' that state to the label-building routines. CargarPropiedades copies one result row into the
' class properties. _Ubicacion and _Producto load entity data and then call _DetalleEtiqueta. The
' configuration methods look up an IDEtiqueta and then call _DatosEtiqueta. _InventarioInicial
' builds one detail per generated sequence value before a single _ArchivoEtiqueta call, and
' _Contenedor inserts a zero-sized container through the shared TransaccionDB command. Each method
' reports a failed lookup or insert by copying that object's Err and ErrorStr into _Err and
' _ErrorStr.
#Region "Imports"

Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

#End Region

Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Loads the header, warehouse, exit-document, product and packing values for one label from
    ''' DetalleSurtidoEtiqueta, so the generation methods can use them as plain properties.
    ''' </summary>
    Private Sub CargarPropiedades(ByRef Etiqueta As String)
        Dim dtUbicacion As DataTable
        ' Only the first table of the returned DataSet is read, and a DataSet with no tables makes
        ' this line throw.
        dtUbicacion = DetalleSurtidoEtiqueta(Etiqueta).Tables(0)

        ' An empty result leaves every property at its previous value. When there are several
        ' rows, only row 0 is used.
        If dtUbicacion.Rows.Count > 0 Then
            ' Each assignment maps DBNull to Nothing, which VB converts to the target type's
            ' default, for example 0 for a numeric property. IIf evaluates both branches, so a
            ' column missing from the result raises an ArgumentException even when the value would
            ' be null.
            IDCompania = IIf(dtUbicacion.Rows(0).IsNull("IDCompania"), Nothing, dtUbicacion.Rows(0)("IDCompania"))
            NombreCompania = IIf(dtUbicacion.Rows(0).IsNull("NombreCompania"), Nothing, dtUbicacion.Rows(0)("NombreCompania"))
            callecia = IIf(dtUbicacion.Rows(0).IsNull("callecia"), Nothing, dtUbicacion.Rows(0)("callecia"))
            colcia = IIf(dtUbicacion.Rows(0).IsNull("colcia"), Nothing, dtUbicacion.Rows(0)("colcia"))
            delegacioncia = IIf(dtUbicacion.Rows(0).IsNull("delegacioncia"), Nothing, dtUbicacion.Rows(0)("delegacioncia"))
            edocia = IIf(dtUbicacion.Rows(0).IsNull("edocia"), Nothing, dtUbicacion.Rows(0)("edocia"))
            paiscia = IIf(dtUbicacion.Rows(0).IsNull("paiscia"), Nothing, dtUbicacion.Rows(0)("paiscia"))
            cpcia = IIf(dtUbicacion.Rows(0).IsNull("cpcia"), Nothing, dtUbicacion.Rows(0)("cpcia"))

            IDBodega = IIf(dtUbicacion.Rows(0).IsNull("IDBodega"), Nothing, dtUbicacion.Rows(0)("IDBodega"))
            NombreBodega = IIf(dtUbicacion.Rows(0).IsNull("NombreBodega"), Nothing, dtUbicacion.Rows(0)("NombreBodega"))
            RazonBodega = IIf(dtUbicacion.Rows(0).IsNull("RazonBodega"), Nothing, dtUbicacion.Rows(0)("RazonBodega"))
            CalleBodega = IIf(dtUbicacion.Rows(0).IsNull("CalleBodega"), Nothing, dtUbicacion.Rows(0)("CalleBodega"))
            ColBodega = IIf(dtUbicacion.Rows(0).IsNull("ColBodega"), Nothing, dtUbicacion.Rows(0)("ColBodega"))
            DelBodega = IIf(dtUbicacion.Rows(0).IsNull("DelBodega"), Nothing, dtUbicacion.Rows(0)("DelBodega"))
            EdoBodega = IIf(dtUbicacion.Rows(0).IsNull("EdoBodega"), Nothing, dtUbicacion.Rows(0)("EdoBodega"))
            CPBodega = IIf(dtUbicacion.Rows(0).IsNull("CPBodega"), Nothing, dtUbicacion.Rows(0)("CPBodega"))

            IDTipoSalida = IIf(dtUbicacion.Rows(0).IsNull("IDTipoSalida"), Nothing, dtUbicacion.Rows(0)("IDTipoSalida"))
            ' The property name differs from its source column: NombreTipoSalida is read from
            ' NombreSalida.
            NombreTipoSalida = IIf(dtUbicacion.Rows(0).IsNull("NombreSalida"), Nothing, dtUbicacion.Rows(0)("NombreSalida"))

            DocumentoAlternativo = IIf(dtUbicacion.Rows(0).IsNull("DocumentoAlternativo"), Nothing, dtUbicacion.Rows(0)("DocumentoAlternativo"))
            DocumentoReferencia = IIf(dtUbicacion.Rows(0).IsNull("DocumentoReferencia"), Nothing, dtUbicacion.Rows(0)("DocumentoReferencia"))
            Observacion = IIf(dtUbicacion.Rows(0).IsNull("Observacion"), Nothing, dtUbicacion.Rows(0)("Observacion"))
            Nota1 = IIf(dtUbicacion.Rows(0).IsNull("Nota1"), Nothing, dtUbicacion.Rows(0)("Nota1"))
            Nota2 = IIf(dtUbicacion.Rows(0).IsNull("Nota2"), Nothing, dtUbicacion.Rows(0)("Nota2"))

            IDDetalleSalida = IIf(dtUbicacion.Rows(0).IsNull("IDDetalleSalida"), Nothing, dtUbicacion.Rows(0)("IDDetalleSalida"))
            IDSubDetalleSalida = IIf(dtUbicacion.Rows(0).IsNull("IDSubDetalleSalida"), Nothing, dtUbicacion.Rows(0)("IDSubDetalleSalida"))
            IDEmbarque = IIf(dtUbicacion.Rows(0).IsNull("IDEmbarque"), Nothing, dtUbicacion.Rows(0)("IDEmbarque"))
            EtiquetaMaestra = IIf(dtUbicacion.Rows(0).IsNull("EtiquetaMaestra"), Nothing, dtUbicacion.Rows(0)("EtiquetaMaestra"))

            TotalPzs = IIf(dtUbicacion.Rows(0).IsNull("TotalPzs"), Nothing, dtUbicacion.Rows(0)("TotalPzs"))
            EAN13 = IIf(dtUbicacion.Rows(0).IsNull("EAN13"), Nothing, dtUbicacion.Rows(0)("EAN13"))
            IDProducto = IIf(dtUbicacion.Rows(0).IsNull("IDProducto"), Nothing, dtUbicacion.Rows(0)("IDProducto"))
            Leyenda = IIf(dtUbicacion.Rows(0).IsNull("Leyenda"), Nothing, dtUbicacion.Rows(0)("Leyenda"))
            Especie = IIf(dtUbicacion.Rows(0).IsNull("Especie"), Nothing, dtUbicacion.Rows(0)("Especie"))
            Variedad = IIf(dtUbicacion.Rows(0).IsNull("Variedad"), Nothing, dtUbicacion.Rows(0)("Variedad"))
            Calibre = IIf(dtUbicacion.Rows(0).IsNull("Calibre"), Nothing, dtUbicacion.Rows(0)("Calibre"))
            Categoria = IIf(dtUbicacion.Rows(0).IsNull("Categoria"), Nothing, dtUbicacion.Rows(0)("Categoria"))
            CantidadSurtida = IIf(dtUbicacion.Rows(0).IsNull("CantidadSurtida"), Nothing, dtUbicacion.Rows(0)("CantidadSurtida"))
            IDEstadoCalidad = IIf(dtUbicacion.Rows(0).IsNull("IDEstadoCalidad"), Nothing, dtUbicacion.Rows(0)("IDEstadoCalidad"))
            IDTipoLote = IIf(dtUbicacion.Rows(0).IsNull("IDTipoLote"), Nothing, dtUbicacion.Rows(0)("IDTipoLote"))
            Lote = IIf(dtUbicacion.Rows(0).IsNull("Lote"), Nothing, dtUbicacion.Rows(0)("Lote"))
            IDAnden = IIf(dtUbicacion.Rows(0).IsNull("IDAnden"), Nothing, dtUbicacion.Rows(0)("IDAnden"))
            IDUsuario = IIf(dtUbicacion.Rows(0).IsNull("IDUsuario"), Nothing, dtUbicacion.Rows(0)("IDUsuario"))

            '--- Se agregaron para empaque
            Peso = IIf(dtUbicacion.Rows(0).IsNull("Peso"), Nothing, dtUbicacion.Rows(0)("Peso"))
            IDDestino = IIf(dtUbicacion.Rows(0).IsNull("IDDestino"), Nothing, dtUbicacion.Rows(0)("IDDestino"))
            NombreDestino = IIf(dtUbicacion.Rows(0).IsNull("NombreDestino"), Nothing, dtUbicacion.Rows(0)("NombreDestino"))
            Destinatario = IIf(dtUbicacion.Rows(0).IsNull("Destinatario"), Nothing, dtUbicacion.Rows(0)("Destinatario"))

            ' PesoE comes from the PesoEmpaque column and VolumenE comes from Volumen, not from
            ' columns with matching names.
            PesoE = IIf(dtUbicacion.Rows(0).IsNull("PesoEmpaque"), Nothing, dtUbicacion.Rows(0)("PesoEmpaque"))
            VolumenE = IIf(dtUbicacion.Rows(0).IsNull("Volumen"), Nothing, dtUbicacion.Rows(0)("Volumen"))

            IDDocumentoSalida = IIf(dtUbicacion.Rows(0).IsNull("IDDocumentosalida"), Nothing, dtUbicacion.Rows(0)("IDDocumentosalida"))
            ' The assignments from here on re-read columns already loaded above. Because they read
            ' the same row 0, a repeated property such as IDDetalleSalida ends with the same value
            ' it had before.
            IDDetalleSalida = IIf(dtUbicacion.Rows(0).IsNull("IDDetalleSalida"), Nothing, dtUbicacion.Rows(0)("IDDetalleSalida"))
            IDSubDetalleSalida = IIf(dtUbicacion.Rows(0).IsNull("IDSubDetalleSalida"), Nothing, dtUbicacion.Rows(0)("IDSubDetalleSalida"))

            ' IDProductoDet mirrors the IDProducto column, so both product identifiers hold the
            ' same value after loading.
            IDProductoDet = IIf(dtUbicacion.Rows(0).IsNull("IDProducto"), Nothing, dtUbicacion.Rows(0)("IDProducto"))
            NombreProducto = IIf(dtUbicacion.Rows(0).IsNull("NombreProducto"), Nothing, dtUbicacion.Rows(0)("NombreProducto"))

            IDCompania = IIf(dtUbicacion.Rows(0).IsNull("IDCompania"), Nothing, dtUbicacion.Rows(0)("IDCompania"))
            NombreCompania = IIf(dtUbicacion.Rows(0).IsNull("NombreCompania"), Nothing, dtUbicacion.Rows(0)("NombreCompania"))

            IDBodega = IIf(dtUbicacion.Rows(0).IsNull("IDBodega"), Nothing, dtUbicacion.Rows(0)("IDBodega"))
            NombreBodega = IIf(dtUbicacion.Rows(0).IsNull("NombreBodega"), Nothing, dtUbicacion.Rows(0)("NombreBodega"))

            IDEmbarque = IIf(dtUbicacion.Rows(0).IsNull("IDEmbarque"), Nothing, dtUbicacion.Rows(0)("IDEmbarque"))
            EtiquetaMaestra = IIf(dtUbicacion.Rows(0).IsNull("EtiquetaMaestra"), Nothing, dtUbicacion.Rows(0)("EtiquetaMaestra"))

            ' The Det copies of quality state, lot type and lot come from the same columns as
            ' IDEstadoCalidad, IDTipoLote and Lote.
            IDEstadoCalidadDet = IIf(dtUbicacion.Rows(0).IsNull("IDEstadoCalidad"), Nothing, dtUbicacion.Rows(0)("IDEstadoCalidad"))
            TipoLoteDet = IIf(dtUbicacion.Rows(0).IsNull("IDTipoLote"), Nothing, dtUbicacion.Rows(0)("IDTipoLote"))
            LoteDet = IIf(dtUbicacion.Rows(0).IsNull("Lote"), Nothing, dtUbicacion.Rows(0)("Lote"))

            IDAnden = IIf(dtUbicacion.Rows(0).IsNull("IDAnden"), Nothing, dtUbicacion.Rows(0)("IDAnden"))
            Peso = IIf(dtUbicacion.Rows(0).IsNull("Peso"), Nothing, dtUbicacion.Rows(0)("Peso"))

            IDDestino = IIf(dtUbicacion.Rows(0).IsNull("IDDestino"), Nothing, dtUbicacion.Rows(0)("IDDestino"))
            NombreDestino = IIf(dtUbicacion.Rows(0).IsNull("NombreDestino"), Nothing, dtUbicacion.Rows(0)("NombreDestino"))

            EAN13 = IIf(dtUbicacion.Rows(0).IsNull("EAN13"), Nothing, dtUbicacion.Rows(0)("EAN13"))

            PesoE = IIf(dtUbicacion.Rows(0).IsNull("PesoEmpaque"), Nothing, dtUbicacion.Rows(0)("PesoEmpaque"))
            VolumenE = IIf(dtUbicacion.Rows(0).IsNull("Volumen"), Nothing, dtUbicacion.Rows(0)("Volumen"))

            Destinatario = IIf(dtUbicacion.Rows(0).IsNull("Destinatario"), Nothing, dtUbicacion.Rows(0)("Destinatario"))

            ' Total and TotalPzs are both filled from the TotalPzs column.
            Total = IIf(dtUbicacion.Rows(0).IsNull("TotalPzs"), Nothing, dtUbicacion.Rows(0)("TotalPzs"))

            FechaHoraEmpaque = IIf(dtUbicacion.Rows(0).IsNull("FechaHoraEmpaque"), Nothing, dtUbicacion.Rows(0)("FechaHoraEmpaque"))

            IDUsuario = IIf(dtUbicacion.Rows(0).IsNull("IDUsuario"), Nothing, dtUbicacion.Rows(0)("IDUsuario"))

            NombreBascula = IIf(dtUbicacion.Rows(0).IsNull("NombreBascula"), Nothing, dtUbicacion.Rows(0)("NombreBascula"))

            IDUsuarioEmpaque = IIf(dtUbicacion.Rows(0).IsNull("IDUsuarioEmpaque"), Nothing, dtUbicacion.Rows(0)("IDUsuarioEmpaque"))
        End If
    End Sub

    ''' <summary>
    ''' Resolves the company name and the full location hierarchy for IDBodega and IDUbicacion, then
    ''' adds the location's detail to CadenaEtiqueta. The string is passed by reference so that
    ''' whatever _DetalleEtiqueta builds reaches the caller.
    ''' </summary>
    Private Sub _Ubicacion(ByRef CadenaEtiqueta As String)
        Dim objUbicacion As New Ubicacion_Class
        ' The company name is looked up before the location query runs, so it is set even when the
        ' location lookup fails.
        _NombreCompania = Compania_Class.readIndex(IDCompania)

        objUbicacion.IDBodega = IDBodega
        objUbicacion.IDUbicacion = IDUbicacion
        ' SeleccionaProceso fills objUbicacion from the two keys set above. Its Err flag decides
        ' whether the copy below happens.
        objUbicacion.SeleccionaProceso()

        If Not objUbicacion.Err Then
            '------Informacion de la Tabla de Ubicacion
            _IDBodega = objUbicacion.IDBodega
            _NombreBodega = objUbicacion.NombreBodega
            _IDNave = objUbicacion.IDNave
            _NombreNave = objUbicacion.NombreNave
            _IDArea = objUbicacion.IDArea
            _NombreArea = objUbicacion.NombreArea
            _IDSector = objUbicacion.IDSector
            _NombreSector = objUbicacion.NombreSector
            _IDPasillo = objUbicacion.IDPasillo
            _NombrePasillo = objUbicacion.NombrePasillo
            _IDLado = objUbicacion.IDLado
            _IDUbicacion = objUbicacion.IDUbicacion
            _PosX = objUbicacion.PosX
            _PosY = objUbicacion.PosY
            _Capacidad = objUbicacion.Capacidad
            _NombreUbicacion = objUbicacion.NombreUbicacion
            ' The detail is built only after all location fields are copied, so it can use them.
            ' When the lookup fails, no detail is added.
            _DetalleEtiqueta(CadenaEtiqueta)
        Else
            _Err = objUbicacion.Err
            _ErrorStr = objUbicacion.ErrorStr
        End If
        objUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Finds the label template configured for the warehouse, location use and location type, then
    ''' loads that template's data.
    ''' </summary>
    Private Sub _ConfiguracionUbicacion()
        Dim objConfUbic As New ConfiguracionUbicacionEtiq_Class
        objConfUbic.IDBodega = IDBodega
        objConfUbic.IDUsoUbicacion = IDUsoUbicacion
        objConfUbic.IDTipoUbicacion = IDTipoUbicacion

        objConfUbic.SeleccionaProceso()

        If Not objConfUbic.Err Then
            ' _IDEtiqueta has to be set before _DatosEtiqueta runs, because that call works from
            ' the label just selected.
            _IDEtiqueta = objConfUbic.IDEtiqueta
            _DatosEtiqueta()
        Else
            _Err = objConfUbic.Err
            _ErrorStr = objConfUbic.ErrorStr
        End If
        objConfUbic = Nothing
    End Sub

    ''' <summary>
    ''' Resolves the warehouse name and the product catalog record for IDCompania and IDProducto,
    ''' then appends the product detail to the caller's CadenaEtiqueta.
    ''' </summary>
    Private Sub _Producto(ByRef CadenaEtiqueta As String)
        Dim objProd As New Producto_Class
        _NombreBodega = Bodega_Class.readIndex(IDBodega)

        objProd.IDCompania = IDCompania
        objProd.IDProducto = IDProducto
        objProd.SeleccionaProceso()

        If Not objProd.Err Then
            _IDCompania = objProd.IDCompania
            _NombreCompania = objProd.NombreCompania
            _IDProducto = objProd.IDProducto
            _NombreProducto = objProd.Nombre

            ' A weight that is already set is kept, and only a zero weight falls back to the
            ' catalog value. For example, _PesoP = 12.5 stays 12.5, while _PesoP = 0 takes
            ' objProd.Peso.
            If _PesoP = 0 Then _PesoP = objProd.Peso
            ' Dimensions, barcodes, notes and descriptive fields are overwritten with catalog
            ' values every time, including fields CargarPropiedades may have filled earlier.
            _LargoP = objProd.Largo
            _AnchoP = objProd.Ancho
            _AltoP = objProd.Alto
            _VolumenP = objProd.Volumen
            _EAN13 = objProd.EAN13
            _UPC128 = objProd.UPC128
            _DUN14 = objProd.DUN14
            _Nota1 = objProd.Nota1
            _Nota2 = objProd.Nota2
            _Calibre = objProd.Calibre
            _Especie = objProd.Especie
            _Observacion = objProd.Observacion
            _Variedad = objProd.Variedad

            _DetalleEtiqueta(CadenaEtiqueta)
        Else
            _Err = objProd.Err
            _ErrorStr = objProd.ErrorStr
        End If
        objProd = Nothing
    End Sub

    ''' <summary>
    ''' Selects the label template configured for a product in a warehouse, keyed by warehouse,
    ''' company and product, then loads the template data.
    ''' </summary>
    Private Sub _ConfiguracionProducto()
        Dim objConfProd As New ConfiguracionProducto_Class
        objConfProd.IDBodega = IDBodega
        objConfProd.IDCompania = IDCompania
        objConfProd.IDProducto = IDProducto

        objConfProd.SeleccionaProceso()
        If Not objConfProd.Err Then
            _IDEtiqueta = objConfProd.IDEtiqueta
            _DatosEtiqueta()
        Else
            _Err = objConfProd.Err
            _ErrorStr = objConfProd.ErrorStr
        End If
        objConfProd = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same keys and steps as _ConfiguracionProducto, but reads the label from
    ''' ConfiguracionProductoIngreso_Class.
    ''' </summary>
    Private Sub _ConfiguracionProductoIngreso()
        Dim objConfProd As New ConfiguracionProductoIngreso_Class
        objConfProd.IDBodega = IDBodega
        objConfProd.IDCompania = IDCompania
        objConfProd.IDProducto = IDProducto

        objConfProd.SeleccionaProceso()
        If Not objConfProd.Err Then
            _IDEtiqueta = objConfProd.IDEtiqueta
            _DatosEtiqueta()
        Else
            _Err = objConfProd.Err
            _ErrorStr = objConfProd.ErrorStr
        End If
        objConfProd = Nothing
    End Sub

    ''' <summary>
    ''' Builds NumeroEtiquetas initial-inventory labels, each with its own generated conjunto
    ''' number, into one string that is passed to _ArchivoEtiqueta at the end.
    ''' </summary>
    Private Sub _InventarioInicial()
        Dim objSec As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        Dim I As Integer
        ' CadenaEtiquetas starts as Nothing, and each _DetalleEtiqueta call receives it so that
        ' details build up across iterations.
        Dim CadenaEtiquetas As String
        ' The three names are resolved once, before the loop, so every detail shares them.
        _NombreBodega = Bodega_Class.readIndex(IDBodega)
        _NombreCompania = Compania_Class.readIndex(IDCompania)
        _NombreTipoInventario = EntidadC_Class.readIndex(IDTipoInventario, EntidadC_Class.Entidad.TipoInventario)

        objSec.IDBodega = IDBodega
        objSec.IDCompania = IDCompania

        ' For example, NumeroEtiquetas = 3 generates three sequence values and makes three
        ' _DetalleEtiqueta calls, followed by one _ArchivoEtiqueta call. A value of 0 or less
        ' skips the loop, and _ArchivoEtiqueta still runs with the empty string.
        For I = 1 To NumeroEtiquetas
            ' Each pass takes a new value from the conjunto sequence scoped to this warehouse and
            ' company and stores it in _IDConjunto before the detail is built.
            _IDConjunto = objSec.GeneraSecuencia
            If Not objSec.Err Then
                _DetalleEtiqueta(CadenaEtiquetas)
                ' The loop stops at the first failed detail so that no further sequence values are
                ' consumed.
                If Err Then Exit For
            Else
                ' A sequence failure is copied into the class error state and also ends the loop.
                _Err = objSec.Err
                _ErrorStr = objSec.ErrorStr
                Exit For
            End If
        Next
        ' The accumulated labels are passed on only when no error was recorded. Any detail built
        ' before a failure is discarded.
        If Not _Err Then _ArchivoEtiqueta(CadenaEtiquetas, TipoEtiqueta.Inventario, 1)
        objSec = Nothing
    End Sub

    ''' <summary>
    ''' Selects the label template configured for an inventory type in a warehouse and company, then
    ''' loads its data.
    ''' </summary>
    Private Sub _ConfiguracionInventario()
        Dim objConfInv As New ConfiguracionInventarioEtiq_Class

        objConfInv.IDBodega = IDBodega
        objConfInv.IDCompania = IDCompania
        objConfInv.IDTipoInventario = IDTipoInventario

        objConfInv.SeleccionaProceso()
        If Not objConfInv.Err Then
            _IDEtiqueta = objConfInv.IDEtiqueta
            _DatosEtiqueta()
        Else
            _Err = objConfInv.Err
            _ErrorStr = objConfInv.ErrorStr
        End If
        objConfInv = Nothing
    End Sub

    ''' <summary>
    ''' Inserts a logical container named after the current _IDConjunto, then resolves the display
    ''' names used on its label.
    ''' </summary>
    Private Sub _Contenedor()
        Dim objCont As New Contenedor_Class
        ' The insert runs on the shared TransaccionDB command, so it takes part in whatever
        ' command state and transaction that object holds. That command has to be prepared before
        ' this call.
        objCont.Comando = TransaccionDB.cmd
        objCont.IDContenedor = _IDContenedor
        objCont.IDBodega = IDBodega
        objCont.IDCompania = IDCompania
        objCont.IDTipoContenedor = IDTipoContenedor
        ' For example, with _IDConjunto = 42 the name becomes "Contenedor Lógico 42".
        objCont.Nombre = "Contenedor Lógico " & _IDConjunto
        ' A logical container is stored with zero tolerance, weight, dimensions and volume.
        objCont.Tolerancia = 0
        objCont.Peso = 0
        objCont.Largo = 0
        objCont.Ancho = 0
        objCont.Alto = 0
        objCont.Volumen = 0

        objCont.Agrega()
        If Not objCont.Err Then
            ' The names are resolved only after a successful insert, so a failed insert leaves
            ' them unchanged.
            _NombreBodega = Bodega_Class.readIndex(IDBodega)
            _NombreCompania = Compania_Class.readIndex(IDCompania)
            _NombreTipoContenedor = EntidadABC_Class.readIndex(IDTipoContenedor, EntidadABC_Class.Entidad.TipoContenedor)
            ' A successful insert clears the error state explicitly, which also resets any error
            ' left by an earlier step.
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = objCont.Err
            _ErrorStr = objCont.ErrorStr
        End If
        objCont = Nothing
    End Sub
End Class
