' Builds the SQL text for the incoming-document queries and runs them. _Selecciona gets a database
' object from TipoDB and asks _CreaCondicion for the SQL of the requested OpcionConsulta.
' _CreaCondicion sends each option to its own string builder. The query then runs inside the
' current transaction's command when _EsTransaccion is set, or on its own otherwise. The builders
' read their filters from instance properties such as IDBodega, IDCompania, IDDocumentoIngreso and
' IDDestino, so callers set those before calling. The error state of the database object is copied
' into _Err and _ErrorStr after every run.
Imports System.Math
Imports System.Data.SqlClient

Partial Public Class DocumentoIngreso_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Takes the projection and the joins from the two helpers, appends AND filters for each
    ''' property that is set, and adds the grouping last. Every filter starts with AND, so the
    ''' relation text must already end inside a WHERE clause. For example, IDBodega = 3 with
    ''' IDCompania = 0 adds only " AND vDIAD.IDBodega = 3".
    ''' </summary>
    Private Function _CreaCadenaSeleccionaCuentaDoctosAgrupado(OpcionConsulta As OpcionConsulta) As String
        ' Producto la consulta inicial
        Dim CadProducto, CadSQL As String
        CadProducto = _CreaProyeccionCuentaDoctosAgrupado(OpcionConsulta)
        CadProducto += _CreaRelacionCuentaDoctosAgrupado(OpcionConsulta)
        ' Para asegurar que la relación agregada sea la primera del where
        CadSQL = CadProducto
        ' Zero means no filter for the numeric keys.
        If IDBodega <> 0 Then CadSQL += " AND vDIAD.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then CadSQL += " AND vDIAD.IDCompania = " & IDCompania.ToString
        ' VB string comparison treats Nothing as "", so an empty ID is skipped just like an unset
        ' one.
        If IDDocumentoIngreso <> Nothing Then CadSQL += " AND vDIAD.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        If IDOrigen <> Nothing Then CadSQL += " AND vDIAD.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        ' For the document, origin and destination groupings, a destination matches documents
        ' whose own IDDestino is that value or that have any DistribucionIngreso row for it. The
        ' distribution grouping matches only vDIAD.IDDestino.
        Select Case OpcionConsulta
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDocto
                If IDDestino <> Nothing Then _
                    CadSQL += " AND (vDIAD.IDDestino = '" & Replace(IDDestino, "'", "''") & "' OR " & _
                                    "vDIAD.IDDocumentoIngreso IN (SELECT DISTINCT IDDocumentoIngreso FROM DistribucionIngreso WHERE IDDestino =  '" & Replace(IDDestino, "'", "''") & "'))"
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoOrigen
                If IDDestino <> Nothing Then _
                    CadSQL += " AND (vDIAD.IDDestino = '" & Replace(IDDestino, "'", "''") & "' OR " & _
                                    "vDIAD.IDDocumentoIngreso IN (SELECT DISTINCT IDDocumentoIngreso FROM DistribucionIngreso WHERE IDDestino =  '" & Replace(IDDestino, "'", "''") & "'))"
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDestino
                If IDDestino <> Nothing Then _
                    CadSQL += " AND (vDIAD.IDDestino = '" & Replace(IDDestino, "'", "''") & "' OR " & _
                                    "vDIAD.IDDocumentoIngreso IN (SELECT DISTINCT IDDocumentoIngreso FROM DistribucionIngreso WHERE IDDestino =  '" & Replace(IDDestino, "'", "''") & "'))"
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDistribucionIngreso
                If IDDestino <> Nothing Then CadSQL += " AND vDIAD.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End Select
        ' The range includes the start and excludes the end. Setting FechaFinal to the day after
        ' the last wanted day covers that whole day.
        If FechaInicial <> Nothing Then CadSQL += " AND fTDIA.FechaHoraMin >= " & FormateaFecha(FechaInicial)
        If FechaFinal <> Nothing Then CadSQL += " AND fTDIA.FechaHoraMin < " & FormateaFecha(FechaFinal)

        ' Crea la cadena del agrupado
        CadSQL += _CreaAgrupadoCuentaDoctosAgrupado(OpcionConsulta)
        Return CadSQL

    End Function
    ''' <summary>
    ''' Returns documents whose ingress configuration has AplicaModuloPatios = 'SI' and whose IDs
    ''' appear as Valor in the user's VariablesPC rows.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDeUnaListaConPatio(cadOuter As String) As String
        Dim CadSQL As String
        CadSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        CadSQL += " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        CadSQL += " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        CadSQL += " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        CadSQL += " FROM DocumentoIngreso AS DI INNER JOIN"
        CadSQL += " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        CadSQL += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        CadSQL += " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        CadSQL += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        CadSQL += " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        CadSQL += " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        ' Destino is the only outer join, so a document with no destination still appears with
        ' NombreDestino NULL. A missing row in any inner-joined catalog drops the document.
        CadSQL += " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        CadSQL += " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        ' A document's configuration is found by the combined warehouse, company and ingress-type
        ' key.
        CadSQL += " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        CadSQL += " WHERE ConfI.AplicaModuloPatios = 'SI'"
        ' For a numeric property, Nothing equals 0, so this skips a zero ID.
        If IDBodega <> Nothing Then CadSQL = CadSQL + " AND DI.IDBodega = " + IDBodega.ToString
        If IDCompania <> Nothing Then CadSQL = CadSQL + " AND DI.IDCompania = " + IDCompania.ToString
        ' Filtas los documentos de la lista del usuario
        CadSQL += " AND DI.IDDocumentoIngreso IN (SELECT Valor FROM VariablesPC"
        CadSQL = CadSQL + " WHERE IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        ' The trailing % makes NombreVariable a prefix match. Any % or _ inside the name also acts
        ' as a wildcard.
        CadSQL = CadSQL + " AND NombreVariable LIKE '" + Replace(NombreVariable, "'", "''") + "%')"

        ' The caller's order is used only when both parts are set and pass _OrdenValido. Otherwise
        ' the list is ordered by IDDocumentoIngreso.
        If CampoOrdena = Nothing OrElse TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            CadSQL += " ORDER BY IDDocumentoIngreso"
        Else
            CadSQL = CadSQL + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return CadSQL
    End Function
    ''' <summary>
    ''' Same list as the yard version, but it requires AplicaModuloCitas = 'SI' instead.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDeUnaListaConCita(cadOuter As String) As String
        Dim CadSQL As String
        CadSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        CadSQL += " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        CadSQL += " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        CadSQL += " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        CadSQL += " FROM DocumentoIngreso AS DI INNER JOIN"
        CadSQL += " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        CadSQL += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        CadSQL += " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        CadSQL += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        CadSQL += " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        CadSQL += " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        CadSQL += " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        CadSQL += " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        CadSQL += " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        CadSQL += " WHERE ConfI.AplicaModuloCitas = 'SI'"
        If IDBodega <> Nothing Then CadSQL = CadSQL + " AND DI.IDBodega = " + IDBodega.ToString
        If IDCompania <> Nothing Then CadSQL = CadSQL + " AND DI.IDCompania = " + IDCompania.ToString
        ' Filtas los documentos de la lista del usuario
        CadSQL += " AND DI.IDDocumentoIngreso IN (SELECT Valor FROM VariablesPC"
        CadSQL = CadSQL + " WHERE IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        CadSQL = CadSQL + " AND NombreVariable LIKE '" + Replace(NombreVariable, "'", "''") + "%')"
        If CampoOrdena = Nothing OrElse TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            CadSQL += " ORDER BY IDDocumentoIngreso"
        Else
            CadSQL = CadSQL + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If
        Return CadSQL
    End Function
    ''' <summary>
    ''' Both checks always run, because And does not short-circuit. The column must pass
    ''' _EsIdentificadorOrden after trimming, and the direction must be ASC or DESC in any case. For
    ''' example, " desc" passes, while "DESCENDING" fails and falls back to the default order.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Return _EsIdentificadorOrden(Trim(CampoOrdena)) And (UCase(Trim(TipoOrdena)) = "ASC" Or UCase(Trim(TipoOrdena)) = "DESC")
    End Function
    ''' <summary>
    ''' One row per received detail line of the document, from RecepcionDetIngreso joined to
    ''' DetalleIngreso on document and line.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaCargoRutaVigente() As String
        Dim CadSQL As String
        ' CadSQL starts as Nothing, and VB string concatenation treats Nothing as "", so the first
        ' += behaves like an assignment.
        CadSQL += "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDDetalleIngreso, DTI.IDProducto, P.Nombre AS NombreProducto, "
        CadSQL += " DTI.CantidadImportada, RDI.CantidadPedida, RDI.CantidadRecibida, RDI.CantidadAduana, DI.FechaInicio, DI.FechaFin, UM.IDUnidadMedida, "
        ' Weight and volume use the line's DetalleIngreso.CantidadAduana, with NULLs counted as 0.
        ' For example, Peso 2.5 with CantidadAduana 4 gives 10, while a NULL Peso gives 0.
        CadSQL += " UM.Nombre AS NombreUnidadMedida, ISNULL(P.Peso, 0) * ISNULL(DTI.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DTI.CantidadAduana, 0) " & _
                  " AS Volumen"
        CadSQL += " FROM DocumentoIngreso AS DI INNER JOIN"
        CadSQL += " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        CadSQL += " RecepcionDetIngreso AS RDI ON DI.IDDocumentoIngreso = RDI.IDDocumentoIngreso INNER JOIN"
        CadSQL += " DetalleIngreso AS DTI ON RDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND RDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
        CadSQL += " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
        CadSQL += " UnidadProducto AS UP ON P.IDUnidadProducto = UP.IDUnidadProducto INNER JOIN"
        CadSQL += " UnidadMedida AS UM ON UP.IDUnidadMedidaIngreso = UM.IDUnidadMedida"
        CadSQL += " WHERE DI.IDDocumentoIngreso = '" & IDDocumentoIngreso & "'"
        CadSQL += " ORDER BY DI.IDDocumentoIngreso, DTI.IDDetalleIngreso"
        Return CadSQL
    End Function
    ''' <summary>
    ''' Historic version of the cargo-route query. It reads HistRecepcionDetIngreso and also filters
    ''' by IDRecepcionTransporte, so it returns one transport reception of the document.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaCargoRutaHistorico() As String
        Dim CadSQL As String
        CadSQL += "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDDetalleIngreso, DTI.IDProducto, "
        CadSQL += " P.Nombre AS NombreProducto, DTI.CantidadImportada, HRDI.CantidadPedida, HRDI.CantidadRecibida, HRDI.CantidadAduana, DI.FechaInicio, DI.FechaFin, "
        CadSQL += " UM.IDUnidadMedida, UM.Nombre AS NombreUnidadMedida, ISNULL(P.Peso, 0) * ISNULL(DTI.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) " & _
                  " * ISNULL(DTI.CantidadAduana, 0) AS Volumen"
        CadSQL += " FROM DocumentoIngreso AS DI INNER JOIN"
        CadSQL += " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        CadSQL += " HistRecepcionDetIngreso AS HRDI ON DI.IDDocumentoIngreso = HRDI.IDDocumentoIngreso INNER JOIN"
        CadSQL += " DetalleIngreso AS DTI ON HRDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND HRDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
        CadSQL += " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
        CadSQL += " UnidadProducto AS UP ON P.IDUnidadProducto = UP.IDUnidadProducto INNER JOIN"
        CadSQL += " UnidadMedida AS UM ON UP.IDUnidadMedidaIngreso = UM.IDUnidadMedida"
        CadSQL += " WHERE DI.IDDocumentoIngreso = '" & IDDocumentoIngreso & "'"
        CadSQL += " AND HRDI.IDRecepcionTransporte = '" & IDRecepcionTransporte & "'"
        CadSQL += " ORDER BY DI.IDDocumentoIngreso, DTI.IDDetalleIngreso"
        Return CadSQL
    End Function
    ''' <summary>
    ''' Joins the document header to its type-21 transactions from both the historic and current
    ''' tables. Each output row carries fixed IDMotivoAjuste, IDMotivoControlCalidad and
    ''' IDTipoTransaccion values whatever the source row held.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDoctoIngresoProducto() As String
        Return "SELECT DI.IDDocumentoIngreso, DI.IDBodega, DI.IDCompania, DI.DocumentoReferencia, - 2 AS IDMotivoAjuste, NULL AS IDMotivoControlCalidad, " & _
                        " DI.FechaDocumento, DI.Observacion, DI.Nota1, DI.Nota2, TC.IDProducto, TC.IDEstadoCalidad, 9 AS IDTipoTransaccion, TC.Cantidad, TC.FechaHora" & _
                        " FROM DocumentoIngreso as DI  INNER JOIN" & _
                        " (SELECT IDDocumentoIngreso, IDProducto, IDEstadoCalidad, IDTipoTransaccion, Cantidad, FechaHora" & _
                        " FROM HistTransConjunto" & _
                        " WHERE IDDocumentoIngreso = '" & IDDocumentoIngreso & "'" & _
                        " AND IDTipoTransaccion = 21" & _
                        " UNION" & _
                        "  SELECT IDDocumentoIngreso, IDProducto, IDEstadoCalidad, IDTipoTransaccion, Cantidad, FechaHora" & _
                        " FROM TransConjunto" & _
                        " WHERE IDDocumentoIngreso = '" & IDDocumentoIngreso & "'" & _
                        " AND IDTipoTransaccion = 21) AS TC ON DI.IDDocumentoIngreso = TC.IDDocumentoIngreso" & _
                        " WHERE DI.IDDocumentoIngreso = '" & IDDocumentoIngreso & "'" & _
                        " ORDER BY DI.IDDocumentoIngreso"
    End Function
    ''' <summary>
    ''' Same shape as the product query, but for type-17 transactions, and it also carries the
    ''' supplier and manufacturer lot columns.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDoctoInventarioCiclico() As String
        Return "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, DI.IDCompania, DI.DocumentoReferencia, - 2 AS IDMotivoAjuste, NULL AS IDMotivoControlCalidad, " & _
                        " DI.FechaDocumento, DI.Observacion, DI.Nota1, DI.Nota2, TC.IDProducto, TC.IDEstadoCalidad, 9 AS IDTipoTransaccion, TC.Cantidad, TC.FechaHora, TC.LoteProveedor, " & _
                        " TC.LoteFabricante" & _
                        " FROM DocumentoIngreso AS DI INNER JOIN" & _
                        " (SELECT IDDocumentoIngreso, IDProducto, IDEstadoCalidad, IDTipoTransaccion, Cantidad, FechaHora, LoteProveedor, LoteFabricante" & _
                        " FROM HistTransConjunto" & _
                        " WHERE IDDocumentoIngreso = '" & IDDocumentoIngreso & "'" & _
                        " AND IDTipoTransaccion = 17" & _
                        " UNION" & _
                        "  SELECT IDDocumentoIngreso, IDProducto, IDEstadoCalidad, IDTipoTransaccion, Cantidad, FechaHora, LoteProveedor, LoteFabricante" & _
                        " FROM TransConjunto" & _
                        " WHERE IDDocumentoIngreso = '" & IDDocumentoIngreso & "'" & _
                        " AND IDTipoTransaccion = 17) AS TC ON DI.IDDocumentoIngreso = TC.IDDocumentoIngreso" & _
                        " WHERE  DI.IDDocumentoIngreso = '" & IDDocumentoIngreso & "'" & _
                        " ORDER BY DI.IDDocumentoIngreso"
    End Function
    ''' <summary>
    ''' Dispatches each option to its builder. The seven TotalDoctos options and the seven
    ''' TotalDoctosSF options each share one controlling builder that receives the option. The four
    ''' count options share the grouped count builder. An option not listed leaves cadSQL as
    ''' Nothing, and that is what is returned.
    ''' </summary>
    Private Function _CreaCondicion(OpcionConsulta As OpcionConsulta, cadOuter As String) As String
        Dim cadSQL As String
        Select Case OpcionConsulta
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientes
                cadSQL = _CreaCadenaSeleccionaSeleccionaPendientes(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAnden
                cadSQL = _CreaCadenaSeleccionaPendientesSinAnden(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatio
                cadSQL = _CreaCadenaSeleccionaPendientesSinAndenConModPatio(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatioSimultaneo
                cadSQL = _CreaCadenaSeleccionaPendientesSinAndenConModPatioSimultaneo(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModCita
                cadSQL = _CreaCadenaSeleccionaPendientesSinAndenConModCita(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConAnden
                cadSQL = _CreaCadenaSeleccionaPendientesConAnden(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConAndenConModCitaConModPatio
                cadSQL = _CreaCadenaSeleccionaPendientesConAndenConModCitaConModPatio(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConCita
                cadSQL = _CreaCadenaSeleccionaPendientesConCita(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso
                cadSQL = _CreaCadenaSeleccionaEstadoIngreso(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaEstadoIngresoConAnden
                cadSQL = _CreaCadenaSeleccionaEstadoIngresoConAnden(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaConAnden
                cadSQL = _CreaCadenaSeleccionaConAnden(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTipoTarea
                cadSQL = _CreaCadenaSeleccionaTipoTarea(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaAcuseReciboVigente
                cadSQL = _CreaCadenaSeleccionaAcuseReciboVigente()
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaAcuseReciboHistorico
                cadSQL = _CreaCadenaSeleccionaAcuseReciboHistorico()
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaAcuseReciboTotal
                cadSQL = _CreaCadenaSeleccionaAcuseReciboTotal()
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaAcuseReciboTrans
                cadSQL = _CreaCadenaSeleccionaAcuseReciboTrans()
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalle,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigen,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigenProducto,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestino,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoProducto
                cadSQL = _ControlaCreaCadenaTotalDoctos(OpcionConsulta, cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto
                cadSQL = _ControlaCreaCadenaTotalDoctosSF(OpcionConsulta, cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDocto,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoOrigen,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDestino,
                DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDistribucionIngreso
                cadSQL = _CreaCadenaSeleccionaCuentaDoctosAgrupado(OpcionConsulta)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaDeUnaListaConPatio
                cadSQL = _CreaCadenaSeleccionaDeUnaListaConPatio(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaDeUnaListaConCita
                cadSQL = _CreaCadenaSeleccionaDeUnaListaConCita(cadOuter)
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaCargoRutaVigente
                cadSQL = _CreaCadenaSeleccionaCargoRutaVigente()
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaCargoRutaHistorico
                cadSQL = _CreaCadenaSeleccionaCargoRutaHistorico()
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaDoctoIngresoProducto
                cadSQL = _CreaCadenaSeleccionaDoctoIngresoProducto()
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlaveInventarioCiclico
                cadSQL = _CreaCadenaSeleccionaDoctoInventarioCiclico()
        End Select
        Return cadSQL
    End Function
    ''' <summary>
    ''' Takes the option as an Integer and passes it to _CreaCondicion as an OpcionConsulta. The
    ''' result DataSet names its table DocumentoIngreso.
    ''' </summary>
    Private Function _Selecciona(OpcionConsulta As Integer) As DataSet
        Dim objDB As Object, cadOuter, cadSQL As String
        objDB = TipoDB("strConnSQL")
        ' The outer-join text is computed once here and passed down to the builders that take it.
        cadOuter = CadenaOuter()
        cadSQL += _CreaCondicion(OpcionConsulta, cadOuter)
        ' With a transaction open, Comando is passed so the read runs on the transaction's command
        ' and can see its uncommitted changes.
        If _EsTransaccion Then
            _Selecciona = objDB.SeleccionaDB(cadSQL, "DocumentoIngreso", Comando)
        Else
            _Selecciona = objDB.SeleccionaDB(cadSQL, "DocumentoIngreso")
        End If
        ' Copied after every query, so callers check Err before using the returned DataSet.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Returns the header of the single document named by IDDocumentoIngreso, with catalog names
    ''' and an empty DocumentoAlternativo column. DISTINCT collapses any duplicate rows from the
    ''' joins.
    ''' </summary>
    Private Function _SeleccionaDesgloseIngreso() As DataSet
        Dim objDB As Object, cadSQL As String
        objDB = TipoDB("strConnSQL")
        cadSQL = "SELECT Distinct  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        cadSQL += " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        cadSQL += " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        cadSQL += " '' AS DocumentoAlternativo, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"
        cadSQL += " FROM DocumentoIngreso AS DI INNER JOIN"
        cadSQL += " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        cadSQL += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        cadSQL += " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        cadSQL += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        cadSQL += " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        cadSQL += " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        cadSQL += " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        cadSQL += " Destino AS D ON DI.IDDestino = D.IDDestino"
        cadSQL += " /*, DesgloseIngresoFactura DE*/ "
        ' Quotes in the ID are doubled before it is embedded in the literal.
        cadSQL = cadSQL + " WHERE DI.IDDocumentoIngreso = '" + Replace(IDDocumentoIngreso, "'", "''") + "'"
        ' Runs on the transaction's command when one is open, as in _Selecciona.
        If _EsTransaccion Then
            _SeleccionaDesgloseIngreso = objDB.SeleccionaDB(cadSQL, "DocumentoIngreso", Comando)
        Else
            _SeleccionaDesgloseIngreso = objDB.SeleccionaDB(cadSQL, "DocumentoIngreso")
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function

End Class
