' Adds public entry points for adding, deleting, selecting and searching history rows, each
' forwarding to its underscore-prefixed counterpart, plus two counting paths. The plain count path
' gets its SQL from _CreaCuentaCondicion, runs it on the "strConnSQL" connection and returns the
' nRegistros column of the first row. The weight/volume path chains
' _CreaCuentaCondicionPesoVolumen, _CreaCadenaCuentaCantidad and _CreaProyeccionCantidad. It sums
' quantity, quantity times product weight and quantity times product volume, and keeps the last
' two in _Peso and _Volumen. The SQL builders read their filters straight from the instance's
' properties, so those must be set before counting. A database error is copied into _Err and
' _ErrorStr and the count comes back as 0.
Imports System.Data.SqlClient

Partial Public Class HistTransConjunto_Class
    Inherits ConjuntoGenerica_Class

#Region "{ Enumeraciones }"
    ''' <summary>
    ''' Query selector passed unchanged to _Selecciona and _SeleccionaProceso, which decide what
    ''' each member runs.
    ''' </summary>
    Public Enum OpcionConsulta
        PorLlave = 0
        MovimientoHistorico = 1
        MovimientoDetalleHistorico = 2
        CreaConjunto = 3
        VerificaConjunto = 4
        VerificaConjuntoCero = 5
        AjustaACero = 6
        SurteConjunto = 7
        SalidaConjunto = 8
        SurtidoParaDetalleIngreso = 9
        PorUsuarioTipoTransaccion = 10
        CreaConjuntoXAgrupadoContenedor = 11
        VerificaConjuntoXAgrupadoContenedor = 12
        VerificaConjuntoCeroXAgrupadoContenedor = 13
        SurteConjuntoXAgrupadoContenedor = 14
        SalidaConjuntoXAgrupadoContenedor = 15
        SeleccionaTotalDoctosSFAgrupadoDocto = 16
        SeleccionaTotalDoctosSFDetalleAgrupadoDetalle = 17
        SeleccionaTotalDoctosSFAgrupadoOrigen = 18
        SeleccionaTotalDoctosSFAgrupadoOrigenProducto = 19
        SeleccionaTotalDoctosSFAgrupadoDestino = 20
        SeleccionaTotalDoctosSFAgrupadoDestinoDistribucion = 21
        SeleccionaTotalDoctosSFAgrupadoDestinoProducto = 22
        SeleccionaTotalDoctosSFAgrupadoDestinoProductoDistribucion = 23
        SeleccionaTotalDoctosSFAgrupadoProducto = 24
        ConjuntosPorEmbarque = 25
        ContenedoresPorEmbarque = 26
        SeleccionaPrimeraTransaccion = 27
    End Enum

    ''' <summary>
    ''' Selects what is counted and how it is grouped. Any member can be passed to
    ''' CuentaPorCondicion, whose SQL comes from _CreaCuentaCondicion. In
    ''' CuentaPorCondicionPesoVolumen only the CuentaCantidad members (15 to 21) produce query text.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave = 0
        CuentaConjuntosAgrupadoDocto = 1
        CuentaConjuntosAgrupadoDetalle = 2
        CuentaConjuntosAgrupadoOrigen = 3
        CuentaConjuntosAgrupadoOrigenProducto = 4
        CuentaConjuntosAgrupadoDestino = 5
        CuentaConjuntosAgrupadoDestinoProducto = 6
        CuentaConjuntosAgrupadoProducto = 7
        CuentaContenedoresAgrupadoDocto = 8
        CuentaContenedoresAgrupadoDetalle = 9
        CuentaContenedoresAgrupadoOrigen = 10
        CuentaContenedoresAgrupadoOrigenProducto = 11
        CuentaContenedoresAgrupadoDestino = 12
        CuentaContenedoresAgrupadoDestinoProducto = 13
        CuentaContenedoresAgrupadoProducto = 14
        CuentaCantidadAgrupadoDocto = 15
        CuentaCantidadAgrupadoDetalle = 16
        CuentaCantidadAgrupadoOrigen = 17
        CuentaCantidadAgrupadoOrigenProducto = 18
        CuentaCantidadAgrupadoDestino = 19
        CuentaCantidadAgrupadoDestinoProducto = 20
        CuentaCantidadAgrupadoProducto = 21
    End Enum

    ''' <summary>
    ''' Forwarded to _CreaCuentaCondicion by the plain count path; CuentaPallet is used when the
    ''' caller omits it.
    ''' </summary>
    Public Enum TipoCuenta
        CuentaPallet = 0
        CuentaPalletEnContenedor = 1
    End Enum

    Private Enum TipoBusqueda
        IDConjunto = 0
        IDBodega = 1
        IDCompania = 2
    End Enum

    Public Enum ConsultaCantidad
        Todos = 0
        CantidadRecibida = 1
    End Enum

