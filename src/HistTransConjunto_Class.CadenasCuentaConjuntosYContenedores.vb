' Builds the SQL text for grouped counts over HistTransConjunto rows, joined to intake documents,
' their detail lines, origin, destination and product catalog tables. _CreaCuentaCondicion picks a
' builder from the OpcionCuenta value. Set counts come from one grouped SELECT. Container counts
' wrap that same SELECT, grouped further by container, inside an outer query that counts its rows.
' Projection and GROUP BY helpers must stay in step, and every projection returns the same ten
' columns, using NULL placeholders, so callers read one result shape. Filters come from the
' inherited properties (warehouse, company, document, product, dates and others), and each is
' added only when it is set.
Imports System.Data.SqlClient

Partial Public Class HistTransConjunto_Class
    Inherits ConjuntoGenerica_Class

#Region "Declaración de Campos"
#End Region '======================================


#Region "Métodos privados de Cadenas SQL"
    ''' <summary>
    ''' Returns the GROUP BY clause for the inner query, and each set-count option shares its clause
    ''' with the matching quantity option. Container options add HTC.IDContenedor as the first key,
    ''' so each container yields its own row per group, which the outer query in
    ''' _CreaCadenaCuentaContenedores then counts. The columns listed here must cover the
    ''' non-aggregated columns chosen by _CreaProyeccionConjuntos for the same option, or SQL Server
    ''' rejects the statement. An option not listed leaves cad as Nothing, so no grouping is
    ''' appended.
    ''' </summary>
    Private Function _CreaAgrupadoConjuntos(ByVal OpcionCuenta As OpcionCuenta) As String
        ' Starts as Nothing, and VB string concatenation treats Nothing as empty, so the first +=
        ' yields just the appended text.
        Dim cad As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaConjuntosAgrupadoDocto, OpcionCuenta.CuentaCantidadAgrupadoDocto
                ' Document level: reference, origin and destination names are listed because they
                ' appear in the SELECT, even though they follow from the document key.
                cad += " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoDetalle, OpcionCuenta.CuentaCantidadAgrupadoDetalle
                cad += " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre,"
                ' Detail level extends the document keys with the line and its product, giving one
                ' group per document line.
                cad += " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoOrigen, OpcionCuenta.CuentaCantidadAgrupadoOrigen
                cad += " GROUP BY DI.IDOrigen, O.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, OpcionCuenta.CuentaCantidadAgrupadoOrigenProducto
                cad += " GROUP BY DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoDestino, OpcionCuenta.CuentaCantidadAgrupadoDestino
                cad += " GROUP BY DI.IDDestino, D.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, OpcionCuenta.CuentaCantidadAgrupadoDestinoProducto
                cad += " GROUP BY DI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoProducto, OpcionCuenta.CuentaCantidadAgrupadoProducto
                cad += " GROUP BY DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDocto
                ' For example, if document X has sets in container A (three sets) and container B
                ' (two sets), this grouping gives two rows for X, with counts 3 and 2.
                cad += " GROUP BY HTC.IDContenedor, DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDetalle
                cad += " GROUP BY HTC.IDContenedor, DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre,"
                cad += " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoOrigen
                cad += " GROUP BY HTC.IDContenedor, DI.IDOrigen, O.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto
                cad += " GROUP BY HTC.IDContenedor, DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDestino
                cad += " GROUP BY HTC.IDContenedor, DI.IDDestino, D.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto
                cad += " GROUP BY HTC.IDContenedor, DI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoProducto
                cad += " GROUP BY HTC.IDContenedor, DetI.IDProducto, P.Nombre"
        End Select
        Return cad
    End Function

    ''' <summary>
    ''' Returns the SELECT list for the inner query. Set and container options share a case because
    ''' the container variant's extra IDContenedor key is only grouped, not selected. Each case
    ''' yields Count(*) as nRegistros followed by the same nine columns in the same order, and fills
    ''' levels that are not grouped with NULL, so the column set never changes between options.
    ''' Unlisted options return Nothing.
    ''' </summary>
    Private Function _CreaProyeccionConjuntos(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim cad As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaConjuntosAgrupadoDocto, OpcionCuenta.CuentaContenedoresAgrupadoDocto
                cad += "SELECT Count(*) as nRegistros, DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                ' At document level, detail and product columns are NULL because they are not in
                ' the GROUP BY and would otherwise make the query invalid.
                cad += " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionCuenta.CuentaConjuntosAgrupadoDetalle, OpcionCuenta.CuentaContenedoresAgrupadoDetalle
                cad += "SELECT Count(*) as nRegistros, DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                cad += " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"

            Case OpcionCuenta.CuentaConjuntosAgrupadoOrigen, OpcionCuenta.CuentaContenedoresAgrupadoOrigen
                ' Aggregates over origin only, so document and destination columns are emitted as
                ' NULL placeholders.
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"

            Case OpcionCuenta.CuentaConjuntosAgrupadoDestino, OpcionCuenta.CuentaContenedoresAgrupadoDestino
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                cad += " NULL AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                cad += " NULL AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"

            Case OpcionCuenta.CuentaConjuntosAgrupadoProducto, OpcionCuenta.CuentaContenedoresAgrupadoProducto
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                cad += " NULL AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"

        End Select
        ' The caller appends " FROM" directly after this text, so each case must end without a
        ' trailing comma.
        Return cad
    End Function

    ''' <summary>
    ''' Produces the complete set-count query: projection, fixed join chain, a date-dependent join
    ''' to the per-line transaction data, WHERE filters, then the GROUP BY for OpcionCuenta.
    ''' TipoCuenta chooses between sets that are their own container and sets held in another
    ''' container. The order of the appended parts matters, because joins must come before WHERE and
    ''' GROUP BY must come last.
    ''' </summary>
    Private Function _CreaCadenaCuentaConjuntos(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String, ByVal TipoCuenta As TipoCuenta) As String
        Dim cad As String

        cad = _CreaProyeccionConjuntos(OpcionCuenta)
        cad += " FROM HistTransConjunto AS HTC INNER JOIN"
        cad += " DetalleIngreso AS DetI ON HTC.IDDocumentoIngreso = DetI.IDDocumentoIngreso AND HTC.IDDetalleIngreso = DetI.IDDetalleIngreso INNER JOIN"
        cad += " DocumentoIngreso AS DI ON DetI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        ' Destination uses LEFT OUTER JOIN, so documents without a matching destination still
        ' count and get NULL destination columns. Origin and product are inner joins, so rows
        ' lacking them drop out.
        cad += " Origen AS O ON DI.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        cad += " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        cad += " Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto"
        ' With no dates set, the view vTransDetalleIngresoAgrupadoDetalle is joined. If either
        ' date is set, the function fTransDetalleIngresoAgrupadoDetalle is called with both
        ' formatted dates as arguments, and the same dates are checked again in the WHERE below.
        If Me.FechaInicial = Nothing And Me.FechaFinal = Nothing Then
            ' A _TipoConsulta of 0 uses a LEFT OUTER JOIN. Any other value uses an INNER JOIN that
            ' also requires DetI.CantidadRecibida > 0, which keeps only lines with a received
            ' quantity.
            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN vTransDetalleIngresoAgrupadoDetalle as TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                cad += " INNER JOIN vTransDetalleIngresoAgrupadoDetalle as TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        Else
            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN fTransDetalleIngresoAgrupadoDetalle("
                cad += FormateaFecha(Me.FechaInicial) + "," + FormateaFecha(Me.FechaFinal) + ") as TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                cad += " INNER JOIN fTransDetalleIngresoAgrupadoDetalle("
                cad += FormateaFecha(Me.FechaInicial) + "," + FormateaFecha(Me.FechaFinal) + ") as TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        End If
        ' TipoProducto and LineaVenta are inner joins, so products without them are excluded,
        ' while division, group and family are optional outer joins. None of these tables feed the
        ' projection, and the product filters below read the P columns directly.
        cad += " INNER JOIN TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cad += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cad += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cad += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cad += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        ' TDetI.IDTipoTransaccion and HTC.IDTipoTransaccion are restricted to fixed codes, and
        ' changing either one changes which transactions every count covers.
        cad += " WHERE TDetI.IDTipoTransaccion = 1"
        ' A TipoCuenta of 0 keeps rows where the set is its own container. Any other value keeps
        ' sets recorded inside a different container.
        If TipoCuenta = 0 Then
            cad += " AND HTC.IDConjunto = HTC.IDContenedor"
        Else
            cad += " AND HTC.IDConjunto <> HTC.IDContenedor"
        End If
        cad += " AND HTC.IDTipoTransaccion IN (5)"
        ' Each optional filter is appended only when its property differs from the type's default
        ' (0 or Nothing), so an unset property widens the count instead of matching empty values.
        If IDBodega <> 0 Then cad += " AND HTC.IDBodega = " + CStr(IDBodega)
        If IDCompania <> 0 Then cad += " AND HTC.IDCompania = " + CStr(IDCompania)
        ' Text keys are wrapped in quotes with embedded single quotes doubled, so a value such as
        ' A'B stays inside one literal. Numeric keys are inserted through CStr without quotes.
        If IDDocumentoIngreso <> Nothing Then cad += " AND DI.IDDocumentoIngreso = '" + Replace(CStr(IDDocumentoIngreso), "'", "''") + "'"
        If IDDetalleIngreso <> Nothing Then cad += " AND DetI.IDDetalleIngreso = " + CStr(IDDetalleIngreso)
        If IDOrigen <> Nothing Then cad += " AND DI.IDOrigen = '" + Replace(CStr(IDOrigen), "'", "''") + "'"
        If IDDestino <> Nothing Then cad += " AND HTC.IDDestino = '" + Replace(CStr(IDDestino), "'", "''") + "'"
        If IDProducto <> Nothing Then cad += " AND DetI.IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        ' The date window is half-open: FechaHoraMin must be >= FechaInicial and < FechaFinal, so
        ' a row stamped exactly at FechaFinal is excluded.
        If FechaInicial <> Nothing Then cad += " AND TDetI.FechaHoraMin >= " + FormateaFecha(FechaInicial)
        If FechaFinal <> Nothing Then cad += " AND TDetI.FechaHoraMin < " + FormateaFecha(FechaFinal)
        If IDTipoProducto <> Nothing Then cad += " AND P.IDTipoProducto = " + CStr(IDTipoProducto)
        If IDDivisionProducto <> Nothing Then cad += " AND P.IDDivisionProducto = " + CStr(IDDivisionProducto)
        If IDGrupoProducto <> Nothing Then cad += " AND P.IDGrupoProducto = " + CStr(IDGrupoProducto)
        If IDFamiliaProducto <> Nothing Then cad += " AND P.IDFamiliaProducto = " + CStr(IDFamiliaProducto)
        If IDLineaVenta <> Nothing Then cad += " AND P.IDLineaVenta = " + CStr(IDLineaVenta)
        ' GROUP BY is appended last, after every WHERE condition.
        cad += _CreaAgrupadoConjuntos(OpcionCuenta)

        Return cad
    End Function

    ''' <summary>
    ''' Returns the GROUP BY for the outer container query. It uses the unprefixed column aliases
    ''' produced by the inner projection (NombreOrigen, NombreDestino, NombreProducto), because the
    ''' outer query sees only the derived table's columns, not the DI, O, D or P aliases. Only
    ''' container options are handled, and anything else returns Nothing.
    ''' </summary>
    Private Function _CreaAgrupadoCuentaContenedores(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim cad As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaContenedoresAgrupadoDocto
                cad += " GROUP BY IDDocumentoIngreso, DocumentoReferencia, IDOrigen, NombreOrigen, IDDestino, NombreDestino"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDetalle
                cad += " GROUP BY IDDocumentoIngreso, DocumentoReferencia, IDOrigen, NombreOrigen, IDDestino, NombreDestino,"
                cad += " IDDetalleIngreso, IDProducto, NombreProducto"

            Case OpcionCuenta.CuentaContenedoresAgrupadoOrigen
                cad += " GROUP BY IDOrigen, NombreOrigen"

            Case OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto
                cad += " GROUP BY IDOrigen, NombreOrigen, IDProducto, NombreProducto"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDestino
                cad += " GROUP BY IDDestino, NombreDestino"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto
                cad += " GROUP BY IDDestino, NombreDestino, IDProducto, NombreProducto"

            Case OpcionCuenta.CuentaContenedoresAgrupadoProducto
                cad += " GROUP BY IDProducto, NombreProducto"
        End Select
        Return cad
    End Function

    ''' <summary>
    ''' Returns the outer SELECT list for container counts, reading the derived table's aliases and
    ''' keeping the same ten-column shape as _CreaProyeccionConjuntos. Here Count(*) counts inner
    ''' rows, one per container per group, so nRegistros becomes the number of containers rather
    ''' than sets. The inner nRegistros is not carried out.
    ''' </summary>
    Private Function _CreaProyeccionCuentaContenedores(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim cad As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaContenedoresAgrupadoDocto
                cad += "SELECT Count(*) as nRegistros, IDDocumentoIngreso, DocumentoReferencia, IDOrigen,"
                cad += " NombreOrigen, IDDestino, NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDetalle
                cad += "SELECT Count(*) as nRegistros, IDDocumentoIngreso, DocumentoReferencia, IDOrigen,"
                cad += " NombreOrigen, IDDestino, NombreDestino,"
                cad += " IDDetalleIngreso, IDProducto, NombreProducto"

            Case OpcionCuenta.CuentaContenedoresAgrupadoOrigen
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, IDOrigen,"
                cad += " NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, IDOrigen,"
                cad += " NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, IDProducto, NombreProducto"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDestino
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                cad += " NULL AS NombreOrigen, IDDestino, NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                cad += " NULL AS NombreOrigen, IDDestino, NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, IDProducto, NombreProducto"

            Case OpcionCuenta.CuentaContenedoresAgrupadoProducto
                cad += "SELECT Count(*) as nRegistros, NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                cad += " NULL AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                cad += " NULL AS IDDetalleIngreso, IDProducto,NombreProducto"

        End Select
        Return cad
    End Function

    ''' <summary>
    ''' Builds the container count as a nested query: the inner part repeats the set-count query
    ''' with container-level grouping, and the outer part regroups its rows by the same keys. For
    ''' example, container A with three sets and container B with two sets in one document give
    ''' inner rows counting 3 and 2, and the outer Count(*) returns 2 for that document.
    ''' </summary>
    Private Function _CreaCadenaCuentaContenedores(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim cad As String
        cad = _CreaProyeccionCuentaContenedores(OpcionCuenta)
        ' The inner query opens here and is closed with an alias after its GROUP BY, because SQL
        ' Server requires a derived table to have an alias.
        cad += " FROM ("
        cad += _CreaProyeccionConjuntos(OpcionCuenta)
        cad += " FROM HistTransConjunto AS HTC INNER JOIN"
        cad += " DetalleIngreso AS DetI ON HTC.IDDocumentoIngreso = DetI.IDDocumentoIngreso AND HTC.IDDetalleIngreso = DetI.IDDetalleIngreso INNER JOIN"
        cad += " DocumentoIngreso AS DI ON DetI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        cad += " Origen AS O ON DI.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        cad += " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        cad += " Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto"
        ' Follows the same date and _TipoConsulta rules as _CreaCadenaCuentaConjuntos, and the two
        ' builders must be kept matching so set and container counts cover the same rows.
        If Me.FechaInicial = Nothing And Me.FechaFinal = Nothing Then
            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                cad += " INNER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        Else
            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN fTransDetalleIngresoAgrupadoDetalle("
                cad += FormateaFecha(Me.FechaInicial) + "," + FormateaFecha(Me.FechaFinal) + ") AS TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                cad += " INNER JOIN fTransDetalleIngresoAgrupadoDetalle("
                cad += FormateaFecha(Me.FechaInicial) + "," + FormateaFecha(Me.FechaFinal) + ") AS TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        End If
        cad += " INNER JOIN TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cad += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cad += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cad += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cad += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        cad += " WHERE TDetI.IDTipoTransaccion = 1"
        ' Unlike the set count, no TipoCuenta is taken here. Only sets recorded in a container
        ' other than themselves are counted, so sets that are their own container never appear as
        ' containers.
        cad += " AND HTC.IDConjunto <> HTC.IDContenedor"
        cad += " AND HTC.IDTipoTransaccion IN (5)"
        If IDBodega <> Nothing Then cad += " AND HTC.IDBodega = " + CStr(IDBodega)
        If IDCompania <> Nothing Then cad += " AND HTC.IDCompania = " + CStr(IDCompania)
        If IDDocumentoIngreso <> Nothing Then cad += " AND DI.IDDocumentoIngreso = '" + Replace(CStr(IDDocumentoIngreso), "'", "''") + "'"
        If IDDetalleIngreso <> Nothing Then cad += " AND DetI.IDDetalleIngreso = " + CStr(IDDetalleIngreso)
        If IDOrigen <> Nothing Then cad += " AND DI.IDOrigen = '" + Replace(CStr(IDOrigen), "'", "''") + "'"
        If IDDestino <> Nothing Then cad += " AND HTC.IDDestino = '" + Replace(CStr(IDDestino), "'", "''") + "'"
        If IDProducto <> Nothing Then cad += " AND DetI.IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        If FechaInicial <> Nothing Then cad += " AND TDetI.FechaHoraMin >= " + FormateaFecha(FechaInicial)
        If FechaFinal <> Nothing Then cad += " AND TDetI.FechaHoraMin < " + FormateaFecha(FechaFinal)
        If IDTipoProducto <> Nothing Then cad += " AND P.IDTipoProducto = " + CStr(IDTipoProducto)
        If IDDivisionProducto <> Nothing Then cad += " AND P.IDDivisionProducto = " + CStr(IDDivisionProducto)
        If IDGrupoProducto <> Nothing Then cad += " AND P.IDGrupoProducto = " + CStr(IDGrupoProducto)
        If IDFamiliaProducto <> Nothing Then cad += " AND P.IDFamiliaProducto = " + CStr(IDFamiliaProducto)
        If IDLineaVenta <> Nothing Then cad += " AND P.IDLineaVenta = " + CStr(IDLineaVenta)
        ' For container options, the inner GROUP BY includes HTC.IDContenedor, giving one inner
        ' row per container.
        cad += _CreaAgrupadoConjuntos(OpcionCuenta)
        cad += ") AS Contenedores"
        ' The outer grouping reuses the same keys without the container, collapsing the container
        ' rows into one count per group.
        cad += _CreaAgrupadoCuentaContenedores(OpcionCuenta)

        Return cad
    End Function

#End Region '=========================================================================

#Region "Proyecciones y Cadenas Principales"

    ''' <summary>
    ''' Entry point that dispatches on OpcionCuenta to the key-based, set-count or container-count
    ''' builder. TipoCuenta defaults to CuentaPallet and is passed only to the set-count builder.
    ''' Any option not listed leaves cad unassigned, so Nothing is returned.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String, Optional ByVal TipoCuenta As TipoCuenta = TipoCuenta.CuentaPallet) As String
        Dim cad As String

        Select Case OpcionCuenta
            ' The key-based count is built by _CreaCadenaCuentaPorLlave, which receives neither
            ' cadOuter nor TipoCuenta.
            Case OpcionCuenta.CuentaPorLlave
                cad = _CreaCadenaCuentaPorLlave()

            Case OpcionCuenta.CuentaConjuntosAgrupadoDocto, OpcionCuenta.CuentaConjuntosAgrupadoDetalle, OpcionCuenta.CuentaConjuntosAgrupadoOrigen, _
                    OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, OpcionCuenta.CuentaConjuntosAgrupadoDestino, OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, OpcionCuenta.CuentaConjuntosAgrupadoProducto
                cad = _CreaCadenaCuentaConjuntos(OpcionCuenta, cadOuter, TipoCuenta)

            Case OpcionCuenta.CuentaContenedoresAgrupadoDocto, OpcionCuenta.CuentaContenedoresAgrupadoDetalle, OpcionCuenta.CuentaContenedoresAgrupadoOrigen, _
                    OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto, OpcionCuenta.CuentaContenedoresAgrupadoDestino, OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto, OpcionCuenta.CuentaContenedoresAgrupadoProducto
                cad = _CreaCadenaCuentaContenedores(OpcionCuenta, cadOuter)
        End Select

        Return cad
    End Function

#End Region '================================================================

End Class
