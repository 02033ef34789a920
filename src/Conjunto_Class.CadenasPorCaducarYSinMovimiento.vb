' Builds SQL SELECT text over the Conjunto table for three kinds of report. The first lists rows
' by days left until FechaCaducidad. The second lists rows sitting in locations with one fixed use
' code. The third gives per-product quantity totals for products with no type-7 transaction in a
' date range, either plain or split by expiry date. Each builder reads the filter properties held
' on the instance, appends a condition only for those that are set, and returns the finished
' string without running it. Dates enter the text through FormateaFecha, string filters have their
' single quotes doubled, and caller-chosen sort clauses must pass _EsOrdenValido before being
' spliced in.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data

Partial Public Class Conjunto_Class
    Inherits LORSANIX.ConjuntoGenerica_Class

    ''' <summary>
    ''' Gate for caller-supplied ORDER BY text. It returns True only when tipo, trimmed and
    ''' upper-cased, is ASC or DESC, and campo, trimmed, is non-empty and made solely of letters,
    ''' digits, underscores and dots. For example, ("C.IDProducto", " desc ") passes,
    ''' ("IDProducto,1", "ASC") fails on the comma, and ("Nombre", "UP") fails on the direction.
    ''' Nothing in either argument gives False.
    ''' </summary>
    Private Shared Function _EsOrdenValido(ByVal campo As String, ByVal tipo As String) As Boolean
        If campo Is Nothing OrElse tipo Is Nothing Then Return False
        ' ToUpperInvariant makes the check independent of culture, so "asc", "Asc" and "ASC" are
        ' all accepted.
        Dim t As String = tipo.Trim().ToUpperInvariant()
        If t <> "ASC" AndAlso t <> "DESC" Then Return False
        Dim c As String = campo.Trim()
        If c.Length = 0 Then Return False
        ' The dot lets table-qualified columns such as U.NombreUbicacion through, while spaces,
        ' commas, quotes and parentheses are all rejected.
        For Each ch As Char In c
            If Not (Char.IsLetterOrDigit(ch) OrElse ch = "_"c OrElse ch = "."c) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Lists Conjunto rows of the current IDBodega and IDCompania with product, location and
    ''' destination data, plus DiasCaducidad, the day count from now to FechaCaducidad. IDBodega and
    ''' IDCompania are added unconditionally, whatever their value, so they must be set before
    ''' calling.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorCaducarDias( _
                    ByVal cadOuter As String) As String

        Dim strCadena As String

        strCadena = "SELECT IDConjunto, C.IDBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso,"
        strCadena = strCadena & " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida,"
        strCadena = strCadena & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        strCadena = strCadena & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        strCadena = strCadena & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2,"
        ' DateDiff(Day, now, FechaCaducidad) is positive for a future expiry and negative once
        ' expired. A lot expiring on the 25th gives 15 when queried on the 10th and -2 when
        ' queried on the 27th.
        strCadena = strCadena & " DateDiff(Day," & FormateaFecha(Now) & ",C.FechaCaducidad) as DiasCaducidad, C.FechaFabricacion, U.NombreUbicacion "
        strCadena = strCadena & " FROM Producto P(NOLOCK), Conjunto C(NOLOCK) "
        ' Ubicacion and Destino are left-joined, so a conjunto with no matching location or
        ' destination is still listed, with those columns NULL.
        strCadena = strCadena & " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = c.IDBodega AND u.IDUbicacion = C.IDUbicacion "
        strCadena = strCadena & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        strCadena = strCadena & " WHERE C.IDCompania = P.IDCompania"
        strCadena = strCadena & " AND C.IDProducto = P.IDProducto"
        ' A conjunto is kept only if it has no ConjuntoTarea row, or if every one of its rows has
        ' IDTipoTarea 5 and IDEstadoTarea 4; any other row excludes it.
        strCadena = strCadena & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea <> 5 OR IDEstadoTarea <>4)"

        strCadena = strCadena & " AND C.IDBodega = " & IDBodega.ToString

        strCadena = strCadena & " AND C.IDCompania = " & IDCompania.ToString

        'Condiciones propias del control de caducidad
        If DiasCaducidadIni <> Nothing Then
            ' Comparing with Nothing treats the type's default (zero for numbers, empty for
            ' strings) as unset, so each filter in this method is added only for a non-default
            ' value. With DiasCaducidadIni 1 and DiasCaducidadFin 30, only lots expiring 1 to 30
            ' days ahead remain; if these are numeric, a bound of 0 is treated as no bound.
            strCadena = strCadena & " AND DateDiff(Day," & FormateaFecha(Now) & ",C.FechaCaducidad) >= " & DiasCaducidadIni.ToString
        End If

        If DiasCaducidadFin <> Nothing Then
            strCadena = strCadena & " AND DateDiff(Day," & FormateaFecha(Now) & ",C.FechaCaducidad) <= " & DiasCaducidadFin.ToString
        End If

        'Condiciones para el maestro de Productos
        If IDProducto <> Nothing Then
            ' No % is appended, so this is an exact match unless the value carries its own
            ' wildcards. Doubling quotes keeps a value like A'1 inside the literal as 'A''1'.
            strCadena = strCadena & " AND C.IDProducto LIKE '" & Replace(IDProducto, "'", "''") & "'"
        End If

        If IDTipoProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If

        If IDGrupoProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If

        If IDLineaVenta <> Nothing Then
            strCadena = strCadena & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If

        If IDDivisionProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If

        If IDFamiliaProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If

        ' The default ORDER BY IDConjunto is used when either sort property is unset or fails
        ' _EsOrdenValido; the custom clause is used only when both are set and pass.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _EsOrdenValido(CampoOrdena, TipoOrdena) Then
            strCadena = strCadena & " ORDER BY IDConjunto"
        Else
            ' The values are appended as given, untrimmed; surrounding spaces do not change the
            ' SQL meaning.
            strCadena = strCadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaPorCaducarDias = strCadena

    End Function

    ''' <summary>
    ''' Lists Conjunto rows located where Ubicacion.IDUsoUbicacion is 5, with the names of their
    ''' bodega, company, container type, quality state, product and unit of measure. Unlike the
    ''' expiry query, every filter here is optional, including IDBodega and IDCompania.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaContenedorPatio( _
                    ByVal cadOuter As String) As String

        Dim strCadena As String

        strCadena = "SELECT IDContenedor,IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        strCadena = strCadena & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor,"
        strCadena = strCadena & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        strCadena = strCadena & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        strCadena = strCadena & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        strCadena = strCadena & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        strCadena = strCadena & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion"
        ' These comma joins act as inner joins through the WHERE equalities below, so a conjunto
        ' lacking a matching row in any of these tables is left out. Only Destino is left-joined
        ' and may come back NULL.
        strCadena = strCadena & " FROM Bodega B(NOLOCK), Compania Cia(NOLOCK), TipoContenedor TC(NOLOCK), EstadoCalidad EC(NOLOCK), Producto P(NOLOCK), "
        strCadena = strCadena & " UnidadMedida UM(NOLOCK), Ubicacion U(NOLOCK), Conjunto C(NOLOCK) "
        strCadena = strCadena & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        strCadena = strCadena & " WHERE C.IDBodega = B.IDBodega"
        strCadena = strCadena & " AND C.IDCompania = Cia.IDCompania"
        strCadena = strCadena & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        strCadena = strCadena & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        strCadena = strCadena & " AND C.IDCompania = P.IDCompania"
        strCadena = strCadena & " AND C.IDProducto = P.IDProducto"
        strCadena = strCadena & " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        strCadena = strCadena & " AND C.IDBodega = U.IDBodega"
        strCadena = strCadena & " AND C.IDUbicacion = U.IDUbicacion"

        'Condición para evitar los conjuntos en tareas de movimiento
        strCadena = strCadena & " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"
        ' This exclusion ignores IDEstadoTarea: any ConjuntoTarea row with a type other than 5
        ' removes the conjunto, whatever the task's state.
        strCadena = strCadena & " WHERE IDTipoTarea <> 5)"

        'Condicion para solo obtener los de Patio
        strCadena = strCadena & " AND U.IDUsoUbicacion = 5"

        If IDConjunto <> Nothing Then
            ' The trailing % makes this and the other text filters below prefix matches;
            ' IDConjunto "AB" matches AB, AB1 and AB-77.
            strCadena = strCadena & " AND IDConjunto LIKE '" & Replace(IDConjunto, "'", "''") & "%'"
        End If

        If IDBodega <> Nothing Then
            strCadena = strCadena & " AND C.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            strCadena = strCadena & " AND C.IDCompania = " & IDCompania.ToString
        End If

        If IDTipoContenedor <> Nothing Then
            strCadena = strCadena & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        If IDContenedor <> Nothing Then
            strCadena = strCadena & " AND IDContenedor LIKE '" & Replace(IDContenedor, "'", "''") & "%'"
        End If

        If IDDocumentoIngreso <> Nothing Then
            strCadena = strCadena & " AND IDDocumentoIngreso LIKE '" & Replace(IDDocumentoIngreso, "'", "''") & "%'"
        End If

        If IDDetalleIngreso <> Nothing Then
            strCadena = strCadena & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        End If

        If IDProducto <> Nothing Then
            strCadena = strCadena & " AND C.IDProducto LIKE '" & Replace(IDProducto, "'", "''") & "%'"
        End If

        If IDUbicacion <> Nothing Then
            strCadena = strCadena & " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If

        If IDEstadoCalidad <> Nothing Then
            ' IDEstadoCalidad is compared as a quoted string literal rather than as a number.
            strCadena = strCadena & " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If

        If LoteProveedor <> Nothing Then
            ' LoteProveedor gets no trailing %, so it matches exactly unless the value holds
            ' wildcards.
            strCadena = strCadena & " AND LoteProveedor LIKE '" & Replace(LoteProveedor, "'", "''") & "'"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _EsOrdenValido(CampoOrdena, TipoOrdena) Then
            strCadena = strCadena & " ORDER BY IDContenedor"
        Else
            strCadena = strCadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaContenedorPatio = strCadena
    End Function

    ''' <summary>
    ''' Totals Cantidad per product over conjuntos of the current IDBodega and IDCompania. Only
    ''' products with no IDTipoTransaccion 7 row dated between FechaInicio and FechaFin, in either
    ''' TransConjunto or HistTransConjunto, are included. FechaCaducidad is returned as NULL so the
    ''' four output columns match those of _CreaCadenaSeleccionaProductoSinMovXCad.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaProductoSinMov() As String

        Dim strCadena As String
        Dim vCadDB() As Object
        Dim strDB As String


        ' The strDB app setting chooses the SQL dialect of the NOT IN subqueries, and only its
        ' first value is used; the setting must be present.
        vCadDB = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")
        strDB = vCadDB.GetValue(0)

        strCadena = " SELECT C.IDProducto,P.Nombre as NombreProducto,SUM(C.Cantidad) as Cantidad, NULL as FechaCaducidad"
        strCadena = strCadena & " FROM Conjunto C(NOLOCK)"
        ' In an INNER JOIN, conditions placed in the ON clause filter rows just as WHERE would, so
        ' the bodega, company and NOT IN restrictions that follow limit the result.
        strCadena = strCadena & "	INNER JOIN	Producto P(NOLOCK) ON  C.IDProducto = P.IDProducto "
        strCadena = strCadena & "   AND C.IDCompania =  P.IDCompania"
        strCadena = strCadena & "   AND C.IDBodega = " & IDBodega.ToString
        strCadena = strCadena & "   AND C.IDCompania = " & IDCompania.ToString

        ' SQL matches by IDProducto alone, ORA compares the (IDCompania, IDProducto) pair, and DB2
        ' compares one string made by concatenating CHAR(IDCompania) with IDProducto. The FROM and
        ' WHERE text appended next completes whichever opener was chosen, and the final
        ' parenthesis closes it.
        Select Case strDB
            Case "SQL"
                strCadena = strCadena & " AND C.IDProducto NOT IN (SELECT IDProducto"
            Case "ORA"
                strCadena = strCadena & " AND (C.IDCompania, C.IDProducto) NOT IN (SELECT Distinct (IDCompania, IDProducto)"
            Case "DB2"
                strCadena = strCadena & " AND CHAR(C.IDCompania) CONCAT C.IDProducto NOT IN (SELECT Distinct CHAR(IDCompania) CONCAT IDProducto"
        End Select

        ' The date window includes both ends, and the subquery is limited to the same bodega and
        ' company as the outer rows.
        strCadena = strCadena & " FROM TransConjunto(NOLOCK)"
        strCadena = strCadena & " WHERE FechaHora >= " & FormateaFecha(FechaInicio)
        strCadena = strCadena & " AND FechaHora <= " & FormateaFecha(FechaFin)
        strCadena = strCadena & " AND IDTipoTransaccion = 7"
        strCadena = strCadena & " AND IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString & ")"

        ' The same dialect choice is repeated for HistTransConjunto, so a type-7 transaction in
        ' the window in either table removes the product.
        Select Case strDB
            'Transacciones NOT IN
            Case "SQL"
                strCadena = strCadena & " AND  C.IDProducto NOT IN  (SELECT  IDProducto"
            Case "ORA"
                strCadena = strCadena & " AND (C.IDCompania,C.IDProducto) NOT IN (SELECT Distinct (IDCompania, IDProducto)"
            Case "DB2"
                strCadena = strCadena & " AND CHAR(C.IDCompania) CONCAT C.IDProducto NOT IN (SELECT Distinct CHAR(IDCompania) CONCAT IDProducto"
        End Select

        strCadena = strCadena & " FROM HistTransConjunto(NOLOCK)"
        strCadena = strCadena & " WHERE FechaHora >= " & FormateaFecha(FechaInicio)
        strCadena = strCadena & " AND FechaHora <= " & FormateaFecha(FechaFin)
        strCadena = strCadena & " AND IDTipoTransaccion = 7"
        strCadena = strCadena & " AND IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString & ")"


        'Condicion para no corresponda a productos movidos por tareas activos y pendientes
        strCadena = strCadena & " AND IDConjunto NOT IN (SELECT IDConjunto "
        strCadena = strCadena & " FROM ConjuntoTarea(NOLOCK)"
        ' Only task types 1, 8 and 9 exclude a conjunto before summing; conjuntos with tasks of
        ' other types still add their quantity to the product total.
        strCadena = strCadena & " WHERE IDTipoTarea IN (1,8,9))"

        If IDProducto <> Nothing Then
            strCadena = strCadena & " AND C.IDProducto LIKE '" & Replace(IDProducto, "'", "''") & "'"
        End If

        If IDTipoProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If

        If IDGrupoProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If

        If IDLineaVenta <> Nothing Then
            strCadena = strCadena & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If

        If IDDivisionProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If

        If IDFamiliaProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If

        ' The join already fixes a single IDCompania, so grouping by IDProducto and Nombre yields
        ' one total per product.
        strCadena = strCadena & " GROUP by C.IDProducto,P.Nombre"
        strCadena = strCadena & " ORDER BY C.IDProducto"

        _CreaCadenaSeleccionaProductoSinMov = strCadena

    End Function

    ''' <summary>
    ''' Uses the same product selection and filters as _CreaCadenaSeleccionaProductoSinMov, but also
    ''' groups by FechaCaducidad, giving each product one row per expiry date. Its NOT IN subqueries
    ''' are always written in the single-column IDProducto form, and its tables carry no NOLOCK
    ''' hints.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaProductoSinMovXCad() As String

        Dim strCadena As String
        Dim vCadDB() As Object
        Dim strDB As String


        vCadDB = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")
        strDB = vCadDB.GetValue(0)

        strCadena = " SELECT C.IDProducto,P.Nombre as NombreProducto,SUM(C.Cantidad) as Cantidad, C.FechaCaducidad"
        strCadena = strCadena & " FROM Conjunto C"
        strCadena = strCadena & " INNER JOIN  Producto P ON C.IDCompania =  P.IDCompania  AND C.IDProducto = P.IDProducto"
        strCadena = strCadena & " AND C.IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND C.IDCompania = " & IDCompania.ToString
        strCadena = strCadena & " AND  C.IDProducto NOT IN (SELECT IDProducto"
        strCadena = strCadena & " FROM TransConjunto"
        strCadena = strCadena & " WHERE FechaHora >= " & FormateaFecha(FechaInicio)
        strCadena = strCadena & " AND FechaHora <= " & FormateaFecha(FechaFin)
        strCadena = strCadena & " AND IDTipoTransaccion = 7"
        strCadena = strCadena & " AND IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString & ")"

        strCadena = strCadena & " AND C.IDProducto NOT IN (SELECT IDProducto"
        strCadena = strCadena & " FROM HistTransConjunto"
        strCadena = strCadena & " WHERE FechaHora >= " & FormateaFecha(FechaInicio)
        strCadena = strCadena & " AND FechaHora <= " & FormateaFecha(FechaFin)
        strCadena = strCadena & " AND IDTipoTransaccion = 7"
        strCadena = strCadena & " AND IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString & ")"

        'Condicion para no corresponda a productos movidos por tareas activos y pendientes
        strCadena = strCadena & " AND IDConjunto NOT IN (SELECT IDConjunto "
        strCadena = strCadena & " FROM ConjuntoTarea"
        strCadena = strCadena & " WHERE IDTipoTarea IN (1,8,9))"

        If IDProducto <> Nothing Then
            strCadena = strCadena & " AND C.IDProducto LIKE '" & Replace(IDProducto, "'", "''") & "'"
        End If

        If IDTipoProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If

        If IDGrupoProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If

        If IDLineaVenta <> Nothing Then
            strCadena = strCadena & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If

        If IDDivisionProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If

        If IDFamiliaProducto <> Nothing Then
            strCadena = strCadena & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If

        ' For example, conjuntos of one product holding 10 and 5 units with one expiry date and 3
        ' units with another give two rows, 15 and 3, where the ungrouped-by-date query gives a
        ' single row of 18.
        strCadena = strCadena & " GROUP by C.IDProducto,P.Nombre,C.FechaCaducidad"
        strCadena = strCadena & " ORDER BY C.IDProducto"

        _CreaCadenaSeleccionaProductoSinMovXCad = strCadena

    End Function

End Class