#End Region

#Region "{ Variables de la Clase }"
#End Region

#Region "{ Constructores }"

#End Region

#Region "{ Propiedades }"

#End Region

#Region "{ Métodos }"

    ''' <summary>
    ''' Each public method in this region forwards to the underscore-prefixed member of the same
    ''' name, passing the same arguments and returning its result.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Fixes IDConjunto as the column handed to _ComboBusqueda for this class; ddlBusqueda is
    ''' ByRef, so the helper may assign to the caller's variable.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDConjunto", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' Runs the SQL built for the chosen option and turns the first row's nRegistros into the
    ''' result; TipoCuenta only matters to _CreaCuentaCondicion.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta, Optional ByVal TipoCuenta As TipoCuenta = TipoCuenta.CuentaPallet) As Double
        Dim cadSQL As String
        Dim typTipoDB As Object
        Dim cadOuter As String

        Dim nRegistros As Integer = 0

        typTipoDB = TipoDB("strConnSQL")
        ' The outer-join text from CadenaOuter is handed to the SQL builder along with the option.
        cadOuter = CadenaOuter()

        cadSQL = _CreaCuentaCondicion(OpcionCuenta, cadOuter, TipoCuenta)

        Dim dtsCuenta As DataSet
        Dim dttCuenta As DataTable

        ' When _EsTransaccion is set, the current Comando is handed to SeleccionaDB so the count
        ' runs through the command already in use; otherwise the helper is called without it.
        If _EsTransaccion Then
            dtsCuenta = typTipoDB.SeleccionaDB(cadSQL, "HistTransConjunto", Comando)
        Else
            dtsCuenta = typTipoDB.SeleccionaDB(cadSQL, "HistTransConjunto")
        End If

        ' Only the first row is read. A NULL nRegistros becomes Nothing, which is 0 in the
        ' Integer, so an empty or null result returns 0. On failure nRegistros also stays 0, and
        ' the caller has to check _Err to tell the two apart.
        If Not typTipoDB.err Then
            dttCuenta = dtsCuenta.Tables(0)
            If dttCuenta.Rows.Count > 0 Then
                nRegistros = IIf(dttCuenta.Rows(0).IsNull("nRegistros") = True, Nothing, dttCuenta.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = typTipoDB.Err
            _ErrorStr = typTipoDB.ErrorStr
        End If

        ' dttCuenta is never assigned when the query failed, so each object is tested for Nothing
        ' before Dispose.
        If Not dtsCuenta Is Nothing Then
            dtsCuenta.Dispose()
            dtsCuenta = Nothing
        End If

        If Not dttCuenta Is Nothing Then
            dttCuenta.Dispose()
            dttCuenta = Nothing
        End If

        _CuentaPorCondicion = nRegistros
    End Function

    ''' <summary>
    ''' Builds only the SELECT list. nRegistros is the summed quantity, and Peso and Volumen
    ''' multiply each quantity by the product's unit value before summing. For example, rows of 3
    ''' and 5 units of a product with Peso 2 give nRegistros 8 and Peso 16. Columns outside the
    ''' option's grouping are returned as NULL, so most options share one column layout.
    ''' </summary>
    Private Function _CreaProyeccionCantidad(ByVal OpcionCuenta As OpcionCuenta) As String
        Select Case OpcionCuenta
            Case HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoDocto
                _CreaProyeccionCantidad += "SELECT Sum(HTC.Cantidad) as nRegistros,"
                _CreaProyeccionCantidad += " Sum(HTC.Cantidad * P.Peso) AS Peso, Sum(HTC.Cantidad * P.Volumen) AS Volumen,"
                _CreaProyeccionCantidad += " DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                _CreaProyeccionCantidad += " O.Nombre AS NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                _CreaProyeccionCantidad += " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"
            ' This list has no IDDetalleIngreso column, so its layout differs from the other
            ' options by that column.
            Case HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoDetalle
                _CreaProyeccionCantidad += "SELECT Sum(HTC.Cantidad) as nRegistros,"
                _CreaProyeccionCantidad += " Sum(HTC.Cantidad * P.Peso) AS Peso, Sum(HTC.Cantidad * P.Volumen) AS Volumen,"
                _CreaProyeccionCantidad += " DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                _CreaProyeccionCantidad += " O.Nombre AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                _CreaProyeccionCantidad += " DetI.IDProducto, P.Nombre AS NombreProducto"
            Case HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoOrigen
                _CreaProyeccionCantidad += "SELECT Sum(HTC.Cantidad) as nRegistros,"
                _CreaProyeccionCantidad += " Sum(HTC.Cantidad * P.Peso) AS Peso, Sum(HTC.Cantidad * P.Volumen) AS Volumen,"
                _CreaProyeccionCantidad += " NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, DI.IDOrigen,"
                _CreaProyeccionCantidad += " O.Nombre AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                _CreaProyeccionCantidad += " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"
            Case HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoOrigenProducto
                _CreaProyeccionCantidad += "SELECT Sum(HTC.Cantidad) as nRegistros,"
                _CreaProyeccionCantidad += " Sum(HTC.Cantidad * P.Peso) AS Peso, Sum(HTC.Cantidad * P.Volumen) AS Volumen,"
                _CreaProyeccionCantidad += " NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, DI.IDOrigen,"
                _CreaProyeccionCantidad += " O.Nombre AS NombreOrigen, NULL  AS IDDestino, NULL AS NombreDestino,"
                _CreaProyeccionCantidad += " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"
            Case HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoDestino
                _CreaProyeccionCantidad += "SELECT Sum(HTC.Cantidad) as nRegistros,"
                _CreaProyeccionCantidad += " Sum(HTC.Cantidad * P.Peso) AS Peso, Sum(HTC.Cantidad * P.Volumen) AS Volumen,"
                _CreaProyeccionCantidad += " NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                _CreaProyeccionCantidad += " NULL AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                _CreaProyeccionCantidad += " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"
            Case HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoDestinoProducto
                _CreaProyeccionCantidad += "SELECT Sum(HTC.Cantidad) as nRegistros,"
                _CreaProyeccionCantidad += " Sum(HTC.Cantidad * P.Peso) AS Peso, Sum(HTC.Cantidad * P.Volumen) AS Volumen,"
                _CreaProyeccionCantidad += " NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                _CreaProyeccionCantidad += " NULL AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                _CreaProyeccionCantidad += " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"
            Case HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoProducto
                _CreaProyeccionCantidad += "SELECT Sum(HTC.Cantidad) as nRegistros,"
                _CreaProyeccionCantidad += " Sum(HTC.Cantidad * P.Peso) AS Peso, Sum(HTC.Cantidad * P.Volumen) AS Volumen,"
                _CreaProyeccionCantidad += " NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                _CreaProyeccionCantidad += " NULL AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                _CreaProyeccionCantidad += " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"
            ' Any other option leaves the result Nothing, which adds no text when the caller
            ' appends it.
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Assembles the full weight/volume query in this order: projection, joins, filters read from
    ''' the instance's properties, then the text _CreaAgrupadoConjuntos returns for the same option.
    ''' </summary>
    Private Function _CreaCadenaCuentaCantidad(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        _CreaCadenaCuentaCantidad += _CreaProyeccionCantidad(OpcionCuenta)
        _CreaCadenaCuentaCantidad += " FROM HistTransConjunto AS HTC INNER JOIN"
        _CreaCadenaCuentaCantidad += " DetalleIngreso AS DetI ON HTC.IDDocumentoIngreso = DetI.IDDocumentoIngreso AND HTC.IDDetalleIngreso = DetI.IDDetalleIngreso INNER JOIN"
        _CreaCadenaCuentaCantidad += " DocumentoIngreso AS DI ON DetI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        ' Origen is an INNER JOIN, so documents whose origin row is missing are left out. Destino
        ' is LEFT OUTER, so documents without a destination are still summed, with a NULL
        ' NombreDestino.
        _CreaCadenaCuentaCantidad += " Origen AS O ON DI.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        _CreaCadenaCuentaCantidad += " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        _CreaCadenaCuentaCantidad += " Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto"
        ' With neither date set, the view supplies the per-detail transaction summary. If either
        ' date is set, the table-valued function is called with both dates formatted by
        ' FormateaFecha.
        If FechaInicial = Nothing And FechaFinal = Nothing Then
            If _TipoConsulta = ConsultaCantidad.Todos Then
                _CreaCadenaCuentaCantidad += " LEFT OUTER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI "
                _CreaCadenaCuentaCantidad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _CreaCadenaCuentaCantidad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                _CreaCadenaCuentaCantidad += " INNER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI "
                _CreaCadenaCuentaCantidad += " ON DetI.CantidadRecibida > 0"
                _CreaCadenaCuentaCantidad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _CreaCadenaCuentaCantidad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        Else
            If _TipoConsulta = ConsultaCantidad.Todos Then
                _CreaCadenaCuentaCantidad += " LEFT OUTER JOIN fTransDetalleIngresoAgrupadoDetalle("
                _CreaCadenaCuentaCantidad += FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
                _CreaCadenaCuentaCantidad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _CreaCadenaCuentaCantidad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                _CreaCadenaCuentaCantidad += " INNER JOIN fTransDetalleIngresoAgrupadoDetalle("
                _CreaCadenaCuentaCantidad += FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
                _CreaCadenaCuentaCantidad += " ON DetI.CantidadRecibida > 0"
                _CreaCadenaCuentaCantidad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _CreaCadenaCuentaCantidad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        End If
        ' TipoProducto and LineaVenta are inner joins, so products lacking either are excluded;
        ' division, group and family may be missing.
        _CreaCadenaCuentaCantidad += " INNER JOIN TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        _CreaCadenaCuentaCantidad += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        _CreaCadenaCuentaCantidad += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        _CreaCadenaCuentaCantidad += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        _CreaCadenaCuentaCantidad += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        ' Because the WHERE tests a TDetI column, details with no TDetI match are dropped even
        ' under the LEFT OUTER JOIN. The transaction type codes 1 and 5 are fixed in the text.
        _CreaCadenaCuentaCantidad += " WHERE TDetI.IDTipoTransaccion = 1"
        _CreaCadenaCuentaCantidad += " AND HTC.IDTipoTransaccion IN (5)"
        ' Warehouse and company are always filtered, with their values written into the SQL
        ' through ToString.
        _CreaCadenaCuentaCantidad += " AND HTC.IDBodega = " + IDBodega.ToString()
        _CreaCadenaCuentaCantidad += " AND HTC.IDCompania = " + IDCompania.ToString()
        ' Each optional filter is added only when its property differs from Nothing. Text values
        ' have single quotes doubled so each stays one SQL literal; numeric ones are written with
        ' ToString.
        If IDDocumentoIngreso <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND DI.IDDocumentoIngreso = '" + Replace(IDDocumentoIngreso, "'", "''") + "'"
        End If
        If IDDetalleIngreso <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND DetI.IDDetalleIngreso = " + IDDetalleIngreso.ToString
        End If
        If IDOrigen <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND DI.IDOrigen = '" + Replace(IDOrigen, "'", "''") + "'"
        End If
        ' The destination filter tests the history row's IDDestino, while the projection shows the
        ' document's DI.IDDestino.
        If IDDestino <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND HTC.IDDestino = '" + Replace(IDDestino, "'", "''") + "'"
        End If
        If IDProducto <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND DetI.IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        End If
        ' The dates form a half-open range on TDetI.FechaHoraMin: FechaInicial is inclusive and
        ' FechaFinal exclusive. Passing the start of one day and the start of the next therefore
        ' selects exactly that day.
        If FechaInicial <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND TDetI.FechaHoraMin >= " + FormateaFecha(FechaInicial)
        End If
        If FechaFinal <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND TDetI.FechaHoraMin < " + FormateaFecha(FechaFinal)
        End If
        ' The product classification filters apply to the joined Producto row; each is skipped
        ' while its property is Nothing.
        If IDTipoProducto <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND P.IDTipoProducto = " + IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND P.IDDivisionProducto = " + IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND P.IDGrupoProducto = " + IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND P.IDFamiliaProducto = " + IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> Nothing Then
            _CreaCadenaCuentaCantidad += " AND P.IDLineaVenta = " + IDLineaVenta.ToString
        End If

        _CreaCadenaCuentaCantidad += _CreaAgrupadoConjuntos(OpcionCuenta)
    End Function

    ''' <summary>
    ''' Routes only the seven CuentaCantidad options to the query builder. Every other option leaves
    ''' the result Nothing, so no SQL is produced for it.
    ''' </summary>
    Private Function _CreaCuentaCondicionPesoVolumen(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaCantidadAgrupadoDocto, OpcionCuenta.CuentaCantidadAgrupadoDetalle, OpcionCuenta.CuentaCantidadAgrupadoOrigen, OpcionCuenta.CuentaCantidadAgrupadoOrigenProducto, OpcionCuenta.CuentaCantidadAgrupadoDestino, OpcionCuenta.CuentaCantidadAgrupadoDestinoProducto, OpcionCuenta.CuentaCantidadAgrupadoProducto
                _CreaCuentaCondicionPesoVolumen = _CreaCadenaCuentaCantidad(OpcionCuenta, cadOuter)
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Follows the same flow as _CuentaPorCondicion, including the transaction and error handling,
    ''' but the first result row also fills _Peso and _Volumen.
    ''' </summary>
    Private Function _CuentaPorCondicionPesoVolumen(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cadSQL As String
        Dim typTipoDB As Object
        Dim cadOuter As String

        Dim nRegistros As Integer = 0

        typTipoDB = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        cadSQL = _CreaCuentaCondicionPesoVolumen(OpcionCuenta, cadOuter)

        Dim dtsCuenta As DataSet
        Dim dttCuenta As DataTable

        If _EsTransaccion Then
            dtsCuenta = typTipoDB.SeleccionaDB(cadSQL, "HistTransConjunto", Comando)
        Else
            dtsCuenta = typTipoDB.SeleccionaDB(cadSQL, "HistTransConjunto")
        End If

        If Not typTipoDB.err Then
            dttCuenta = dtsCuenta.Tables(0)
            ' Only the first row is read, so when the grouping yields several rows only the first
            ' group's totals are kept. NULL values become the default of each field's type.
            If dttCuenta.Rows.Count > 0 Then
                nRegistros = IIf(dttCuenta.Rows(0).IsNull("nRegistros") = True, Nothing, dttCuenta.Rows(0).Item("nRegistros"))
                _Peso = IIf(dttCuenta.Rows(0).IsNull("Peso") = True, Nothing, dttCuenta.Rows(0).Item("Peso"))
                _Volumen = IIf(dttCuenta.Rows(0).IsNull("Volumen") = True, Nothing, dttCuenta.Rows(0).Item("Volumen"))
            End If
        Else
            _Err = typTipoDB.Err
            _ErrorStr = typTipoDB.ErrorStr
        End If

        If Not dtsCuenta Is Nothing Then
            dtsCuenta.Dispose()
            dtsCuenta = Nothing
        End If

        If Not dttCuenta Is Nothing Then
            dttCuenta.Dispose()
            dttCuenta = Nothing
        End If

        ' The value returned is the summed quantity from the projection, not a count of rows.
        _CuentaPorCondicionPesoVolumen = nRegistros
    End Function

    ''' <summary>
    ''' Public entry for counts; the filter properties and _TipoConsulta must be set beforehand
    ''' because the builders read them directly.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta, Optional ByVal TipoCuenta As TipoCuenta = TipoCuenta.CuentaPallet) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta, TipoCuenta)
    End Function

    ''' <summary>
    ''' Returns the summed quantity and leaves the matching weight and volume totals in _Peso and
    ''' _Volumen for the caller to read afterwards.
    ''' </summary>
    Public Function CuentaPorCondicionPesoVolumen(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicionPesoVolumen = _CuentaPorCondicionPesoVolumen(OpcionCuenta)
    End Function

#End Region


End Class
