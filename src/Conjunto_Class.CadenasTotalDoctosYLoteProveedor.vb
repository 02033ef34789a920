' Builds SQL SELECT text for conjunto queries, reading the class's filter properties (bodega,
' compañía, producto, lotes, fechas, ordering fields) and never executing anything itself. The
' totals path runs _ControlaCreaCadenaTotalDoctosSF, which calls _CreaCadenaTotalDoctosSF and, for
' destination-grouped options, appends a UNION ALL branch from _CreaCadenaTotalDoctosSFDI before
' adding one ORDER BY. Those builders rely on _CreaProyeccionConjuntos and _CreaAgrupadoConjuntos
' for the SELECT list and GROUP BY, so each option value must yield a matching pair. The remaining
' functions each return a standalone listing or sum filtered by location, product or lot. String
' filters are embedded with single quotes doubled.
Imports System.Data.SqlClient
Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class

#Region " Campos Privados "

#End Region

#Region " Procedimientos Privados "

    ''' <summary>
    ''' Sums quantity, weight times quantity and volume times quantity per group, using the SELECT
    ''' list and GROUP BY from the helper calls. Each filter property equal to 0 or Nothing is
    ''' skipped, so an instance with no filters set totals everything left after the fixed joins. No
    ''' ORDER BY is added, because the caller may append a UNION ALL branch first.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctosSF(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim cad As String

        cad = _CreaProyeccionConjuntos(OpcionConsulta)
        cad += " SUM(" & FtoCampoCantidad("C.Cantidad") & ") AS Cantidad, "
        cad += " SUM(" & FtoCampoCantidad("P.Peso") & " * " & FtoCampoCantidad("C.Cantidad") & ") AS Peso, "
        cad += " SUM(" & FtoCampoCantidad("P.Volumen") & " * " & FtoCampoCantidad("C.Cantidad") & ") AS Volumen "

        ' Comma-joined tables are linked in the WHERE clause further down, while the detail,
        ' conjunto and product tables use explicit joins.
        cad += " FROM Origen O, TipoProducto TP, LineaVenta LV, DocumentoIngreso DI "
        ' For the two destination-grouped options, the INNER JOIN drops documents with no destino.
        ' Other options keep them, with D columns left null.
        If OpcionConsulta = Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino Or OpcionConsulta = Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto Then
            cad += " INNER JOIN Destino AS D ON DI.IDDestino = D.IDDestino "
        Else
            cad += " LEFT JOIN Destino AS D ON DI.IDDestino = D.IDDestino "
        End If
        cad += " INNER JOIN DetalleIngreso AS DetI ON DetI.IDDocumentoIngreso = DI.IDDocumentoIngreso "
        cad += " INNER JOIN Conjunto AS C ON C.IDDocumentoIngreso = DetI.IDDocumentoIngreso AND C.IDDetalleIngreso = DetI.IDDetalleIngreso "
        cad += " INNER JOIN Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto "
        ' A _TipoConsulta of 0 keeps detail lines that have no matching transaction row. Any other
        ' value requires a match and a received quantity above zero.
        If _TipoConsulta = 0 Then
            cad += " LEFT JOIN "
            ' When both dates equal the default Date value, the unparameterised view is read. If
            ' either date is set, the table function receives both, including any that is still
            ' unset.
            If FechaInicial = #12:00:00 AM# And FechaFinal = #12:00:00 AM# Then
                cad += " vTransDetalleIngresoAgrupadoDetalle AS TDetI "
            Else
                cad += " fTransDetalleIngresoAgrupadoDetalle("
                cad = cad & FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
            End If
            cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso "
        Else
            cad += " INNER JOIN "
            If FechaInicial = #12:00:00 AM# And FechaFinal = #12:00:00 AM# Then
                cad += " vTransDetalleIngresoAgrupadoDetalle AS TDetI "
            Else
                cad += " fTransDetalleIngresoAgrupadoDetalle("
                cad = cad & FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
            End If
            cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso "
            cad += " AND DetI.CantidadRecibida > 0 "
        End If
        cad += " LEFT JOIN DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto "
        cad += " LEFT JOIN GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto "
        cad += " LEFT JOIN FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto "

        cad += " WHERE DI.IDOrigen = O.IDOrigen "
        ' Only transaction type 1 rows from TDetI are counted.
        cad += " AND TDetI.IDTipoTransaccion = 1 "
        cad += " AND P.IDTipoProducto = TP.IDTipoProducto "
        cad += " AND P.IDLineaVenta = LV.IDLineaVenta "
        ' Conjuntos that have a task of type 1 in ConjuntoTarea are left out of every total.
        cad += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 1) "
        If IDBodega <> 0 Then cad &= " AND C.IDBodega = " & IDBodega.ToString & " "
        If IDCompania <> 0 Then cad &= " AND C.IDCompania = " & IDCompania.ToString & " "
        ' In Visual Basic, a String compared with Nothing treats Nothing as empty, so both Nothing
        ' and "" count as unset here.
        If IDDocumentoIngreso <> Nothing Then cad &= " AND DI.IDdocumentoIngreso= '" & Replace(IDDocumentoIngreso, "'", "''") & "' "
        If IDOrigen <> Nothing Then cad &= " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "' "
        If IDDestino <> Nothing Then cad &= " AND C.IDDestino = '" & Replace(IDDestino, "'", "''") & "' "
        If IDEstadoCalidad <> Nothing Then cad &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "' "
        If IDProducto <> Nothing Then cad &= " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "' "
        ' The two date conditions form a half-open range: a row stamped exactly at FechaFinal is
        ' excluded, while one at FechaInicial is included.
        If FechaInicial <> Nothing Then cad &= " AND TDetI.FechaHoraMin >= " & FormateaFecha(FechaInicial) & " "
        If FechaFinal <> Nothing Then cad &= " AND TDetI.FechaHoraMin < " & FormateaFecha(FechaFinal) & " "
        If IDTipoProducto <> 0 Then cad &= " AND P.IDTipoProducto = " & IDTipoProducto.ToString & " "
        If IDDivisionProducto <> 0 Then cad &= " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString & " "
        If IDGrupoProducto <> 0 Then cad &= " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString & " "
        If IDFamiliaProducto <> 0 Then cad &= " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString & " "
        If IDLineaVenta <> 0 Then cad &= " AND P.IDLineaVenta = " & IDLineaVenta.ToString & " "

        ' The grouping comes from the same option value that produced the projection, so the
        ' aggregated and grouped columns stay consistent.
        cad += _CreaAgrupadoConjuntos(OpcionConsulta)
        Return cad
    End Function

    ''' <summary>
    ''' Computes the same three totals, but from the distribution rows in DistribucionIngreso. A
    ''' conjunto is counted only when its document, detail line, destino and bodega all match a
    ''' distribution row. Destino is always required here through the WHERE equality, and the
    ''' transaction source is also matched on C.IDDestino, so totals are split per destination.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctosSFDI(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim cad As String
        cad = _CreaProyeccionConjuntos(OpcionConsulta)
        cad += " SUM(" & FtoCampoCantidad("C.Cantidad") & ") as Cantidad, "
        cad += " SUM(" & FtoCampoCantidad("P.Peso") & " * " & FtoCampoCantidad("C.Cantidad") & ") as Peso, "
        cad += " SUM(" & FtoCampoCantidad("P.Volumen") & " * " & FtoCampoCantidad("C.Cantidad") & ") as Volumen "
        cad += " FROM DocumentoIngreso DI, Origen O, Destino D, "
        cad += " TipoProducto TP, LineaVenta LV, DistribucionIngreso DDI, Conjunto C "
        cad += " INNER JOIN Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto "
        cad += " LEFT JOIN DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto "
        cad += " LEFT JOIN GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto "
        cad += " LEFT JOIN FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto "
        ' This join comes after the product and catalogue joins. The TDetI join below refers to
        ' DetI, so it has to stay after this line.
        cad += " INNER JOIN DetalleIngreso AS DetI ON C.IDDocumentoIngreso = DetI.IDDocumentoIngreso AND C.IDDetalleIngreso = DetI.IDDetalleIngreso "
        ' Same rule as the non-distribution builder: 0 gives an outer join, and any other value
        ' requires a transaction match and a received quantity above zero.
        If _TipoConsulta = 0 Then
            cad += " LEFT JOIN "
            If FechaInicial = #12:00:00 AM# And FechaFinal = #12:00:00 AM# Then
                cad += " vTransDetalleIngresoAgrupadoDetalleDI AS TDetI "
            Else
                cad += " fTransDetalleIngresoAgrupadoDetalleDI("
                cad = cad & FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") as TDetI  "
            End If
            cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso AND C.IDDestino = TDetI.IDDestino "
        Else
            cad += " INNER JOIN "
            If FechaInicial = #12:00:00 AM# And FechaFinal = #12:00:00 AM# Then
                cad += " vTransDetalleIngresoAgrupadoDetalleDI AS TDetI "
            Else
                cad += " fTransDetalleIngresoAgrupadoDetalleDI("
                cad = cad & FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") as TDetI  "
            End If
            cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso AND C.IDDestino = TDetI.IDDestino AND DetI.CantidadRecibida > 0 "
        End If
        ' The comma-joined tables listed in FROM are tied to the conjunto here. Removing any of
        ' these equalities would multiply rows and inflate the sums.
        cad += " WHERE DetI.IDDocumentoIngreso = DI.IDDocumentoIngreso "
        cad += " AND DI.IDOrigen = O.IDOrigen "
        cad += " AND C.IDDestino = D.IDDestino "
        cad += " AND C.IDDocumentoIngreso = DDI.IDDocumentoIngreso "
        cad += " AND C.IDDetalleIngreso = DDI.IDDetalleIngreso "
        cad += " AND C.IDDestino = DDI.IDDestino "
        cad += " AND C.IDBodega = DDI.IDBodega "
        ' The filters from here on mirror _CreaCadenaTotalDoctosSF, so both halves of a UNION ALL
        ' see the same restrictions.
        cad += " AND TDetI.IDTipoTransaccion = 1 "
        cad += " AND P.IDTipoProducto = TP.IDTipoProducto "
        cad += " AND P.IDLineaVenta = LV.IDLineaVenta "
        cad += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 1) "
        If IDBodega <> 0 Then cad &= " AND C.IDBodega = " & IDBodega.ToString & " "
        If IDCompania <> 0 Then cad &= " AND C.IDCompania = " & IDCompania.ToString & " "
        If IDDocumentoIngreso <> Nothing Then cad &= " AND DI.IDdocumentoIngreso= '" & Replace(IDDocumentoIngreso, "'", "''") & "' "
        If IDOrigen <> Nothing Then cad &= " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "' "
        If IDDestino <> Nothing Then cad &= " AND C.IDDestino = '" & Replace(IDDestino, "'", "''") & "' "
        If IDEstadoCalidad <> Nothing Then cad &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "' "
        If IDProducto <> Nothing Then cad &= " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "' "
        If FechaInicial <> Nothing Then cad &= " AND TDetI.FechaHoraMin >= " & FormateaFecha(FechaInicial)
        If FechaFinal <> Nothing Then cad &= " AND TDetI.FechaHoraMin < " & FormateaFecha(FechaFinal) & " "
        If IDTipoProducto <> 0 Then cad &= " AND P.IDTipoProducto = " & IDTipoProducto.ToString & " "
        If IDDivisionProducto <> 0 Then cad &= " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString & " "
        If IDGrupoProducto <> 0 Then cad &= " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString & " "
        If IDFamiliaProducto <> 0 Then cad &= " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString & " "
        If IDLineaVenta <> 0 Then cad &= " AND P.IDLineaVenta = " & IDLineaVenta.ToString & " "
        cad += _CreaAgrupadoConjuntos(OpcionConsulta)
        Return cad
    End Function

    ''' <summary>
    ''' Produces the final totals query. For the two destination-grouped options, the result is a
    ''' UNION ALL of direct ingreso totals and distribution totals, under a single ORDER BY for the
    ''' whole union.
    ''' </summary>
    Private Function _ControlaCreaCadenaTotalDoctosSF(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim cad As String
        cad = _CreaCadenaTotalDoctosSF(OpcionConsulta, cadOuter)
        ' UNION ALL keeps duplicate rows, so a conjunto can contribute to both branches when it
        ' appears in each source.
        If OpcionConsulta = Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino Or OpcionConsulta = Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto Then
            cad += " UNION ALL "
            ' The option is switched to its Distribucion counterpart so the second branch gets its
            ' own projection and grouping. UNION ALL requires both branches to return the same
            ' number and compatible types of columns. The parameter is ByVal, so the caller's
            ' value is unchanged.
            If OpcionConsulta = Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino Then
                OpcionConsulta = Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoDistribucion
            Else
                OpcionConsulta = Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProductoDistribucion
            End If
            cad += _CreaCadenaTotalDoctosSFDI(OpcionConsulta, cadOuter)
        End If

        ' If either ordering property is unset, the query sorts by document. Both must be set for
        ' _CreaOrdenamiento to be used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cad += " ORDER BY DI.IDDocumentoIngreso"
        Else
            cad += " ORDER BY " & _CreaOrdenamiento(CampoOrdena.ToString, TipoOrdena.ToString)
        End If
        Return cad
    End Function

    ''' <summary>
    ''' Lists conjuntos available for an adjustment of one product and quality state in one bodega
    ''' and compañía. These four filters are always applied, with no zero or Nothing check.
    ''' Locations must have use 1 or 2, IDBloqueo 1 and an IDEstadoUbicacion below 3.
    ''' </summary>
    Private Function _CreaCadenaSeleccionDisponibleAjustar() As String
        Dim cad As String
        cad = "SELECT C.IDConjunto,C.Cantidad,C.IDUbicacion,U.IDUsoUbicacion"
        cad += " FROM Conjunto C, Ubicacion U"
        cad += " WHERE C.IDBodega = U.IDBodega"
        cad += " AND   C.IDUbicacion = U.IDUbicacion"
        ' A conjunto qualifies if it has no task at all or if it has a type 5 task. One that also
        ' carries other task types still passes through the second branch.
        cad += " AND (C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
        cad += " OR C.IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea = 5))"
        cad += " AND U.IDUsoUbicacion in (1,2)"
        cad &= " AND C.IDBodega = " & IDBodega.ToString
        cad &= " AND C.IDCompania = " & IDCompania.ToString
        cad &= " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        cad &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        cad += " AND (U.IDBloqueo = 1 AND U.IDEstadoUbicacion < 3)"
        ' IDUbicacion 0 means any location.
        If IDUbicacion <> 0 Then
            cad += " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If
        ' Use 2 sorts before use 1, and within each use the lowest LoteInterno comes first.
        cad += " ORDER BY U.IDUsoUbicacion DESC, LoteInterno ASC"
        Return cad
    End Function

    ''' <summary>
    ''' Returns one row per location that holds the product, with a readable label. For example,
    ''' ubicación 15 in pasillo "A", lado 2, X 3, Y 4 gives "15-A-L2-X3-Y4". NOLOCK reads without
    ''' taking shared locks, so uncommitted rows may appear. GROUP BY removes the duplicates that
    ''' several conjuntos in the same location would produce.
    ''' </summary>
    Private Function _CreaCadenaSeleccionUbicacionPorProducto() As String
        Dim cad As String
        cad = "SELECT Cast(U.IDUbicacion as VarChar(15))+'-'+P.Nombre+'-L'+Cast(U.IDLado as VarChar(15))+'-X'+Cast(U.PosX as VarChar(15))+'-Y'+Cast(U.PosY as VarChar(15)) IDUbicacion" &
                "   ,P.Nombre Pasillo,U.IDLado,U.PosX,U.PosY" &
                " FROM Conjunto C(NOLOCK)" &
                "       Inner Join Ubicacion U(NOLOCK)On C.IDBodega=U.IDBodega And C.IDUbicacion=U.IDUbicacion" &
                "       Inner Join Pasillo P(NOLOCK)On P.IDBodega=U.IDBodega And P.IDPasillo=U.IDPasillo" &
                " WHERE C.IDBodega = " & IDBodega.ToString &
                " AND C.IDCompania = " & IDCompania.ToString &
                " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'" &
                " Group By U.IDUbicacion,P.Nombre,U.IDLado,U.PosX,U.PosY" &
                " ORDER BY U.IDUbicacion Asc"
        Return cad
    End Function

    ''' <summary>
    ''' Returns full conjunto rows for one supplier lot, with bodega name, product name, location
    ''' details and destino name. The LEFT OUTER JOINs keep conjuntos without a location or destino,
    ''' with those columns null. LoteProveedor is always applied, so an unset lot matches only an
    ''' empty lot value. Compañía, bodega, ubicación and quality state are optional.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorLoteProveedor() As String
        Dim cad As String
        cad = "SELECT IDConjunto, C.IDBodega, B.Nombre as NombreBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso, "
        cad += " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida, "
        cad += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, "
        cad += " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto, "
        cad += " C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion "
        cad += " FROM Producto P,Bodega B, Conjunto C "
        cad += " LEFT OUTER JOIN Ubicacion U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion "
        cad += " LEFT OUTER JOIN Destino D ON C.IDDestino = D.IDDestino "
        cad += " WHERE C.IDCompania = P.IDCompania "
        cad += " AND C.IDProducto = P.IDProducto "
        cad += " AND C.IDBodega = B.IDBodega "
        If IDCompania <> 0 Then cad &= " AND C.IDCompania = " & IDCompania.ToString
        If IDBodega <> 0 Then cad &= " AND C.IDBodega = " & IDBodega.ToString
        cad &= " AND C.LoteProveedor ='" & Replace(LoteProveedor, "'", "''") & "'"
        If IDUbicacion <> 0 Then
            cad += " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If
        If IDEstadoCalidad <> Nothing Then cad &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        cad += " ORDER BY IDConjunto,C.IDUbicacion"
        Return cad
    End Function

    ''' <summary>
    ''' Same columns and filters as _CreaCadenaSeleccionaPorLoteProveedor, restricted to conjuntos
    ''' whose IDConjunto equals their own IDContenedor.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorLoteProveedorExtraccion() As String
        Dim cad As String
        cad = "SELECT IDConjunto, C.IDBodega, B.Nombre as NombreBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso,"
        cad += " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida,"
        cad += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        cad += " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        cad += " C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion"
        cad += " FROM Producto P,Bodega B, Conjunto C "
        cad += " LEFT OUTER JOIN Ubicacion U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion "
        cad += " LEFT OUTER JOIN Destino D ON C.IDDestino = D.IDDestino "
        cad += " WHERE C.IDCompania = P.IDCompania "
        cad += " AND C.IDProducto = P.IDProducto "
        cad += " AND C.IDBodega = B.IDBodega "
        ' Rows belonging to another container are excluded by this self-comparison.
        cad += " AND C.IDConjunto =C.IDContenedor  "
        If IDCompania <> 0 Then cad &= " AND C.IDCompania = " & IDCompania.ToString
        If IDBodega <> 0 Then cad &= " AND C.IDBodega = " & IDBodega.ToString
        cad &= " AND C.LoteProveedor ='" & Replace(LoteProveedor, "'", "''") & "'"
        If IDUbicacion <> 0 Then
            cad += " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If
        If IDEstadoCalidad <> Nothing Then cad &= " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        cad += " ORDER BY IDConjunto,C.IDUbicacion"
        Return cad
    End Function

    ''' <summary>
    ''' Lists container-level conjuntos (IDConjunto equal to IDContenedor) of one supplier lot in
    ''' one location. Both lot and location are always applied, so IDUbicacion 0 matches only
    ''' location 0. There is no compañía or bodega filter. Rows are sorted by location, then
    ''' conjunto.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorLoteProveedorParaDistribuir() As String
        Dim cad As String
        cad = "SELECT IDConjunto, C.IDBodega, B.Nombre as NombreBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso," &
                " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida," &
                " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad," &
                " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto," &
                " C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion" &
                " FROM Producto P,Bodega B, Conjunto C " &
                " LEFT OUTER JOIN Ubicacion U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion " &
                " LEFT OUTER JOIN Destino D ON C.IDDestino = D.IDDestino " &
                " WHERE C.IDCompania = P.IDCompania" &
                " AND C.IDProducto = P.IDProducto " &
                " AND C.IDBodega = B.IDBodega " &
                " AND C.IDConjunto =C.IDContenedor " &
                " AND C.LoteProveedor ='" & Replace(LoteProveedor, "'", "''") & "'" &
                " AND C.IDUbicacion = " & IDUbicacion.ToString &
                " ORDER BY C.IDUbicacion, IDConjunto"
        Return cad
    End Function

    ''' <summary>
    ''' Totals the quantity of one supplier lot in one location across all companies and bodegas,
    ''' reading with NOLOCK. SUM returns NULL, not 0, when no row matches.
    ''' </summary>
    Private Function _CreaCadenaSumaPorLoteProveedorParaDistribuir() As String
        Dim cad As String
        cad = "SELECT SUM(C.Cantidad)Cantidad" &
                " FROM Conjunto C(NOLOCK)" &
                " WHERE C.LoteProveedor ='" & Replace(LoteProveedor, "'", "''") & "'" &
                " AND C.IDUbicacion = " & IDUbicacion.ToString
        Return cad
    End Function


    ''' <summary>
    ''' Same columns as the distribution listing but keyed on LoteFabricante. It has no
    ''' container-level restriction, so every conjunto of that manufacturer lot in the location is
    ''' returned. LoteFabricante.ToString is quote-escaped before embedding.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaParaDistribuir() As String
        Dim cad As String
        cad = "SELECT IDConjunto, C.IDBodega, B.Nombre as NombreBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso," &
                " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida," &
                " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad," &
                " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto," &
                " C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion" &
                " FROM Producto P,Bodega B, Conjunto C " &
                " LEFT OUTER JOIN Ubicacion U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion " &
                " LEFT OUTER JOIN Destino D ON C.IDDestino = D.IDDestino " &
                " WHERE C.IDCompania = P.IDCompania " &
                " AND C.IDProducto = P.IDProducto " &
                " AND C.IDBodega = B.IDBodega " &
                " AND C.LoteFabricante = '" & Replace(LoteFabricante.ToString, "'", "''") & "'" &
                " AND C.IDUbicacion = " & IDUbicacion.ToString &
                " ORDER BY C.IDUbicacion, IDConjunto"
        Return cad
    End Function

#End Region

End Class
