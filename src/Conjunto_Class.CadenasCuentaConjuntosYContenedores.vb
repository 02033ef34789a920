' Builds SQL text that counts Conjunto rows, either grouped by entry document, detail line,
' origin, destination or product, or for a single warehouse location. _CreaCuentaCondicion is the
' entry point: it maps an OpcionCuenta to the builder for that count and returns that builder's
' string. It does not run the query. A grouped count is assembled from three pieces: a SELECT list
' from _CreaProyeccionCuentaConjuntos, a FROM/JOIN/WHERE body filtered by the instance's
' properties, and a GROUP BY from _CreaAgrupadoCuentaConjuntos. A container count wraps that
' grouped query in a derived table named Contenedores and counts its rows with a second projection
' and grouping. Because every filter value is read from instance properties such as IDBodega,
' IDCompania and the dates, those properties must be set before a builder is called.
Imports System.Data.SqlClient

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class

#Region "Declaraciones"


#End Region

#Region "Propiedades"

#End Region

#Region "Cadenas"

    ''' <summary>
    ''' Returns the SELECT list for the grouped counts. Each Conjuntos option and its Contenedores
    ''' counterpart share one case. Every case yields the same ten columns in the same order:
    ''' nRegistros followed by nine key and name columns. Columns outside the grouping are filled
    ''' with NULL, so every grouping returns a result of the same shape. For example, AgrupadoOrigen
    ''' gives nRegistros, IDOrigen and NombreOrigen, and seven NULL columns.
    ''' </summary>
    Private Function _CreaProyeccionCuentaConjuntos(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim Cadena As String

        Select Case OpcionCuenta
            ' Document grouping keeps the document, reference, origin and destination columns, and
            ' nulls the detail and product columns.
            Case Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto, _
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDocto
                Cadena += "SELECT Count(*) as nRegistros, DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                Cadena += " O.Nombre NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto"

            ' Detail grouping is the only case that keeps all nine columns. The product name comes
            ' from the P alias, which is joined in the FROM body.
            Case Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle, _
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDetalle
                Cadena += "SELECT Count(*) as nRegistros, DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                Cadena += " O.Nombre NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                Cadena += " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen, _
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigen
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, DI.IDOrigen,"
                Cadena += " O.Nombre NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto"

            ' Origin-plus-product keeps the origin and product columns and nulls everything tied
            ' to a specific document or detail line.
            Case Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, _
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, DI.IDOrigen,"
                Cadena += " O.Nombre NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino, _
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestino
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                Cadena += " NULL NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, _
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                Cadena += " NULL NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto, _
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoProducto
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                Cadena += " NULL NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto"

        End Select

        Return Cadena

    End Function

    ''' <summary>
    ''' Builds the complete grouped count of Conjunto rows for one of the seven Conjuntos options.
    ''' The projection, the body and the GROUP BY are built separately, so the GROUP BY must list
    ''' the non-NULL columns the projection chose for the same option, because SQL Server rejects
    ''' non-aggregated columns that are not grouped. TipoCuenta decides whether pallet-level rows or
    ''' contained rows are counted.
    ''' </summary>
    Private Function _CreaCadenaCuentaConjuntos(ByVal OpcionCuenta As OpcionCuenta,
                                               ByVal cadOuter As String,
                                               ByVal TipoCuenta As TipoCuenta) As String
        Dim Cadena As String = ""

        Cadena += _CreaProyeccionCuentaConjuntos(OpcionCuenta)
        ' C, O, TP and LV are comma-listed, and the explicit JOINs that follow bind only to DI.
        ' This means the ON clauses may reference only DI, DetI, TDetI and the later join aliases.
        ' C, O, TP and LV are tied in through the WHERE clause instead, so a new condition on
        ' those aliases belongs there.
        Cadena += " FROM Conjunto C, Origen O, TipoProducto TP, LineaVenta LV, DocumentoIngreso DI "
        Cadena += " INNER JOIN DetalleIngreso AS DetI ON DetI.IDDocumentoIngreso = DI.IDDocumentoIngreso "
        ' When _TipoConsulta is 0, the transaction source is LEFT joined. Any other value makes it
        ' an INNER join that also requires DetI.CantidadRecibida > 0. The WHERE clause later
        ' requires TDetI.IDTipoTransaccion = 1, so detail rows with no matching TDetI row are not
        ' counted in either branch.
        If _TipoConsulta = 0 Then
            Cadena += " LEFT JOIN "
            ' Both dates at the Date default (midnight of the zero date, the value a Date holds
            ' when unset) select the view. If either date is set, the table function is used with
            ' both dates passed through FormateaFecha. For example, with only FechaInicial set,
            ' FechaFinal is still passed as its default value.
            If FechaInicial = #12:00:00 AM# And FechaFinal = #12:00:00 AM# Then
                Cadena += " vTransDetalleIngresoAgrupadoDetalle AS TDetI "
            Else
                Cadena += " fTransDetalleIngresoAgrupadoDetalle(" & FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
            End If
            Cadena += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso "
        Else
            Cadena += " INNER JOIN "
            If FechaInicial = #12:00:00 AM# And FechaFinal = #12:00:00 AM# Then
                Cadena += " vTransDetalleIngresoAgrupadoDetalle AS TDetI "
            Else
                Cadena += " fTransDetalleIngresoAgrupadoDetalle(" & FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
            End If
            Cadena += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso AND DetI.CantidadRecibida > 0 "
        End If
        Cadena += " LEFT JOIN Destino AS D ON DI.IDDestino = D.IDDestino "
        Cadena += " INNER JOIN Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto "
        Cadena += " LEFT JOIN DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto "
        Cadena += " LEFT JOIN GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto "
        Cadena += " LEFT JOIN FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto "

        ' These conditions join the comma-listed tables: C to the detail line by document and
        ' detail id, O to the document's origin, and TP and LV to the product.
        Cadena += " WHERE C.IDDocumentoIngreso = DetI.IDDocumentoIngreso "
        Cadena += " AND C.IDDetalleIngreso = DetI.IDDetalleIngreso "
        Cadena += " AND DI.IDOrigen = O.IDOrigen "
        Cadena += " AND TDetI.IDTipoTransaccion = 1 "
        Cadena += " AND P.IDTipoProducto = TP.IDTipoProducto "
        Cadena += " AND P.IDLineaVenta = LV.IDLineaVenta "
        ' With CuentaPallet, only rows that are their own container are counted (IDConjunto =
        ' IDContenedor). Any other TipoCuenta counts rows held inside another container. For
        ' example, a row with IDConjunto 7 and IDContenedor 7 counts as a pallet, and a row with
        ' IDConjunto 8 and IDContenedor 7 counts as contained.
        If TipoCuenta = Conjunto_Class.TipoCuenta.CuentaPallet Then
            Cadena += " AND C.IDConjunto = C.IDContenedor "
        Else
            Cadena += " AND C.IDConjunto <> C.IDContenedor "
        End If
        ' Any Conjunto that has a ConjuntoTarea row with IDTipoTarea 1 is left out, whatever its
        ' other task rows are.
        Cadena += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 1) "
        ' Each optional filter is added only when its property is not 0 or Nothing. Numbers are
        ' embedded with ToString. Strings are quoted, with each single quote doubled, so O'Rey is
        ' written as 'O''Rey'.
        If IDBodega <> 0 Then Cadena += " AND C.IDBodega = " & IDBodega.ToString() & " "
        If IDCompania <> 0 Then Cadena += " AND C.IDCompania = " & IDCompania.ToString() & " "
        ' In VB, a String compared with <> Nothing treats Nothing as an empty string, so an empty
        ' IDDocumentoIngreso also skips this filter. The same holds for IDOrigen, IDDestino and
        ' IDProducto.
        If IDDocumentoIngreso <> Nothing Then Cadena += " AND DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "' "
        If IDDetalleIngreso <> 0 Then Cadena += " AND DetI.IDDetalleIngreso = " & IDDetalleIngreso.ToString() & " "
        If IDOrigen <> Nothing Then Cadena += " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "' "
        ' The destination filter is applied to the Conjunto's own IDDestino, while the projection
        ' and grouping show the document's DI.IDDestino. The two can therefore differ.
        If IDDestino <> Nothing Then Cadena += " AND C.IDDestino = '" & Replace(IDDestino, "'", "''") & "' "
        If IDProducto <> Nothing Then Cadena += " AND DetI.IDProducto = '" & Replace(IDProducto, "'", "''") & "' "
        ' The date range is half-open: FechaHoraMin >= start and < end. A start at midnight of day
        ' D and an end at midnight of D+1 cover exactly day D. An unset Date compares equal to
        ' Nothing, so each bound is dropped on its own.
        If FechaInicial <> Nothing Then Cadena += " AND TDetI.FechaHoraMin >= " & FormateaFecha(FechaInicial) & " "
        If FechaFinal <> Nothing Then Cadena += " AND TDetI.FechaHoraMin < " & FormateaFecha(FechaFinal) & " "
        ' For numeric properties, Nothing means 0, so a value of 0 disables each of these product
        ' filters.
        If IDTipoProducto <> Nothing Then Cadena += " AND P.IDTipoProducto = " & IDTipoProducto.ToString() & " "
        If IDDivisionProducto <> Nothing Then Cadena += " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString() & " "
        If IDGrupoProducto <> Nothing Then Cadena += " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString() & " "
        If IDFamiliaProducto <> Nothing Then Cadena += " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString() & " "
        If IDLineaVenta <> Nothing Then Cadena += " AND P.IDLineaVenta = " & IDLineaVenta.ToString() & " "

        ' The grouping is appended after the WHERE clause and is chosen by the same OpcionCuenta
        ' that chose the projection.
        Cadena += _CreaAgrupadoCuentaConjuntos(OpcionCuenta)

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns the GROUP BY for the outer query of a container count. It uses bare column names
    ''' because it groups the derived table's output columns, not the base tables. Each case lists
    ''' exactly the non-NULL columns of the matching _CreaProyeccionCuentaContenedores case, so a
    ''' change to one must be mirrored in the other. Only the seven Contenedores options have cases.
    ''' </summary>
    Private Function _CreaAgrupadoCuentaContenedores(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim Cadena As String

        Select Case OpcionCuenta
            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDocto
                Cadena += " GROUP BY IDDocumentoIngreso, DocumentoReferencia, IDOrigen, NombreOrigen, IDDestino, NombreDestino"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDetalle
                Cadena += " GROUP BY IDDocumentoIngreso, DocumentoReferencia, IDOrigen, NombreOrigen, IDDestino, NombreDestino,"
                Cadena += " IDDetalleIngreso, IDProducto, NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigen
                Cadena += " GROUP BY IDOrigen, NombreOrigen"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto
                Cadena += " GROUP BY IDOrigen, NombreOrigen, IDProducto, NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestino
                Cadena += " GROUP BY IDDestino, NombreDestino"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto
                Cadena += " GROUP BY IDDestino, NombreDestino, IDProducto, NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoProducto
                Cadena += " GROUP BY IDProducto, NombreProducto"

        End Select

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns the outer SELECT list for a container count. It has the same ten-column shape as the
    ''' grouped projection, but reads the inner query's columns by their output names. Here Count(*)
    ''' counts rows of the inner result, and the inner nRegistros is not reused. For example, if the
    ''' inner query returns three rows for one origin, that origin's nRegistros is 3.
    ''' </summary>
    Private Function _CreaProyeccionCuentaContenedores(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim Cadena As String

        Select Case OpcionCuenta
            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDocto
                Cadena += "SELECT Count(*) as nRegistros, IDDocumentoIngreso, DocumentoReferencia, IDOrigen,"
                Cadena += " NombreOrigen, IDDestino, NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDetalle
                Cadena += "SELECT Count(*) as nRegistros, IDDocumentoIngreso, DocumentoReferencia, IDOrigen,"
                Cadena += " NombreOrigen, IDDestino, NombreDestino,"
                Cadena += " IDDetalleIngreso, IDProducto, NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigen
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, IDOrigen,"
                Cadena += " NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, IDOrigen,"
                Cadena += " NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, IDProducto, NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestino
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                Cadena += " NULL NombreOrigen, IDDestino, NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                Cadena += " NULL NombreOrigen, IDDestino, NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, IDProducto, NombreProducto"

            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoProducto
                Cadena += "SELECT Count(*) as nRegistros, NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                Cadena += " NULL NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                Cadena += " NULL IDDetalleIngreso, IDProducto, NombreProducto"

        End Select

        Return Cadena

    End Function

    ''' <summary>
    ''' Builds a container count in two levels. The inner level is the same grouped query that
    ''' _CreaCadenaCuentaConjuntos builds, fixed to contained rows. The outer level counts the inner
    ''' rows again under a coarser grouping. The join and filter code repeats
    ''' _CreaCadenaCuentaConjuntos line for line, so filter changes must be made in both places.
    ''' </summary>
    Private Function _CreaCadenaCuentaContenedores(ByVal OpcionCuenta As OpcionCuenta,
                                                  ByVal cadOuter As String) As String
        Dim Cadena As String = ""

        Cadena += _CreaProyeccionCuentaContenedores(OpcionCuenta)
        ' The inner query must keep the ten-column projection, because the outer projection and
        ' grouping refer to those output names.
        Cadena += " FROM ("
        Cadena += _CreaProyeccionCuentaConjuntos(OpcionCuenta)
        Cadena += " FROM Conjunto C, Origen O, TipoProducto TP, LineaVenta LV, DocumentoIngreso DI "
        Cadena += " INNER JOIN DetalleIngreso AS DetI ON DetI.IDDocumentoIngreso = DI.IDDocumentoIngreso "
        If _TipoConsulta = 0 Then
            Cadena += " LEFT JOIN "
            If FechaInicial = #12:00:00 AM# And FechaFinal = #12:00:00 AM# Then
                Cadena += " vTransDetalleIngresoAgrupadoDetalle AS TDetI "
            Else
                Cadena += " fTransDetalleIngresoAgrupadoDetalle(" & FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
            End If
            Cadena += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso "
        Else
            Cadena += " INNER JOIN "
            If FechaInicial = #12:00:00 AM# And FechaFinal = #12:00:00 AM# Then
                Cadena += " vTransDetalleIngresoAgrupadoDetalle AS TDetI "
            Else
                Cadena += " fTransDetalleIngresoAgrupadoDetalle(" & FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
            End If
            ' The ON conditions are written in a different order from _CreaCadenaCuentaConjuntos
            ' but express the same join.
            Cadena += " ON DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND DetI.CantidadRecibida > 0 "
        End If
        Cadena += " LEFT JOIN Destino AS D ON DI.IDDestino = D.IDDestino "
        Cadena += " INNER JOIN Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto "
        Cadena += " LEFT JOIN DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto "
        Cadena += " LEFT JOIN GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto "
        Cadena += " LEFT JOIN FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto "

        Cadena += " WHERE C.IDDocumentoIngreso = DetI.IDDocumentoIngreso "
        Cadena += " AND C.IDDetalleIngreso = DetI.IDDetalleIngreso "
        Cadena += " AND DI.IDOrigen = O.IDOrigen "
        Cadena += " AND TDetI.IDTipoTransaccion = 1 "
        Cadena += " AND P.IDTipoProducto = TP.IDTipoProducto "
        Cadena += " AND P.IDLineaVenta = LV.IDLineaVenta "
        ' There is no TipoCuenta here. The inner query always takes contained rows, because only
        ' those carry a separate IDContenedor to count.
        Cadena += " AND C.IDConjunto <> C.IDContenedor "
        Cadena += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 1) "
        If IDBodega <> 0 Then Cadena += " AND C.IDBodega = " & IDBodega.ToString() & " "
        If IDCompania <> 0 Then Cadena += " AND C.IDCompania = " & IDCompania.ToString() & " "
        If IDDocumentoIngreso <> Nothing Then Cadena += " AND DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "' "
        If IDDetalleIngreso <> 0 Then Cadena += " AND DetI.IDDetalleIngreso = " & IDDetalleIngreso.ToString() & " "
        If IDOrigen <> Nothing Then Cadena += " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "' "
        If IDDestino <> Nothing Then Cadena += " AND C.IDDestino = '" & Replace(IDDestino, "'", "''") & "' "
        If IDProducto <> Nothing Then Cadena += " AND DetI.IDProducto = '" & Replace(IDProducto, "'", "''") & "' "
        If FechaInicial <> Nothing Then Cadena += " AND TDetI.FechaHoraMin >= " & FormateaFecha(FechaInicial) & " "
        If FechaFinal <> Nothing Then Cadena += " AND TDetI.FechaHoraMin < " & FormateaFecha(FechaFinal) & " "
        If IDTipoProducto <> Nothing Then Cadena += " AND P.IDTipoProducto = " & IDTipoProducto.ToString() & " "
        If IDDivisionProducto <> Nothing Then Cadena += " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString() & " "
        If IDGrupoProducto <> Nothing Then Cadena += " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString() & " "
        If IDFamiliaProducto <> Nothing Then Cadena += " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString() & " "
        If IDLineaVenta <> Nothing Then Cadena += " AND P.IDLineaVenta = " & IDLineaVenta.ToString() & " "

        ' The inner grouping is chosen by the same Contenedores option, so
        ' _CreaAgrupadoCuentaConjuntos must produce a valid GROUP BY for these options as well.
        Cadena += _CreaAgrupadoCuentaConjuntos(OpcionCuenta)

        ' SQL Server requires an alias for a derived table in FROM. Contenedores is that alias.
        Cadena += ") AS Contenedores"

        ' The outer GROUP BY comes last, after the derived table is closed.
        Cadena += _CreaAgrupadoCuentaContenedores(OpcionCuenta)

        Return Cadena

    End Function

    ''' <summary>
    ''' Counts pallet-level rows (IDConjunto = IDContenedor) at one location of one warehouse.
    ''' Unlike the grouped builders, IDBodega and IDUbicacion are always written into the SQL, so a
    ''' value of 0 produces IDBodega = 0 rather than dropping the filter. Conjuntos with a task of
    ''' any listed type are excluded.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacionConjuntos() As String
        Dim Cadena As String

        Cadena = "SELECT Count(*) AS nRegistros"
        Cadena += " FROM Conjunto"
        Cadena += " WHERE IDBodega = " & IDBodega.ToString()
        Cadena += " AND IDUbicacion = " & IDUbicacion.ToString()
        Cadena += " AND IDConjunto = IDContenedor"
        Cadena += " AND IDConjunto NOT IN (SELECT IDConjunto "
        Cadena += " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6,8,9))"

        Return Cadena

    End Function

    ''' <summary>
    ''' Counts pallet-level rows that are arriving at the location: those with a task of type 3, 4
    ''' or 6 whose IDUbicacionFinal is this location. These three types are also in the exclusion
    ''' list of the at-location count, so a pallet with such a task is counted as arriving at its
    ''' final location and not as present anywhere.
    ''' </summary>
    Private Function _CuentaPorUbicacionConjuntosPorLlegar() As String
        Dim Cadena As String

        Cadena = "SELECT COUNT(*) AS nRegistros"
        Cadena += " FROM Conjunto"
        Cadena += " WHERE IDConjunto = IDContenedor"
        Cadena += " AND IDConjunto IN (SELECT IDConjunto "
        Cadena += " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6)"
        ' The warehouse and final-location conditions sit inside the subquery, so they restrict
        ' which tasks qualify rather than filtering Conjunto columns directly.
        Cadena += " AND IDBodega = " & IDBodega.ToString()
        Cadena += " AND IDUbicacionFinal = " & IDUbicacion.ToString() & ")"

        Return Cadena

    End Function

    ''' <summary>
    ''' Counts distinct containers among contained rows at the location, not the rows themselves.
    ''' For example, five rows with IDContenedor values 10, 10, 10, 11 and 11 give nRegistros 2.
    ''' </summary>
    Private Function _CuentaPorUbicacionContenedores() As String
        Dim Cadena As String

        Cadena = "SELECT Count(Distinct IDContenedor) AS nRegistros"
        Cadena += " FROM Conjunto"
        Cadena += " WHERE IDBodega = " & IDBodega.ToString()
        Cadena += " AND IDUbicacion = " & IDUbicacion.ToString()
        Cadena += " AND IDConjunto <> IDContenedor"
        Cadena += " AND IDConjunto NOT IN (SELECT IDConjunto "
        Cadena += " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6,8,9))"

        Return Cadena

    End Function

    ''' <summary>
    ''' This is the arriving-container counterpart to _CuentaPorUbicacionContenedores. It applies
    ''' the same task-type and final-location subquery as the pallet version, and counts distinct
    ''' IDContenedor values.
    ''' </summary>
    Private Function _CuentaPorUbicacionContenedorPorLlegar() As String
        Dim Cadena As String

        Cadena = "SELECT COUNT(DISTINCT IDContenedor) AS nRegistros"
        Cadena += " FROM Conjunto"
        Cadena += " WHERE IDConjunto <> IDContenedor"
        Cadena += " AND IDConjunto IN (SELECT IDConjunto "
        Cadena += " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6)"
        Cadena += " AND IDBodega = " & IDBodega.ToString()
        Cadena += " AND IDUbicacionFinal = " & IDUbicacion.ToString() & ")"

        Return Cadena

    End Function

    ''' <summary>
    ''' Maps an OpcionCuenta to the builder that writes its SQL. cadOuter and TipoCuenta are passed
    ''' on only to the grouped builders. TipoCuenta defaults to CuentaPallet and reaches only the
    ''' Conjuntos branch. Every other branch calls a builder that takes no arguments from here.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta,
                                          ByVal cadOuter As String,
                                          Optional ByVal TipoCuenta As TipoCuenta = Conjunto_Class.TipoCuenta.CuentaPallet) As String
        Dim Cadena As String

        Select Case OpcionCuenta
            Case Conjunto_Class.OpcionCuenta.ObtieneCapacidadOcupada
                Cadena = _ObtieneCapacidadOcupada()

            Case Conjunto_Class.OpcionCuenta.CuentaPorLlave
                Cadena = _CreaCadenaCuentaPorLlave()

            Case Conjunto_Class.OpcionCuenta.CuentaPorUbicacion
                Cadena = _CreaCadenaCuentaPorUbicacion()

            Case Conjunto_Class.OpcionCuenta.CadenaCuentaXUbicVolumenReal
                Cadena = _CreaCadenaCuentaXUbicVolumenReal()

            Case Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedor
                Cadena = _CreaCadenaCuentaPorUbicacionContenedor()

            Case Conjunto_Class.OpcionCuenta.CuentaPorUbicacionProducto
                Cadena = _CreaCadenaCuentaPorUbicacionProducto()

            Case Conjunto_Class.OpcionCuenta.CuentaTipoTareaDoctoIngreso
                Cadena = _CreaCadenaCuentaTipoTareaDoctoIngreso()

            Case Conjunto_Class.OpcionCuenta.CuentaTipoTareaDetIngreso
                Cadena = _CreaCadenaCuentaTipoTareaDetIngreso()

            Case Conjunto_Class.OpcionCuenta.CuentaTipoTarea
                Cadena = _CreaCadenaCuentaTipoTarea()

            Case Conjunto_Class.OpcionCuenta.CuentaPorUbicacionPosicion
                Cadena = _CreaCadenaCuentaPorUbicacionPosicion()

            Case Conjunto_Class.OpcionCuenta.CuentaPorBodega
                Cadena = _CreaCadenaCuentaPorBodega()

            Case Conjunto_Class.OpcionCuenta.CuentaPorContenedor
                Cadena = _CreaCadenaCuentaPorContenedor()

            Case Conjunto_Class.OpcionCuenta.CuentaPorEtiquetaMaestra
                Cadena = _CreaCadenaCuentaPorEtiquetaMaestra()

            Case Conjunto_Class.OpcionCuenta.MaximaPosicion
                Cadena = _CreaCadenaMaximaPosicion()

            Case Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntos
                Cadena = _CreaCadenaCuentaXUbicProdConjuntos()

            Case Conjunto_Class.OpcionCuenta.CuentaXUbicProdCantidad
                Cadena = _CreaCadenaCuentaXUbicProdCantidad()

            Case Conjunto_Class.OpcionCuenta.CuentaXUbicProdCantidadReal
                Cadena = _CreaCadenaCuentaXUbicProdCantidadReal()

            Case Conjunto_Class.OpcionCuenta.CuentaXUbicCantidadReal
                Cadena = _CreaCadenaCuentaXUbicCantidadReal()

            Case Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntosPorLlegar
                Cadena = _CreaCadenaCuentaXUbicProdConjuntosPorLlegar()

            Case Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajas
                Cadena = _CreaCadenaCuentaXUbicacionProdCajas()

            Case Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajasPorLlegar
                Cadena = _CreaCadenaCuentaXUbicacionProdCajasPorLlegar()

            Case Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzas
                Cadena = _CreaCadenaCuentaXUbicacionProdPzas()

            Case Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzasPorLlegar
                Cadena = _CreaCadenaCuentaXUbicacionProdPzasPorLlegar()

            Case Conjunto_Class.OpcionCuenta.EnUbicacionPendienteTarea
                Cadena = _CreaCadenaCuentaEnUbicacionPendienteTarea()

            Case Conjunto_Class.OpcionCuenta.CuentaDocumentoIngreso
                Cadena = _CreaCadenaCuentaDocumentoIngreso()

            Case Conjunto_Class.OpcionCuenta.CuentaDetalleIngreso
                Cadena = _CreaCadenaCuentaDetalleIngreso()

            ' All seven Conjuntos groupings share one builder, and the option itself selects the
            ' projection and grouping. TipoCuenta picks pallet-level or contained rows.
            Case Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto,
                 Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle,
                 Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen,
                 Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto,
                 Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino,
                 Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto,
                 Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto
                Cadena = _CreaCadenaCuentaConjuntos(OpcionCuenta, cadOuter, TipoCuenta)

            ' Container groupings ignore TipoCuenta, because their inner query is fixed to
            ' contained rows.
            Case Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDocto,
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDetalle,
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigen,
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto,
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestino,
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto,
                 Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoProducto
                Cadena = _CreaCadenaCuentaContenedores(OpcionCuenta, cadOuter)

            ' These four location counts form two pairs, present and arriving, for pallets and for
            ' containers. Their task-type lists keep a Conjunto with a type 3, 4 or 6 task out of
            ' the present count, so it is counted only as arriving.
            Case Conjunto_Class.OpcionCuenta.CuentaPorUbicacionConjuntos
                Cadena = _CreaCadenaCuentaPorUbicacionConjuntos()

            Case Conjunto_Class.OpcionCuenta.CuentaPorUbicacionConjuntosPorLlegar
                Cadena = _CuentaPorUbicacionConjuntosPorLlegar()

            Case Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedores
                Cadena = _CuentaPorUbicacionContenedores()

            Case Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedorPorLlegar
                Cadena = _CuentaPorUbicacionContenedorPorLlegar()

            Case Conjunto_Class.OpcionCuenta.SumaCantidadPorTipoTarea
                Cadena = _CreaCadenaSumaCantidadPorTipoTarea()

            Case Conjunto_Class.OpcionCuenta.SumaDistintosConjuntoPorTipoTarea
                Cadena = _CreaCadenaSumaDistintosConjuntoPorTipoTarea()

        End Select

        Return Cadena

    End Function

#End Region

End Class
