' Builds, without running them, SQL SELECT texts over the current table TransConjunto and the
' history table HistTransConjunto, reading the instance's filter members at the moment of each
' call. For each table, one movement query totals Cantidad per user, transaction type, warehouse,
' product, quality state and unit. A matching detail query lists the rows of one such group once
' its key members are set. Six kardex queries return entry, adjustment and exit rows in one shared
' column layout, and a last query counts rows per user and type across both tables, sorted by a
' column quoted through _IdentificadorOrdena.
Partial Public Class TransConjunto_Class
    Inherits ConjuntoGenerica_Class

    '*****************************************************************************************
    'Nombre: _MovimientoHistorico
    'Proposito: Agrupa los MovimientoHistorico
    '*****************************************************************************************
    Private Function _MovimientoHistorico() As String
        Dim strSQL As String

        ' A row passes only if every join finds a match. A movement whose user, warehouse,
        ' transaction type, product, quality state or unit has no row in its lookup table is left
        ' out of the totals. Product is matched on both company and product code.
        strSQL = "SELECT HTC.IDUsuario, U.Nombre + ' ' + U.ApellidoPaterno + ' ' + U.ApellidoMaterno AS NombreUsuario, " &
                "HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, " &
                " HTC.IDBodega, B.Nombre AS NombreBodega, HTC.IDCompania, HTC.IDProducto, P.Nombre AS NombreProducto, " &
                "HTC.IDEstadoCalidad, " &
                " EC.Nombre AS NombreEstadoCalidad, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.IDUnidadMedida, UM.Nombre AS NombreUnidadMedida, " &
                "SUM(HTC.Cantidad) " &
                " AS Cantidad" &
                " FROM HistTransConjunto AS HTC INNER JOIN" &
                " Usuario AS U ON HTC.IDUsuario = U.IDUsuario INNER JOIN" &
                " Bodega AS B ON HTC.IDBodega = B.IDBodega INNER JOIN" &
                " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN" &
                " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN" &
                " EstadoCalidad AS EC ON HTC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN" &
                " UnidadMedida AS UM ON HTC.IDUnidadMedida = UM.IDUnidadMedida" &
                " WHERE" &
                " HTC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
        ' The subquery limits results to warehouses that UsuarioBodegaCompania grants the
        ' signed-in user for this company, so a user with no granted warehouse gets no rows. It
        ' always embeds IDCompania, whether or not the later company filter is added.
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        ' Doubling each single quote keeps a quote inside the value from ending the SQL literal,
        ' so a code such as AB'1 is embedded as 'AB''1'.
        strSQL = strSQL & " AND IDUsuario = '" & Replace(IDUsuarioFirmado, "'", "''") & "')"

        ' Each optional filter is appended only when its member differs from Nothing, which for a
        ' value type means its default value. Leaving a member unset widens the result instead of
        ' matching nothing, and every added filter is joined with AND.
        If IDConjunto <> Nothing Then
            strSQL = strSQL & " AND HTC.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        End If

        ' Both date bounds are inclusive and independent, so with only FechaHoraInicial set every
        ' later movement is returned. The text from FormateaFechaHora is appended without quotes
        ' added here, so it must already be a complete SQL date expression.
        If FechaHoraInicial <> Nothing Then
            strSQL = strSQL & " AND HTC.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If

        If FechaHoraFinal <> Nothing Then
            strSQL = strSQL & " AND HTC.FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If

        If IDUsuario <> Nothing Then
            strSQL = strSQL & " AND HTC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If

        If IDTipoTransaccion <> Nothing Then
            strSQL = strSQL & " AND HTC.IDTipoTransaccion = " & IDTipoTransaccion.ToString
        End If

        If IDBodega <> Nothing Then
            strSQL = strSQL & " AND HTC.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            strSQL = strSQL & " AND HTC.IDCompania = " & IDCompania.ToString
        End If

        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND HTC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End If

        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND HTC.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If

        If IDUnidadMedida <> Nothing Then
            strSQL = strSQL & " AND HTC.IDUnidadMedida = " & IDUnidadMedida.ToString
        End If

        ' With IDEstadoUsuario set, the value 4 keeps only users in state 4, and any other value
        ' keeps every user not in state 4; the given value itself is not matched. For example,
        ' IDEstadoUsuario = 2 appends U.IDEstadoUsuario <> 4, so users in state 2 and in any other
        ' state except 4 all pass.
        If IDEstadoUsuario <> Nothing Then
            If IDEstadoUsuario = 4 Then
                strSQL = strSQL & " AND U.IDEstadoUsuario = " & IDEstadoUsuario.ToString
            Else
                strSQL = strSQL & " AND U.IDEstadoUsuario <> 4"
            End If
        End If


        ' Every non-aggregated SELECT expression, including the concatenated user name, must
        ' appear here as well or the server rejects the statement, so a column added to the SELECT
        ' list needs the same change here. Rows that differ only in IDConjunto or FechaHora share
        ' a group: two movements of 5 and 3 units with the same keys give one row with Cantidad 8.
        strSQL = strSQL & " GROUP BY HTC.IDUsuario, U.Nombre + ' ' + U.ApellidoPaterno + ' ' + U.ApellidoMaterno," &
                " HTC.IDTipoTransaccion, TT.Nombre, HTC.IDBodega, B.Nombre," &
                "HTC.IDCompania, HTC.IDProducto, P.Nombre," &
                " HTC.IDEstadoCalidad, EC.Nombre, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.IDUnidadMedida, UM.Nombre"


        Return strSQL

    End Function

    '*****************************************************************************************
    'Nombre: _MovimientoDetalleHistorico
    'Proposito: Obtiene el detalle de los MovimientoHistorico
    '*****************************************************************************************
    Private Function _MovimientoDetalleHistorico() As String
        Dim strSQL As String

        ' Unlike the grouped query, the user, transaction type, warehouse, company and product
        ' filters are appended unconditionally, so all five members must hold the key of the group
        ' being expanded; a member left at its default is embedded as that default. No
        ' warehouse-permission subquery and no Bodega join apply here, so UsuarioBodegaCompania
        ' does not narrow these rows.
        strSQL = "SELECT " &
                " HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, U.Nombre + ' ' + U.ApellidoPaterno + ' ' + U.ApellidoMaterno AS NombreUsuario, " &
                "HTC.IDTipoTransaccion, " &
                " TT.Nombre AS NombreTipoTransaccion, HTC.IDBodega, HTC.IDCompania, HTC.IDProducto, P.Nombre AS NombreProducto, " &
                "HTC.IDDocumentoIngreso, " &
                " HTC.IDDetalleIngreso, HTC.IDDocumentoSalida, " &
                "HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, " &
                " HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.IDUnidadMedida, UM.Nombre AS NombreUnidadMedida, " &
                "HTC.Cantidad" &
                " FROM HistTransConjunto AS HTC INNER JOIN" &
                " Usuario AS U ON HTC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN" &
                " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN" &
                " EstadoCalidad AS EC ON HTC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN" &
                " UnidadMedida AS UM ON HTC.IDUnidadMedida = UM.IDUnidadMedida" &
                " WHERE HTC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'" &
                " AND HTC.IDTipoTransaccion = " & IDTipoTransaccion.ToString &
                " AND HTC.IDBodega = " & IDBodega.ToString &
                " AND HTC.IDCompania = " & IDCompania.ToString &
                " AND HTC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        ' The optional filters use the same members and Nothing test as _MovimientoHistorico.
        ' Setting them as they were set for the totals keeps the detail inside the same date
        ' range, quality state and unit.
        If IDConjunto <> Nothing Then
            strSQL = strSQL & " AND HTC.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        End If

        If FechaHoraInicial <> Nothing Then
            strSQL = strSQL & " AND HTC.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If

        If FechaHoraFinal <> Nothing Then
            strSQL = strSQL & " AND HTC.FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If

        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND HTC.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If

        If IDUnidadMedida <> Nothing Then
            strSQL = strSQL & " AND HTC.IDUnidadMedida = " & IDUnidadMedida.ToString
        End If

        ' Same rule as the grouped query: only 4 is matched exactly, and any other set value
        ' excludes users in state 4.
        If IDEstadoUsuario <> Nothing Then
            If IDEstadoUsuario = 4 Then
                strSQL = strSQL & " AND U.IDEstadoUsuario = " & IDEstadoUsuario.ToString
            Else
                strSQL = strSQL & " AND U.IDEstadoUsuario <> 4"
            End If
        End If

        Return strSQL

    End Function

    '******************************************************************************************************
    'Nombre: _MovimientoTransaccion
    'Proposito: Agrupa Movimientos de un usuario para un Tipo de Transaccion
    '******************************************************************************************************
    Private Function _MovimientoTransaccion() As String
        Dim strSQL As String

        ' Computes the same grouped totals as _MovimientoHistorico but reads TransConjunto, with
        ' the same joins, permission subquery, optional filters and GROUP BY list. Keeping the two
        ' texts alike keeps their result columns alike.
        strSQL = "SELECT TC.IDUsuario, U.Nombre + ' ' + U.ApellidoPaterno + ' ' + " &
                "U.ApellidoMaterno AS NombreUsuario, TC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, " &
                " TC.IDBodega, B.Nombre AS NombreBodega, TC.IDCompania, TC.IDProducto, P.Nombre AS NombreProducto, " &
                "TC.IDEstadoCalidad, " &
                " EC.Nombre AS NombreEstadoCalidad, TC.CajaXConjunto, TC.UnidadXCaja, TC.IDUnidadMedida, " &
                "UM.Nombre AS NombreUnidadMedida, SUM(TC.Cantidad) " &
                " AS Cantidad" &
                " FROM TransConjunto AS TC INNER JOIN" &
                " Usuario AS U ON TC.IDUsuario = U.IDUsuario INNER JOIN" &
                " Bodega AS B ON TC.IDBodega = B.IDBodega INNER JOIN" &
                " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN" &
                " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto INNER JOIN" &
                " EstadoCalidad AS EC ON TC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN" &
                " UnidadMedida AS UM ON TC.IDUnidadMedida = UM.IDUnidadMedida" &
                " WHERE TC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
        ' As in the history query, warehouses are limited to those granted to IDUsuarioFirmado for
        ' IDCompania.
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & Replace(IDUsuarioFirmado, "'", "''") & "')"

        ' Every filter here uses the TC alias. A line copied from the history query with HTC left
        ' in place would name a table that is not in the FROM clause.
        If IDConjunto <> Nothing Then
            strSQL = strSQL & " AND TC.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        End If

        If FechaHoraInicial <> Nothing Then
            strSQL = strSQL & " AND TC.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If

        If FechaHoraFinal <> Nothing Then
            strSQL = strSQL & " AND TC.FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If

        If IDUsuario <> Nothing Then
            strSQL = strSQL & " AND TC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If

        If IDTipoTransaccion <> Nothing Then
            strSQL = strSQL & " AND TC.IDTipoTransaccion = " & IDTipoTransaccion.ToString
        End If

        If IDBodega <> Nothing Then
            strSQL = strSQL & " AND TC.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            strSQL = strSQL & " AND TC.IDCompania = " & IDCompania.ToString
        End If

        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND TC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End If

        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND TC.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If

        If IDUnidadMedida <> Nothing Then
            strSQL = strSQL & " AND TC.IDUnidadMedida = " & IDUnidadMedida.ToString
        End If

        ' State 4 is matched alone, and any other set value keeps every user outside state 4.
        If IDEstadoUsuario <> Nothing Then
            If IDEstadoUsuario = 4 Then
                strSQL = strSQL & " AND U.IDEstadoUsuario = " & IDEstadoUsuario.ToString
            Else
                strSQL = strSQL & " AND U.IDEstadoUsuario <> 4"
            End If
        End If

        ' This list must match the non-aggregated SELECT expressions one for one, because Cantidad
        ' is the only summed column.
        strSQL = strSQL & " GROUP BY TC.IDUsuario, U.Nombre + ' ' + U.ApellidoPaterno + ' ' + U.ApellidoMaterno," &
                " TC.IDTipoTransaccion, TT.Nombre, TC.IDBodega, B.Nombre," &
                " TC.IDCompania, TC.IDProducto, P.Nombre," &
                " TC.IDEstadoCalidad, EC.Nombre, TC.CajaXConjunto, TC.UnidadXCaja, TC.IDUnidadMedida, UM.Nombre"

        Return strSQL

    End Function

    '******************************************************************************************************
    'Nombre: _MovimientoDetalleTransaccion
    'Proposito: Detalla Movimientos de un usuario para un Tipo de Transaccion
    '*******************************************************************************************************
    Private Function _MovimientoDetalleTransaccion() As String
        Dim strSQL As String

        ' Lists the detail rows for one group of _MovimientoTransaccion. IDUsuario,
        ' IDTipoTransaccion, IDBodega, IDCompania and IDProducto are always embedded, so all five
        ' must be set before the call. Neither the permission subquery nor a Bodega join is
        ' applied.
        strSQL = "SELECT " &
                " TC.IDConjunto, TC.FechaHora, TC.IDUsuario, U.Nombre + ' ' + U.ApellidoPaterno + " &
                "' ' + U.ApellidoMaterno AS NombreUsuario, " &
                "TC.IDTipoTransaccion,  TT.Nombre AS NombreTipoTransaccion, " &
                "TC.IDBodega, TC.IDCompania, TC.IDProducto, P.Nombre AS NombreProducto, " &
                "TC.IDDocumentoIngreso, TC.IDDetalleIngreso, " &
                " TC.IDDocumentoSalida, TC.IDDetalleSalida, TC.IDSubDetalleSalida, TC.IDEstadoCalidad, " &
                "EC.Nombre AS NombreEstadoCalidad, " &
                "TC.CajaXConjunto, TC.UnidadXCaja,  TC.IDUnidadMedida, UM.Nombre AS NombreUnidadMedida, TC.Cantidad" &
                " FROM TransConjunto AS TC INNER JOIN" &
                " Usuario AS U ON TC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN" &
                " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto INNER JOIN" &
                " EstadoCalidad AS EC ON TC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN" &
                " UnidadMedida AS UM ON TC.IDUnidadMedida = UM.IDUnidadMedida" &
                " WHERE TC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'" &
                " AND TC.IDTipoTransaccion = " & IDTipoTransaccion.ToString &
                " AND TC.IDBodega = " & IDBodega.ToString &
                " AND TC.IDCompania = " & IDCompania.ToString &
                " AND TC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        ' Optional filters follow the same Nothing test as the grouped query, so leaving one unset
        ' widens the detail rather than emptying it.
        If IDConjunto <> Nothing Then
            strSQL = strSQL & " AND TC.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        End If

        If FechaHoraInicial <> Nothing Then
            strSQL = strSQL & " AND TC.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If

        If FechaHoraFinal <> Nothing Then
            strSQL = strSQL & " AND TC.FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If

        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND TC.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If

        If IDUnidadMedida <> Nothing Then
            strSQL = strSQL & " AND TC.IDUnidadMedida = " & IDUnidadMedida.ToString
        End If

        If IDEstadoUsuario <> Nothing Then
            If IDEstadoUsuario = 4 Then
                strSQL = strSQL & " AND U.IDEstadoUsuario = " & IDEstadoUsuario.ToString
            Else
                strSQL = strSQL & " AND U.IDEstadoUsuario <> 4"
            End If
        End If

        Return strSQL

    End Function

    '*************************************************************************************************************************************
    'Nombre: _KardexIngresoHistorico, _KardexIngresoTransaccion
    'Proposito: Retorna las Entradas de para el Kardex
    '*************************************************************************************************************************************
    Private Function _KardexIngresoHistorico() As String
        ' Warehouse, company, product and both date bounds are mandatory here, unlike in the
        ' movement queries, so all five members must be set before the call. A movement stamped
        ' exactly at FechaHoraFinal is still included because both bounds are inclusive.
        Dim strSQL As String

        ' Returns entry rows, tagged 'I'. The join to DocumentoIngreso supplies IDTipoIngreso and
        ' drops movements whose IDDocumentoIngreso has no document row. The join to
        ' CreaKardexIngreso acts as a filter: a movement passes only if its warehouse, company and
        ' transaction type appear there, and a triple listed twice returns the movement twice.
        ' IDTipoSalida is a NULL placeholder that keeps the column count and order of the other
        ' kardex queries.
        strSQL = "SELECT 'I' AS TipoKardex, HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, " &
            "HTC.IDBodega, HTC.IDCompania, HTC.IDTipoContenedor, " &
            " HTC.IDContenedor, " &
            "HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, DI.IDTipoIngreso, HTC.IDDocumentoSalida, " &
            "HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, NULL" &
            " AS IDTipoSalida, HTC.IDEstadoCalidad, HTC.IDProducto, HTC.IDUnidadMedida, HTC.IDUbicacion, " &
            "HTC.IDRol, HTC.IDEquipo, HTC.IDDestino, HTC.ConjuntoOrigen, " &
            " HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, HTC.LoteFabricante, HTC.LoteProveedor, " &
            "HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, " &
            " HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, HTC.Nota1, HTC.Nota2" &
            " FROM HistTransConjunto AS HTC INNER JOIN" &
            " DocumentoIngreso AS DI ON HTC.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN" &
            " CreaKardexIngreso AS CKI ON HTC.IDBodega = CKI.IDBodega AND HTC.IDCompania = CKI.IDCompania " &
            "AND HTC.IDTipoTransaccion = CKI.IDTipoTransaccion" &
            " WHERE HTC.IDBodega = " & IDBodega.ToString &
            " AND HTC.IDCompania = " & IDCompania.ToString &
            " AND HTC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'" &
            " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial) &
            " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)

        Return strSQL

    End Function

    Private Function _KardexIngresoTransaccion() As String
        Dim strSQL As String

        ' Returns the same entry rows as _KardexIngresoHistorico but from TransConjunto. The
        ' SELECT list must stay identical in count and order with the other five kardex texts,
        ' since a UNION of them pairs columns by position.
        strSQL = "SELECT 'I' AS TipoKardex, TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion, " &
            "TC.IDBodega, TC.IDCompania, TC.IDTipoContenedor, TC.IDContenedor, " &
            " TC.IDDocumentoIngreso, TC.IDDetalleIngreso, DI.IDTipoIngreso, TC.IDDocumentoSalida, " &
            "TC.IDDetalleSalida, TC.IDSubDetalleSalida, NULL AS IDTipoSalida, " &
            " TC.IDEstadoCalidad, TC.IDProducto, TC.IDUnidadMedida, TC.IDUbicacion, TC.IDRol, " &
            "TC.IDEquipo, TC.IDDestino, TC.ConjuntoOrigen, TC.EtiquetaMaestra, TC.Posicion, " &
            " TC.LoteInterno, TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, TC.UnidadXCaja, TC.Cantidad, " &
            "TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, " &
            " TC.Nota1, TC.Nota2" &
            " FROM TransConjunto AS TC INNER JOIN" &
            " DocumentoIngreso AS DI ON TC.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN" &
            " CreaKardexIngreso AS CKI ON TC.IDBodega = CKI.IDBodega AND " &
            "TC.IDCompania = CKI.IDCompania AND TC.IDTipoTransaccion = CKI.IDTipoTransaccion" &
            " WHERE TC.IDBodega = " & IDBodega.ToString &
            " AND TC.IDCompania = " & IDCompania.ToString &
            " AND TC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'" &
            " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial) &
            " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)

        Return strSQL

    End Function

    '*************************************************************************************************************************************
    'Nombre: _KardexAjusteHistorico, _KardexAjusteTransaccion
    'Proposito: Retorna las Entradas por Ajuste para el Kardex
    '*************************************************************************************************************************************
    Private Function _KardexAjusteHistorico() As String
        Dim strSQL As String

        ' Returns adjustment rows, tagged 'A'. No document table is joined, so IDTipoIngreso and
        ' IDTipoSalida are both NULL placeholders, and only CreaKardexAjuste decides which
        ' transaction types count. A type listed both here and in CreaKardexIngreso or
        ' CreaKardexSalida makes the same movement appear under both tags.
        strSQL = "SELECT 'A' AS TipoKardex, HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, HTC.IDBodega, " &
            "HTC.IDCompania, HTC.IDTipoContenedor, " &
            " HTC.IDContenedor, HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, NULL AS IDTipoIngreso, " &
            "HTC.IDDocumentoSalida, HTC.IDDetalleSalida, " &
            " HTC.IDSubDetalleSalida, NULL AS IDTipoSalida, HTC.IDEstadoCalidad, HTC.IDProducto, " &
            "HTC.IDUnidadMedida, HTC.IDUbicacion, HTC.IDRol, HTC.IDEquipo, " &
            " HTC.IDDestino, HTC.ConjuntoOrigen, " &
            "HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, HTC.LoteFabricante, HTC.LoteProveedor, " &
            "HTC.CajaXConjunto, " &
            " HTC.UnidadXCaja, HTC.Cantidad, HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, " &
            "HTC.Nota1, HTC.Nota2" &
            " FROM HistTransConjunto AS HTC INNER JOIN" &
            " CreaKardexAjuste AS CKA ON HTC.IDBodega = CKA.IDBodega AND HTC.IDCompania = CKA.IDCompania " &
            "AND HTC.IDTipoTransaccion = CKA.IDTipoTransaccion" &
            " WHERE HTC.IDBodega = " & IDBodega.ToString &
            " AND HTC.IDCompania = " & IDCompania.ToString &
            " AND HTC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'" &
            " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial) &
            " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)

        Return strSQL

    End Function

    Private Function _KardexAjusteTransaccion() As String
        Dim strSQL As String

        ' Returns the same adjustment rows as _KardexAjusteHistorico but over TransConjunto.
        ' Warehouse, company, product and both inclusive date bounds are mandatory.
        strSQL = "SELECT 'A' AS TipoKardex, TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion, TC.IDBodega, " &
            "TC.IDCompania, TC.IDTipoContenedor, TC.IDContenedor, " &
            " TC.IDDocumentoIngreso, TC.IDDetalleIngreso, NULL AS IDTipoIngreso, " &
            "TC.IDDocumentoSalida, TC.IDDetalleSalida, TC.IDSubDetalleSalida, NULL AS IDTipoSalida, " &
            " TC.IDEstadoCalidad, TC.IDProducto, TC.IDUnidadMedida, " &
            "TC.IDUbicacion, TC.IDRol, TC.IDEquipo, TC.IDDestino, TC.ConjuntoOrigen, TC.EtiquetaMaestra, " &
            "TC.Posicion,  TC.LoteInterno, " &
            "TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, TC.UnidadXCaja, TC.Cantidad, " &
            "TC.FechaReanalisis, TC.FechaCaducidad, " &
            "TC.Observacion,  TC.Nota1, TC.Nota2" &
            " FROM TransConjunto AS TC INNER JOIN" &
            " CreaKardexAjuste AS CKA ON TC.IDBodega = CKA.IDBodega AND TC.IDCompania = CKA.IDCompania " &
            "AND TC.IDTipoTransaccion = CKA.IDTipoTransaccion" &
            " WHERE TC.IDBodega = " & IDBodega.ToString &
            " AND TC.IDCompania = " & IDCompania.ToString &
            " AND TC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'" &
            " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial) &
            " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)

        Return strSQL

    End Function

    '*************************************************************************************************************************************
    'Nombre: _KardexSalidaHistorico, _KardexSalidaTransaccion
    'Proposito: Retorna las Salidas para el Kardex
    '*************************************************************************************************************************************
    Private Function _KardexSalidaHistorico() As String
        Dim strSQL As String


        ' Returns exit rows, tagged 'S'. The join to DocumentoSalida supplies IDTipoSalida and
        ' drops movements without a matching exit document, while IDTipoIngreso is NULL instead.
        ' As in the other kardex queries, CreaKardexSalida admits only configured warehouse,
        ' company and type triples, and it repeats a movement once per matching row.
        strSQL = "SELECT 'S' AS TipoKardex, HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, " &
            "HTC.IDBodega, " &
            "HTC.IDCompania, HTC.IDTipoContenedor, " &
            " HTC.IDContenedor, HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, NULL AS IDTipoIngreso, " &
            "HTC.IDDocumentoSalida, HTC.IDDetalleSalida, " &
            "HTC.IDSubDetalleSalida,  DS.IDTipoSalida, HTC.IDEstadoCalidad, HTC.IDProducto, " &
            "HTC.IDUnidadMedida, " &
            "HTC.IDUbicacion, HTC.IDRol, HTC.IDEquipo, HTC.IDDestino, HTC.ConjuntoOrigen, " &
            " HTC.EtiquetaMaestra, " &
            "HTC.Posicion, HTC.LoteInterno, HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, " &
            "HTC.UnidadXCaja, " &
            "HTC.Cantidad,  HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, " &
            "HTC.Nota1, HTC.Nota2" &
            " FROM HistTransConjunto AS HTC INNER JOIN" &
            " DocumentoSalida AS DS ON HTC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN" &
            " CreaKardexSalida AS CKS ON HTC.IDBodega = CKS.IDBodega AND HTC.IDCompania = CKS.IDCompania " &
            "AND HTC.IDTipoTransaccion = CKS.IDTipoTransaccion" &
            " WHERE HTC.IDBodega = " & IDBodega.ToString &
            " AND HTC.IDCompania = " & IDCompania.ToString &
            " AND HTC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'" &
            " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial) &
            " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)

        Return strSQL

    End Function

    Private Function _KardexSalidaTransaccion() As String
        Dim strSQL As String

        ' Returns the exit rows of _KardexSalidaHistorico but from TransConjunto, keeping the
        ' shared kardex column order: IDTipoIngreso is the 12th column and IDTipoSalida the 16th.
        strSQL = "SELECT  'S' AS TipoKardex, TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion, TC.IDBodega, " &
            "TC.IDCompania, TC.IDTipoContenedor, TC.IDContenedor, " &
            " TC.IDDocumentoIngreso, TC.IDDetalleIngreso, NULL AS IDTipoIngreso, TC.IDDocumentoSalida, " &
            "TC.IDDetalleSalida, TC.IDSubDetalleSalida, DS.IDTipoSalida,  TC.IDEstadoCalidad, TC.IDProducto, " &
            "TC.IDUnidadMedida, " &
            "TC.IDUbicacion, TC.IDRol, TC.IDEquipo, TC.IDDestino, TC.ConjuntoOrigen, TC.EtiquetaMaestra, " &
            "TC.Posicion,  TC.LoteInterno, " &
            "TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, TC.UnidadXCaja, TC.Cantidad, " &
            "TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, " &
            " TC.Nota1, TC.Nota2" &
            " FROM TransConjunto AS TC INNER JOIN" &
            " DocumentoSalida AS DS ON TC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN" &
            " CreaKardexSalida AS CKS ON TC.IDBodega = CKS.IDBodega AND TC.IDCompania = CKS.IDCompania " &
            "AND TC.IDTipoTransaccion = CKS.IDTipoTransaccion" &
            " WHERE TC.IDBodega = " & IDBodega.ToString &
            " AND TC.IDCompania = " & IDCompania.ToString &
            " AND TC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'" &
            " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial) &
            " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)

        Return strSQL

    End Function

    '*****************************************************************************************
    'Nombre: _TipoTransaccionAgrupadoUsuario
    'Proposito: Agrupa los de la tabla de transacciones por Tipo de Transaccion y Usuario
    '*****************************************************************************************
    Private Function _TipoTransaccionAgrupadoUsuario() As String
        Dim strSQL As String

        ' The outer query sums the per-table counts from the inner UNION ALL, giving one row per
        ' user and transaction type across current and history rows. Unidades counts movement
        ' rows, not Cantidad, so a movement of 50 units adds 1.
        strSQL = "SELECT IDUsuario, Nombre, ApellidoPaterno, ApellidoMaterno, IDTipoTransaccion, " &
            "NombreTipoTransaccion, SUM(Unidades) AS Unidades FROM ("

        ' Counts over TransConjunto. Warehouse, company and transaction type are always embedded,
        ' so all three must be set; only the date bounds are optional.
        strSQL = strSQL & " SELECT  TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, TC.IDTipoTransaccion, " &
            "TT.Nombre AS NombreTipoTransaccion, COUNT(*)  AS Unidades" &
            " FROM TransConjunto AS TC INNER JOIN" &
            " Usuario AS U ON TC.IDUsuario = U.IDUsuario INNER JOIN" &
            " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion"

        strSQL = strSQL & " WHERE TC.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND TC.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND TC.IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If FechaHoraInicial <> Nothing Then
            strSQL = strSQL & " AND TC.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If

        If FechaHoraFinal <> Nothing Then
            strSQL = strSQL & " AND TC.FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If

        strSQL = strSQL & " GROUP BY TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " TC.IDTipoTransaccion, TT.Nombre"

        ' UNION ALL is required here. A plain UNION would merge identical rows, so a user with a
        ' count of 3 in both tables would total 3 instead of 6.
        strSQL = strSQL & " UNION ALL "

        ' Counts the same way over HistTransConjunto. Its filters must stay in step with the first
        ' branch so both tables cover the same warehouse, company, type and dates.
        strSQL = strSQL & " SELECT HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, HTC.IDTipoTransaccion, " &
            "TT.Nombre AS NombreTipoTransaccion, COUNT(*)  AS Unidades" &
            " FROM HistTransConjunto AS HTC INNER JOIN" &
            " Usuario AS U ON HTC.IDUsuario = U.IDUsuario INNER JOIN" &
            " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion"

        strSQL = strSQL & " WHERE HTC.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND HTC.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND HTC.IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If FechaHoraInicial <> Nothing Then
            strSQL = strSQL & " AND HTC.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If

        If FechaHoraFinal <> Nothing Then
            strSQL = strSQL & " AND HTC.FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If

        strSQL = strSQL & " GROUP BY HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " HTC.IDTipoTransaccion, TT.Nombre"


        ' The derived table needs an alias, and Trans is the name the outer GROUP BY and ORDER BY
        ' refer to.
        strSQL = strSQL & " ) AS Trans "

        ' Name parts are grouped separately rather than concatenated, so Nombre, ApellidoPaterno
        ' and ApellidoMaterno come back as three columns.
        strSQL = strSQL & " GROUP BY Trans.IDUsuario, Trans.Nombre, Trans.ApellidoPaterno, Trans.ApellidoMaterno," &
                " Trans.IDTipoTransaccion, Trans.NombreTipoTransaccion"

        Dim strDireccion As String = Nothing
        If TipoOrdena <> Nothing Then
            ' The direction is trimmed and upper-cased before it is checked, so ' desc ' becomes
            ' DESC and is accepted.
            strDireccion = TipoOrdena.Trim().ToUpperInvariant()
        End If

        ' A custom order is used only when CampoOrdena and TipoOrdena are both set and the
        ' direction is exactly ASC or DESC. Any other direction, such as DOWN, falls back to user
        ' then transaction type, so only ASC or DESC from TipoOrdena ever reaches the SQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse (strDireccion <> "ASC" And strDireccion <> "DESC") Then
            strSQL = strSQL & " ORDER BY Trans.IDUsuario, Trans.IDTipoTransaccion"
        Else
            ' CampoOrdena is bracket-quoted but not checked against the columns, so a name that is
            ' not a column of Trans makes the server reject the statement when it runs.
            strSQL = strSQL & " ORDER BY " & _IdentificadorOrdena(CampoOrdena) & " " & strDireccion
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Quotes a dotted column name for ORDER BY, one bracketed part per dot. If a part already has
    ''' an outer bracket pair, the pair is removed and its doubled "]]" is undone. Then every "]" is
    ''' doubled and the part is wrapped again, so "Trans.[Uni]]dades]" and "Trans.Uni]dades" both
    ''' give "[Trans].[Uni]]dades]". A dot always splits, even inside brackets, and an empty part
    ''' gives "[]". The only caller passes a name that is neither Nothing nor empty. A list such as
    ''' "Trans.IDUsuario, Trans.IDTipoTransaccion" is quoted one column at a time.
    ''' </summary>
    Private Function _IdentificadorOrdena(ByVal campo As String) As String
        ' Each comma piece is quoted by this same function. Pieces hold no comma, so the recursion
        ' goes one level deep, and the pieces are rejoined with a comma and a space:
        ' 'Trans.Nombre,Trans.Unidades' becomes '[Trans].[Nombre], [Trans].[Unidades]'.
        If campo.Contains(",") Then
            Return String.Join(", ", Array.ConvertAll(campo.Split(","c), AddressOf _IdentificadorOrdena))
        End If
        ' Trimming the whole name and then each part lets spaces around dots pass, so ' Trans .
        ' Unidades ' gives '[Trans].[Unidades]'.
        Dim partes() As String = campo.Trim().Split("."c)
        For i As Integer = 0 To partes.Length - 1
            Dim parte As String = partes(i).Trim()
            ' A part that is already bracketed is unwrapped first so it is not wrapped twice. '[]'
            ' unwraps to nothing and becomes '[]' again.
            If parte.Length >= 2 AndAlso parte.StartsWith("[") AndAlso parte.EndsWith("]") Then
                parte = parte.Substring(1, parte.Length - 2).Replace("]]", "]")
            End If
            ' Doubling ']' is how a bracketed SQL Server identifier holds a literal closing
            ' bracket, so a ']' inside the name stays part of it instead of ending the quoting.
            partes(i) = "[" & parte.Replace("]", "]]") & "]"
        Next
        Return String.Join(".", partes)
    End Function

End Class
