' Builds the SQL SELECT text used to read Conjunto rows, each function returning a string for a
' caller to run. The filters come from the object's own members (IDBodega, IDDocumentoIngreso,
' IDTipoTarea and so on), which must be set before the call. String values are embedded as quoted
' literals with single quotes doubled, and numbers are appended bare. Several queries keep only
' conjuntos linked through ConjuntoTarea to a task type, or only those that have no task or have
' task type 5. Three helpers at the end clean up the inputs: _ListaEnteros rebuilds integer task
' lists, _ListaCadenas rebuilds quote-separated id lists, and _ColumnaOrden brackets the column
' used for ordering.
Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements IDisposable

    ''' <summary>
    ''' Returns the full detail row for the single conjunto in IDConjunto, and only when
    ''' ConjuntoTarea links it to IDTipoTarea. The row carries the names of the warehouse, company,
    ''' container type, quality state, unit and destination. The comma-listed catalog tables act as
    ''' inner joins through the WHERE clause, so a conjunto missing any of those references is not
    ''' returned. Conjunto C is listed last because SQL Server binds the explicit JOINs to the table
    ''' just before them, so their ON clauses can only use C and the joined aliases.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaTipoTarea(ByVal cadOuter As String) As String
        ' Creando cadena de Instrucción SQL
        Dim sSQLCadena As String = "SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania," _
                & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor," _
                & " C.IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad," _
                & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida," _
                & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad," _
                & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto," _
                & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar, C.FechaFabricacion, U.NombreUbicacion, C.IDArmadoOrigen, A.VolumenContenedor, DI.IDOrigen,C.Precio " _
                & " FROM ConjuntoTarea CT, Bodega B, Compania Cia, TipoContenedor TC,  " _
                & " EstadoCalidad EC, UnidadMedida UM, DocumentoIngreso DI, Conjunto C " _
        & " INNER JOIN Producto P ON P.IDCompania = C.IDCompania AND P.IDProducto = C.IDProducto " _
        & " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion " _
        & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino " _
        & " LEFT OUTER JOIN Armado A ON A.IDArmado = C.IDArmadoOrigen " _
        & " LEFT OUTER JOIN CriterioSurtido CS ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto " _
        & " WHERE C.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'" _
        & " AND C.IDConjunto = CT.IDConjunto" _
        & " AND CT.IDTipoTarea = " & IDTipoTarea.ToString() _
        & " AND C.IDBodega = B.IDBodega" _
        & " AND C.IDCompania = Cia.IDCompania" _
        & " AND C.IDTipoContenedor = TC.IDTipoContenedor" _
        & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad" _
        & " AND C.IDDocumentoIngreso = DI.IDDocumentoIngreso" _
        & " AND C.IDUnidadMedida = UM.IDUnidadMedida"

        ' Columns from Ubicacion, Destino, Armado and CriterioSurtido come back null when the
        ' conjunto has no matching row in those tables. A conjunto whose product is missing from
        ' Producto is dropped by the inner join.
        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Lists every conjunto of the receipt document IDDocumentoIngreso inside warehouse IDBodega
    ''' that carries a task of the requested type or types, sorted by IDConjunto. Unlike the
    ''' single-conjunto query, it adds P.EAN13 and does not join Armado or DocumentoIngreso.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaTipoTareaDoctoIngreso(ByVal cadOuter As String) As String
        ' Creando cadena de Instrucción SQL
        Dim sSQLCadena As String = "SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        sSQLCadena &= " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        sSQLCadena &= " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        sSQLCadena &= " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        sSQLCadena &= " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        sSQLCadena &= " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno,"
        sSQLCadena &= " C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto, C.UnidadXCaja, C.Cantidad,"
        sSQLCadena &= " FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar, P.EAN13, C.FechaFabricacion, U.NombreUbicacion, C.IDArmadoOrigen,C.Precio"
        sSQLCadena &= " FROM ConjuntoTarea CT, Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, "
        sSQLCadena &= " UnidadMedida UM, Conjunto C "
        sSQLCadena &= " INNER JOIN Producto P ON P.IDCompania = C.IDCompania AND P.IDProducto = C.IDProducto "
        sSQLCadena &= " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        sSQLCadena &= " LEFT OUTER JOIN CriterioSurtido CS ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto "
        sSQLCadena &= " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        ' The document id goes in as a string literal, so single quotes are doubled: a value O'1
        ' becomes 'O''1'. IDBodega is numeric and is appended without quotes.
        sSQLCadena &= " WHERE C.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        sSQLCadena &= " AND C.IDBodega = " & IDBodega.ToString()
        ' VB compares both Nothing and an empty string as equal to vbNullString, so either falls
        ' back to the single IDTipoTarea. Otherwise the list is rebuilt by _ListaEnteros: "3, 5"
        ' becomes IN (3,5), and a non-numeric entry throws before any SQL is returned.
        If ListaTipoTarea = vbNullString Then
            sSQLCadena &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString()
        Else
            sSQLCadena &= " AND CT.IDTipoTarea IN (" & _ListaEnteros(ListaTipoTarea) & ")"
        End If
        ' This joins through ConjuntoTarea, so a conjunto appears once per matching task row. For
        ' example, with the list "3,5" a conjunto holding tasks 3 and 5 comes back twice.
        sSQLCadena &= " AND C.IDConjunto = CT.IDConjunto"
        sSQLCadena &= " AND C.IDBodega = B.IDBodega"
        sSQLCadena &= " AND C.IDCompania = Cia.IDCompania"
        sSQLCadena &= " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        sSQLCadena &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        sSQLCadena &= " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        sSQLCadena &= " ORDER BY C.IDConjunto"

        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Works like the document query but is narrowed to one detail line. The IDDetalleIngreso
    ''' filter is always appended, even when its value is zero. It also returns more product codes
    ''' and the classification fields: species, variety, caliber, category, origin, and the group,
    ''' division and family ids.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaTipoTareaDetIngreso(ByVal cadOuter As String) As String
        ' Creando cadena de Instrucción SQL
        Dim sSQLCadena As String = "SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        sSQLCadena &= " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        sSQLCadena &= " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        sSQLCadena &= " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        sSQLCadena &= " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        sSQLCadena &= " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno,"
        sSQLCadena &= " C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto, C.UnidadXCaja, C.Cantidad,"
        sSQLCadena &= " FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar, P.EAN13,P.DUN14, P.UPC128, C.FechaFabricacion, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen,"
        sSQLCadena &= " P.IDGrupoProducto, P.IDDivisionProducto, P.IDFamiliaProducto, U.NombreUbicacion, C.IDArmadoOrigen"
        sSQLCadena &= " FROM ConjuntoTarea CT, Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, "
        sSQLCadena &= " UnidadMedida UM, Conjunto C "
        sSQLCadena &= " INNER JOIN Producto P ON P.IDCompania = C.IDCompania AND P.IDProducto = C.IDProducto "
        sSQLCadena &= " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        sSQLCadena &= " LEFT OUTER JOIN CriterioSurtido CS ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto "
        sSQLCadena &= " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        sSQLCadena &= " WHERE C.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        sSQLCadena &= " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString()
        sSQLCadena &= " AND C.IDBodega = " & IDBodega.ToString()
        If ListaTipoTarea = vbNullString Then
            sSQLCadena &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString()
        Else
            sSQLCadena &= " AND CT.IDTipoTarea IN (" & _ListaEnteros(ListaTipoTarea) & ")"
        End If
        sSQLCadena &= " AND C.IDConjunto = CT.IDConjunto"
        sSQLCadena &= " AND C.IDBodega = B.IDBodega"
        sSQLCadena &= " AND C.IDCompania = Cia.IDCompania"
        sSQLCadena &= " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        sSQLCadena &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        sSQLCadena &= " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        sSQLCadena &= " ORDER BY C.IDConjunto"

        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Selects the raw Conjunto columns of the document, without catalog names, for conjuntos that
    ''' have no ConjuntoTarea row of any type. A conjunto with even one task is excluded. No
    ''' warehouse filter is applied.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDoctoDisponible() As String
        ' Creando cadena de Instrucción SQL
        Dim sSQLCadena As String = "SELECT IDConjunto, IDBodega, IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso," _
            & " IDDetalleIngreso, IDEstadoCalidad, IDProducto, IDUnidadMedida, IDUbicacion, IDDestino, ConjuntoOrigen, EtiquetaMaestra, Posicion," _
                & " LoteInterno, LoteFabricante, LoteProveedor, FacturaOriginal, IDRecepcionTransporte, CajaXConjunto, UnidadXCaja, Cantidad," _
                & " FechaReanalisis, FechaCaducidad, Observacion, Nota1, Nota2" _
                & " FROM Conjunto" _
                & " WHERE IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'" _
                & " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"

        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Lists all conjuntos of the document whatever their tasks, with catalog names. Producto is
    ''' joined through the WHERE clause here, so a conjunto with an unknown product is dropped just
    ''' as the inner join drops it in the task queries.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDocto(ByVal cadOuter As String) As String
        ' Creando cadena de Instrucción SQL
        Dim sSQLCadena As String = "SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania," _
                & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor," _
                & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad," _
                & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida," _
                & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad," _
                & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno," _
                & " C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto," _
                & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, P.EAN13, C.FechaFabricacion, U.NombreUbicacion, C.IDArmadoOrigen" _
                & " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, " _
                & " UnidadMedida UM, Conjunto C " _
        & " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion " _
        & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino " _
                & " WHERE C.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'" _
                & " AND C.IDBodega = B.IDBodega" _
                & " AND C.IDCompania = Cia.IDCompania" _
                & " AND C.IDTipoContenedor = TC.IDTipoContenedor" _
                & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad" _
                & " AND C.IDCompania = P.IDCompania" _
                & " AND C.IDProducto = P.IDProducto" _
                & " AND C.IDUnidadMedida = UM.IDUnidadMedida" _
                & " ORDER BY C.IDConjunto"

        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Same as _CreaCadenaSeleccionaDocto, but it adds the product codes and classification fields
    ''' and can narrow the result to one detail line.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDetalleDocto(ByVal cadOuter As String) As String
        ' Creando cadena de Instrucción SQL
        Dim sSQLCadena As String = "SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        sSQLCadena &= " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        sSQLCadena &= " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        sSQLCadena &= " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        sSQLCadena &= " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        sSQLCadena &= " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno,"
        sSQLCadena &= " C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        sSQLCadena &= " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, P.EAN13, P.DUN14, P.UPC128, C.FechaFabricacion, P.Especie, P.Variedad, P.Calibre, P.Categoria, P.Origen,"
        sSQLCadena &= " P.IDGrupoProducto, P.IDDivisionProducto, P.IDFamiliaProducto, U.NombreUbicacion, C.IDArmadoOrigen"
        sSQLCadena &= " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        sSQLCadena &= " UnidadMedida UM, Conjunto C "
        sSQLCadena &= " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        sSQLCadena &= " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        sSQLCadena &= " WHERE C.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        ' A zero IDDetalleIngreso means every detail line of the document. As a result, a detail
        ' line actually numbered 0 cannot be selected on its own.
        If IDDetalleIngreso <> 0 Then
            sSQLCadena &= " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString()
        End If
        sSQLCadena &= " AND C.IDBodega = B.IDBodega"
        sSQLCadena &= " AND C.IDCompania = Cia.IDCompania"
        sSQLCadena &= " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        sSQLCadena &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        sSQLCadena &= " AND C.IDCompania = P.IDCompania"
        sSQLCadena &= " AND C.IDProducto = P.IDProducto"
        sSQLCadena &= " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        sSQLCadena &= " ORDER BY C.IDConjunto"

        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Totals the quantity per product and quality state for the stock that matches the optional
    ''' filters. A zero numeric member or a Nothing string member leaves that filter out, so with
    ''' every member unset the whole Conjunto table is summed. Example: two conjuntos of product X
    ''' in state A with quantities 10 and 5 give one row with Cantidad 15.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaBuscaLocalidadProducto() As String
        ' Creando cadena de Instrucción SQL

        Dim sSQLCadena As String = "SELECT C.IDProducto + ' ' + P.Nombre Producto,"
        sSQLCadena &= " C.IDProducto, P.Nombre NombreProducto, C.IDEstadoCalidad + ' ' + EC.Nombre EstadoCalidad,"
        sSQLCadena &= " SUM(C.Cantidad) Cantidad"
        sSQLCadena &= " FROM Conjunto C, Producto P, EstadoCalidad EC"
        sSQLCadena &= " WHERE C.IDCompania = P.IDCompania"
        sSQLCadena &= " AND C.IDProducto = P.IDProducto"
        sSQLCadena &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        If IDBodega <> 0 Then
            sSQLCadena &= " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            sSQLCadena &= " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDUbicacion <> 0 Then
            sSQLCadena &= " AND C.IDUbicacion = " & IDUbicacion.ToString()
        End If
        ' For a String member, VB treats Nothing and "" as equal in this comparison, so an empty
        ' state also disables the filter.
        If IDEstadoCalidad <> Nothing Then
            sSQLCadena &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad.ToString(), "'", "''") & "'"
        End If
        If IDProducto <> Nothing Then
            sSQLCadena &= " AND C.IDProducto = '" & Replace(IDProducto.ToString(), "'", "''") & "'"
        End If
        ' The GROUP BY repeats the concatenated state expression exactly as it is selected.
        ' Changing one without the other makes SQL Server reject the query. The concatenated
        ' Producto column is allowed because both of its parts are grouped.
        sSQLCadena &= " GROUP BY C.IDProducto, P.Nombre, C.IDEstadoCalidad + ' ' + EC.Nombre"
        sSQLCadena &= " ORDER BY C.IDProducto"
        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Gives the same totals as the product search, but only for conjuntos free for picking: those
    ''' with no ConjuntoTarea row, or with at least one task of type 5. This version has no product
    ''' filter.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaBuscaLocalidadProductoParaSurtir() As String
        ' Creando cadena de Instrucción SQL

        Dim sSQLCadena As String = "SELECT C.IDProducto + ' ' + P.Nombre Producto,"
        sSQLCadena &= " C.IDProducto, P.Nombre NombreProducto, C.IDEstadoCalidad + ' ' + EC.Nombre EstadoCalidad,"
        sSQLCadena &= " SUM(C.Cantidad) Cantidad"
        sSQLCadena &= " FROM Conjunto C, Producto P, EstadoCalidad EC"
        sSQLCadena &= " WHERE C.IDCompania = P.IDCompania"
        sSQLCadena &= " AND C.IDProducto = P.IDProducto"
        sSQLCadena &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        ' The parentheses keep the OR inside one condition, so the join conditions and every
        ' optional filter appended below apply to both branches. AND binds tighter than OR, so
        ' without them the filters would attach only to the second branch.
        sSQLCadena &= " AND (C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
        sSQLCadena &= " OR C.IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 5))"
        If IDBodega <> 0 Then
            sSQLCadena &= " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            sSQLCadena &= " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDUbicacion <> 0 Then
            sSQLCadena &= " AND C.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDEstadoCalidad <> Nothing Then
            sSQLCadena &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad.ToString(), "'", "''") & "'"
        End If
        sSQLCadena &= " GROUP BY C.IDProducto, P.Nombre, C.IDEstadoCalidad + ' ' + EC.Nombre"
        sSQLCadena &= " ORDER BY C.IDProducto"
        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Returns each aisle that holds at least one conjunto under the optional filters. DISTINCT
    ''' collapses the many conjuntos sharing an aisle into one row. The inner joins drop conjuntos
    ''' that have no location, and locations whose full warehouse, nave, area, sector and aisle path
    ''' has no Pasillo row.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaBuscaPasillosConInventario() As String
        ' Creando cadena de Instrucción SQL
        Dim sSQLCadena As String = "SELECT DISTINCT P.IDPasillo, P.Nombre NombrePasillo"
        sSQLCadena &= " FROM Conjunto C"
        sSQLCadena &= "   INNER JOIN Ubicacion U ON U.IDBodega=C.IDBodega AND U.IDUbicacion=C.IDUbicacion"
        sSQLCadena &= "   INNER JOIN Pasillo P ON P.IDBodega=U.IDBodega AND P.IDNave=U.IDNave AND P.IDArea=U.IDArea AND P.IDSector=U.IDSector AND P.IDPasillo=U.IDPasillo"
        ' The condition 1=1 is always true, so each optional filter below can begin with AND
        ' whether or not an earlier one was added.
        sSQLCadena &= " WHERE 1=1"
        If IDBodega <> 0 Then
            sSQLCadena &= " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            sSQLCadena &= " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDProducto <> Nothing Then
            sSQLCadena &= " AND C.IDProducto = '" & Replace(IDProducto.ToString(), "'", "''") & "'"
        End If
        sSQLCadena &= " ORDER BY P.IDPasillo"
        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Lists individual conjuntos with the pallet id, the product and state labels, the boxes and
    ''' quantities, and the lot numbers. The filters match the product totals, except that it
    ''' filters by container id instead of product.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaBuscaLocalidadConjunto() As String
        ' Creando cadena de Instrucción SQL

        Dim sSQLCadena As String = "SELECT C.IDConjunto Pallet, C.IDProducto + ' ' + P.Nombre Producto,"
        sSQLCadena &= " C.IDDocumentoIngreso DocumentoIngreso, C.IDEstadoCalidad + ' ' + EC.Nombre EstadoCalidad,"
        ' Style 103 turns the expiry date into dd/mm/yyyy text. Callers therefore receive a
        ' string, and ordering on this column would be textual rather than by date.
        sSQLCadena &= " CONVERT(VARCHAR(10),C.FechaCaducidad,103) FechaCaducidad,C.CajaXConjunto, C.UnidadXCaja, C.Cantidad, C.LoteFabricante, C.LoteProveedor"
        sSQLCadena &= " FROM Conjunto C, Producto P, EstadoCalidad EC"
        sSQLCadena &= " WHERE C.IDCompania = P.IDCompania"
        sSQLCadena &= " AND C.IDProducto = P.IDProducto"
        sSQLCadena &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        If IDBodega <> 0 Then
            sSQLCadena &= " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            sSQLCadena &= " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDUbicacion <> 0 Then
            sSQLCadena &= " AND C.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDEstadoCalidad <> Nothing Then
            sSQLCadena &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad.ToString(), "'", "''") & "'"
        End If
        If IDContenedor <> Nothing Then
            sSQLCadena &= " AND C.IDContenedor = '" & Replace(IDContenedor.ToString(), "'", "''") & "'"
        End If
        sSQLCadena &= " ORDER BY C.IDConjunto"
        Return sSQLCadena
    End Function

    ''' <summary>
    ''' The per-conjunto counterpart of the picking totals: only conjuntos with no task or with a
    ''' task of type 5. It returns the fabrication date instead of expiry and lots.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaBuscaLocalidadConjuntoParaSurtir() As String
        ' Creando cadena de Instrucción SQL

        Dim sSQLCadena As String = "SELECT C.IDConjunto Pallet, C.IDProducto + ' ' + P.Nombre Producto,"
        sSQLCadena &= " C.IDDocumentoIngreso DocumentoIngreso, C.IDEstadoCalidad + ' ' + EC.Nombre EstadoCalidad,"
        sSQLCadena &= " C.CajaXConjunto, C.UnidadXCaja, C.Cantidad, C.FechaFabricacion"
        sSQLCadena &= " FROM Conjunto C, Producto P, EstadoCalidad EC"
        sSQLCadena &= " WHERE C.IDCompania = P.IDCompania"
        sSQLCadena &= " AND C.IDProducto = P.IDProducto"
        sSQLCadena &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        sSQLCadena &= " AND (C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
        sSQLCadena &= " OR C.IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 5))"
        If IDBodega <> 0 Then
            sSQLCadena &= " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            sSQLCadena &= " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDUbicacion <> 0 Then
            sSQLCadena &= " AND C.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDEstadoCalidad <> Nothing Then
            sSQLCadena &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad.ToString(), "'", "''") & "'"
        End If
        sSQLCadena &= " ORDER BY C.IDConjunto"
        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Returns the id, quantity and location of pickable conjuntos for one exact warehouse,
    ''' company, product, quality state and location. None of these filters is optional, so a zero
    ''' IDUbicacion filters on location 0. A set IDConjunto narrows the result further to that
    ''' single conjunto.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDisponiblesParaSurtir() As String
        ' Creando cadena de Instrucción SQL
        Dim sSQLCadena As String = "SELECT IDConjunto, Cantidad, IDUbicacion"
        sSQLCadena &= " FROM Conjunto"
        sSQLCadena &= " WHERE (IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
        sSQLCadena &= " OR IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 5))"
        sSQLCadena &= " AND IDBodega = " & IDBodega.ToString()
        sSQLCadena &= " AND IDCompania = " & IDCompania.ToString()
        sSQLCadena &= " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sSQLCadena &= " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        sSQLCadena &= " AND IDUbicacion = " & IDUbicacion.ToString()
        If IDConjunto <> Nothing Then
            sSQLCadena &= "AND IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        End If
        ' Rows come back with the lowest LoteInterno first, so a caller that takes quantity in row
        ' order uses the lowest internal lot before the others.
        sSQLCadena &= " ORDER BY LoteInterno ASC"
        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Flexible search over conjuntos that carry a task of the given type or list. Every other
    ''' filter is optional, and a zero or Nothing value ignores it. Container, product and internal
    ''' lot match as prefixes through LIKE 'value%': IDProducto "AB" matches AB1 and AB200.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaTipoTareaConDetalle(ByVal cadOuter As String) As String
        ' Creando cadena de Instrucción SQL
        Dim sSQLCadena As String = "SELECT C.IDConjunto, C.IDBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso,"
        sSQLCadena &= " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida,"
        sSQLCadena &= " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        sSQLCadena &= " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        sSQLCadena &= " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar, U.NombreUbicacion"
        sSQLCadena &= " FROM ConjuntoTarea CT, Conjunto C "
        sSQLCadena &= " INNER JOIN Producto P ON P.IDCompania = C.IDCompania AND P.IDProducto = C.IDProducto "
        sSQLCadena &= " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        sSQLCadena &= " LEFT OUTER JOIN CriterioSurtido CS ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto "
        sSQLCadena &= " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        sSQLCadena &= " WHERE C.IDConjunto = CT.IDConjunto"
        If ListaTipoTarea = vbNullString Then
            sSQLCadena &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString()
        Else
            sSQLCadena &= " AND CT.IDTipoTarea IN (" & _ListaEnteros(ListaTipoTarea) & ")"
        End If
        sSQLCadena &= " AND C.IDCompania = P.IDCompania"
        sSQLCadena &= " AND C.IDProducto = P.IDProducto"
        ' IDConjunto may hold several ids already separated by ','. _ListaCadenas escapes each id,
        ' and the surrounding quotes here complete the list, so A','B becomes IN ('A','B').
        If IDConjunto <> Nothing Then
            sSQLCadena &= " AND C.IDConjunto IN ('" & _ListaCadenas(IDConjunto) & "')"
        End If
        If IDBodega <> 0 Then
            sSQLCadena &= " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            sSQLCadena &= " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDTipoContenedor <> 0 Then
            sSQLCadena &= " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString()
        End If
        If IDContenedor <> Nothing Then
            sSQLCadena &= " AND C.IDContenedor LIKE '" & Replace(IDContenedor, "'", "''") & "%'"
        End If
        If IDDocumentoIngreso <> Nothing Then
            sSQLCadena &= " AND C.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        End If
        If IDDetalleIngreso <> 0 Then
            sSQLCadena &= " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString()
        End If
        If IDProducto <> Nothing Then
            sSQLCadena &= " AND C.IDProducto LIKE '" & Replace(IDProducto, "'", "''") & "%'"
        End If
        If IDUbicacion <> 0 Then
            sSQLCadena &= " AND C.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDEstadoCalidad <> Nothing Then
            sSQLCadena &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If
        If LoteInterno <> Nothing Then
            sSQLCadena &= " AND C.LoteInterno LIKE '" & Replace(LoteInterno, "'", "''") & "%'"
        End If
        If IDDestino <> Nothing Then
            sSQLCadena &= " AND C.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        ' Without both a column and a direction, the order falls back to IDConjunto. The direction
        ' is reduced to one of two keywords: " desc " after trimming and upper-casing gives DESC,
        ' and anything else gives ASC, so no other text from TipoOrdena reaches the SQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQLCadena &= " ORDER BY C.IDConjunto"
        Else
            Dim direccion As String = "ASC"
            If TipoOrdena.ToString().Trim().ToUpperInvariant() = "DESC" Then
                direccion = "DESC"
            End If
            ' The column name passes through _ColumnaOrden, so "C.Cantidad" is emitted as
            ' [C].[Cantidad] ASC or DESC.
            sSQLCadena &= " ORDER BY " & _ColumnaOrden(CampoOrdena.ToString()) & " " & direccion
        End If
        Return sSQLCadena
    End Function

    ''' <summary>
    ''' Each comma-separated item is trimmed, parsed as an Integer and written back, so " 7, 08"
    ''' yields "7,8". An empty item, such as one left by a trailing comma, throws a FormatException.
    ''' A value beyond Integer range throws an OverflowException. In both cases no string is
    ''' returned. Callers only reach this helper after checking that the list is not empty.
    ''' </summary>
    Private Function _ListaEnteros(ByVal lista As String) As String
        Dim partes As String() = lista.Split(","c)
        For i As Integer = 0 To partes.Length - 1
            partes(i) = Integer.Parse(partes(i).Trim()).ToString()
        Next
        Return String.Join(",", partes)
    End Function

    ''' <summary>
    ''' Splits on the three-character separator ',' instead of a plain comma, so commas inside a
    ''' value survive. Each piece has its single quotes doubled and is rejoined with the same
    ''' separator. Example: A','O'B gives the pieces A and O'B, which become A','O''B and read as
    ''' two literals inside IN ('...'). A value with no separator stays one piece.
    ''' </summary>
    Private Function _ListaCadenas(ByVal lista As String) As String
        Dim partes As String() = lista.Split(New String() {"','"}, StringSplitOptions.None)
        For i As Integer = 0 To partes.Length - 1
            partes(i) = Replace(partes(i), "'", "''")
        Next
        Return String.Join("','", partes)
    End Function

    ''' <summary>
    ''' Splits a possibly qualified name on dots and wraps each part in square brackets, doubling
    ''' any ] inside, so each part is read as a single identifier. Example: "C.Cantidad" becomes
    ''' [C].[Cantidad], and "a]b" becomes [a]]b]. A name that contains a dot within one part is
    ''' split at that dot.
    ''' </summary>
    Private Function _ColumnaOrden(ByVal campo As String) As String
        Dim partes As String() = campo.Split("."c)
        For i As Integer = 0 To partes.Length - 1
            partes(i) = "[" & partes(i).Trim().Replace("]", "]]") & "]"
        Next
        Return String.Join(".", partes)
    End Function

End Class
