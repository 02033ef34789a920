' Builds SQL SELECT strings for shipment details: picked quantities per output document, grouped
' by product, by set or by container, plus lists of shipment details that are pending load,
' pending consolidated picking or eligible for automatic picking. The builders join the tables
' with fixed conditions, then add filters from instance properties such as IDBodega, IDCompania,
' FechaInicial, FechaFinal, IDAnden and IDEmbarque. Most of them finish with _ClausulaOrden, which
' checks the caller's sort column and direction before appending them. The container query is
' built from the V and H builders joined by UNION ALL, and its single ORDER BY is added only after
' both halves, because neither half carries one. None of these methods runs the SQL; each returns
' the text to its caller.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class

#Region "Secuencia de Surtido"
    ''' <summary>
    ''' Uses CampoOrdena and TipoOrdena only when both are set, the direction trims and upper-cases
    ''' to ASC or DESC, and the field is a plain identifier with at most one qualifier; otherwise it
    ''' uses the default. Example: field " DS.DocumentoReferencia " with direction "desc" gives "
    ''' ORDER BY DS.DocumentoReferencia DESC", while "IDProducto; X" fails the pattern and falls
    ''' back. The default text is appended unchecked, so callers pass only constant text.
    ''' </summary>
    Private Function _ClausulaOrden(ByVal OrdenPredeterminado As String) As String
        ' Or evaluates both comparisons; if either property equals Nothing, the default order is
        ' used.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Return " ORDER BY " & OrdenPredeterminado
        End If
        Dim Campo As String = Me.CampoOrdena.ToString.Trim()
        Dim Tipo As String = Me.TipoOrdena.ToString.Trim().ToUpperInvariant()
        ' The pattern accepts "IDProducto" or "DetS.IDProducto" but rejects "a.b.c", spaces and
        ' commas, so a caller-supplied sort is limited to one column.
        If (Tipo <> "ASC" AndAlso Tipo <> "DESC") OrElse Not Regex.IsMatch(Campo, "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$") Then
            Return " ORDER BY " & OrdenPredeterminado
        End If
        Return " ORDER BY " & Campo & " " & Tipo
    End Function

    ''' <summary>
    ''' Produces one row per output document, shipment detail and product, with SUM(CantidadSurtida)
    ''' in CantidadP. The set columns are NULL so the column list and order match the set and
    ''' container builders.
    ''' </summary>
    Private Function _CreaAgrupadoPorProducto() As String
        Dim Sql As String
        Sql = "SELECT DetS.IDDocumentoSalida, DS.DocumentoReferencia,"
        Sql &= " DS.IDDestino, D.Nombre NombreDestino, DetS.IDEmbarque, DetS.IDDetalleEmbarque,"
        Sql &= " DetS.IDProducto, P.Nombre NombreProducto, SUM(DetS.CantidadSurtida) CantidadP, NULL IDConjunto, NULL CantidadC, NULL Embarques"
        ' Comma joins are inner joins: a picked line with no matching document, destination,
        ' shipment or product is left out of the sums.
        Sql &= " FROM DetalleSalida DetS, DocumentoSalida DS, Destino D, DetalleEmbarque DE, Embarque E, Producto P"
        Sql &= " WHERE DetS.IDDocumentoSalida = DS.IDDocumentoSalida"
        Sql &= " AND DetS.IDCompania = P.IDCompania"
        Sql &= " AND DetS.IDProducto = P.IDProducto"
        Sql &= " AND DS.IDDestino = D.IDDestino"
        Sql &= " AND DetS.IDEmbarque = DE.IDEmbarque"
        Sql &= " AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        Sql &= " AND DE.IDEmbarque = E.IDEmbarque"
        ' Every grouping builder in this region keeps only details whose DetalleEmbarque state is
        ' 7.
        Sql &= " AND DE.IDEstadoEmbarque IN (7)"
        ' The warehouse and company filters are added only when their text form is not Nothing.
        ' The values are concatenated without quotes, so they must render as numeric literals.
        If Me.IDBodega.ToString <> Nothing Then
            Sql &= " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania.ToString <> Nothing Then
            Sql &= " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        ' The start date is inclusive and the end date exclusive. With FechaInicial on day D and
        ' FechaFinal on day D+1, the query covers exactly day D. FormateaFecha supplies the date
        ' literal.
        If Me.FechaInicial <> Nothing Then
            Sql &= " AND E.FechaSurtido >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            Sql &= " AND E.FechaSurtido < " & FormateaFecha(Me.FechaFinal)
        End If
        ' The GROUP BY lists every non-aggregated column in the select list. A column added to the
        ' SELECT must also be added here, or the query will fail.
        Sql &= " GROUP BY DetS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre,"
        Sql &= " DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetS.IDProducto, P.Nombre"
        Sql &= _ClausulaOrden("DetS.IDDocumentoSalida")
        Return Sql
    End Function

    ''' <summary>
    ''' Same shape as the product query, but the quantity is SUM of HistTransConjunto.Cantidad for
    ''' transaction type 5, per set, placed in CantidadC, with CantidadP NULL.
    ''' </summary>
    Private Function _CreaAgrupadoPorConjunto() As String
        Dim Sql As String
        Sql = "SELECT DetS.IDDocumentoSalida, DS.DocumentoReferencia,"
        Sql &= " DS.IDDestino, D.Nombre NombreDestino, DetS.IDEmbarque, DetS.IDDetalleEmbarque,"
        Sql &= " DetS.IDProducto, P.Nombre NombreProducto, NULL CantidadP, H.IDConjunto, SUM(H.Cantidad) CantidadC, NULL Embarques"
        Sql &= " FROM DetalleSalida DetS, DocumentoSalida DS, Destino D, DetalleEmbarque DE, Embarque E, Producto P, HistTransConjunto H"
        Sql &= " WHERE DetS.IDDocumentoSalida = DS.IDDocumentoSalida"
        Sql &= " AND DetS.IDCompania = P.IDCompania"
        Sql &= " AND DetS.IDProducto = P.IDProducto"
        Sql &= " AND DS.IDDestino = D.IDDestino"
        Sql &= " AND DetS.IDEmbarque = DE.IDEmbarque"
        Sql &= " AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        ' The history row is matched on the three-part key document, detail and subdetail. A
        ' picked line with no type-5 history row produces no set row.
        Sql &= " AND DetS.IDDocumentoSalida = H.IDDocumentoSalida "
        Sql &= " AND DetS.IDDetalleSalida = H.IDDetalleSalida "
        Sql &= " AND DetS.IDSubdetalleSalida = H.IDSubdetalleSalida "
        Sql &= " AND DE.IDEmbarque = E.IDEmbarque"
        Sql &= " AND DE.IDEstadoEmbarque IN (7)"
        Sql &= " AND H.IDTipoTransaccion IN (5) "
        If Me.IDBodega.ToString <> Nothing Then
            Sql &= " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania.ToString <> Nothing Then
            Sql &= " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.FechaInicial <> Nothing Then
            Sql &= " AND E.FechaSurtido >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            Sql &= " AND E.FechaSurtido < " & FormateaFecha(Me.FechaFinal)
        End If
        Sql &= " GROUP BY DetS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre,"
        Sql &= " DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetS.IDProducto, P.Nombre, H.IDConjunto"
        Sql &= _ClausulaOrden("DetS.IDDocumentoSalida")
        Return Sql
    End Function

    ''' <summary>
    ''' Reads TransConjunto in two branches. The first covers sets that are their own container
    ''' (IDConjunto = IDContenedor), per product and set. The second rolls all other rows up by
    ''' container, with a NULL product, the name 'Multiproducto' and the container ID shown as
    ''' IDConjunto. Example: container C holding set S1 (product A, 3 units) and set S2 (product B,
    ''' 2 units) yields one row C, 'Multiproducto', CantidadC 5.
    ''' </summary>
    Private Function _CreaAgrupadoPorContenedorV() As String
        Dim Sql As String
        Sql = "SELECT DetS.IDDocumentoSalida, DS.DocumentoReferencia,"
        Sql &= " DS.IDDestino, D.Nombre NombreDestino, DetS.IDEmbarque, DetS.IDDetalleEmbarque,"
        Sql &= " DetS.IDProducto, P.Nombre NombreProducto, NULL CantidadP, TC.IDConjunto, SUM(TC.Cantidad) CantidadC, NULL Embarques"
        Sql &= " FROM DetalleSalida DetS, DocumentoSalida DS, Destino D, DetalleEmbarque DE, Embarque E, Producto P, TransConjunto TC"
        Sql &= " WHERE DetS.IDDocumentoSalida = DS.IDDocumentoSalida"
        Sql &= " AND DetS.IDCompania = P.IDCompania"
        Sql &= " AND DetS.IDProducto = P.IDProducto"
        Sql &= " AND DS.IDDestino = D.IDDestino"
        Sql &= " AND DetS.IDEmbarque = DE.IDEmbarque"
        Sql &= " AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        Sql &= " AND DetS.IDDocumentoSalida = TC.IDDocumentoSalida "
        Sql &= " AND DetS.IDDetalleSalida = TC.IDDetalleSalida "
        Sql &= " AND DetS.IDSubdetalleSalida = TC.IDSubdetalleSalida "
        Sql &= " AND DE.IDEmbarque = E.IDEmbarque"
        Sql &= " AND DE.IDEstadoEmbarque IN (7)"
        Sql &= " AND TC.IDTipoTransaccion IN (5) "
        Sql &= " AND TC.IDConjunto = TC.IDContenedor"
        If Me.IDBodega.ToString <> Nothing Then
            Sql &= " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania.ToString <> Nothing Then
            Sql &= " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.FechaInicial <> Nothing Then
            Sql &= " AND E.FechaSurtido >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            Sql &= " AND E.FechaSurtido < " & FormateaFecha(Me.FechaFinal)
        End If
        Sql &= " GROUP BY DetS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre,"
        Sql &= " DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetS.IDProducto, P.Nombre, TC.IDConjunto"
        ' UNION ALL keeps every row. The = and <> conditions make the two branches disjoint, so no
        ' transaction is counted twice. Rows where either ID is NULL satisfy neither condition and
        ' appear in neither branch.
        Sql &= " UNION ALL "
        Sql &= "SELECT DetS.IDDocumentoSalida, DS.DocumentoReferencia,"
        Sql &= " DS.IDDestino, D.Nombre NombreDestino, DetS.IDEmbarque, DetS.IDDetalleEmbarque,"
        ' UNION matches columns by position, so NULL IDProducto and the constant name keep this
        ' branch aligned with the first.
        Sql &= " NULL IDProducto, 'Multiproducto' NombreProducto, NULL CantidadP, TC.IDContenedor IDConjunto, SUM(TC.Cantidad) CantidadC, NULL Embarques"
        Sql &= " FROM DetalleSalida DetS, DocumentoSalida DS, Destino D, DetalleEmbarque DE, Embarque E, Producto P, TransConjunto TC"
        Sql &= " WHERE DetS.IDDocumentoSalida = DS.IDDocumentoSalida"
        Sql &= " AND DetS.IDCompania = P.IDCompania"
        Sql &= " AND DetS.IDProducto = P.IDProducto"
        Sql &= " AND DS.IDDestino = D.IDDestino"
        Sql &= " AND DetS.IDEmbarque = DE.IDEmbarque"
        Sql &= " AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        Sql &= " AND DetS.IDDocumentoSalida = TC.IDDocumentoSalida "
        Sql &= " AND DetS.IDDetalleSalida = TC.IDDetalleSalida "
        Sql &= " AND DetS.IDSubdetalleSalida = TC.IDSubdetalleSalida "
        Sql &= " AND DE.IDEmbarque = E.IDEmbarque"
        Sql &= " AND DE.IDEstadoEmbarque IN (7)"
        Sql &= " AND TC.IDTipoTransaccion IN (5) "
        Sql &= " AND TC.IDConjunto <> TC.IDContenedor"
        If Me.IDBodega.ToString <> Nothing Then
            Sql &= " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania.ToString <> Nothing Then
            Sql &= " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.FechaInicial <> Nothing Then
            Sql &= " AND E.FechaSurtido >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            Sql &= " AND E.FechaSurtido < " & FormateaFecha(Me.FechaFinal)
        End If
        Sql &= " GROUP BY DetS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre,"
        ' The second branch groups by container alone, so quantities from different products and
        ' sets inside one container add into one total.
        Sql &= " DetS.IDEmbarque, DetS.IDDetalleEmbarque, TC.IDContenedor"
        ' Ends without an ORDER BY because this text becomes an inner branch of the union built by
        ' _CreaAgrupadoPorContenedor.
        Return Sql
    End Function
    ''' <summary>
    ''' Mirrors _CreaAgrupadoPorContenedorV on HistTransConjunto, with the same two branches, the
    ''' same self-contained versus multiproduct split, and no ORDER BY.
    ''' </summary>
    Private Function _CreaAgrupadoPorContenedorH() As String
        Dim Sql As String
        Sql += "SELECT DetS.IDDocumentoSalida, DS.DocumentoReferencia,"
        Sql &= " DS.IDDestino, D.Nombre NombreDestino, DetS.IDEmbarque, DetS.IDDetalleEmbarque,"
        Sql &= " DetS.IDProducto, P.Nombre NombreProducto, NULL CantidadP, HTC.IDConjunto, SUM(HTC.Cantidad) CantidadC, NULL Embarques"
        Sql &= " FROM DetalleSalida DetS, DocumentoSalida DS, Destino D, DetalleEmbarque DE, Embarque E, Producto P, HistTransConjunto HTC"
        Sql &= " WHERE DetS.IDDocumentoSalida = DS.IDDocumentoSalida"
        Sql &= " AND DetS.IDCompania = P.IDCompania"
        Sql &= " AND DetS.IDProducto = P.IDProducto"
        Sql &= " AND DS.IDDestino = D.IDDestino"
        Sql &= " AND DetS.IDEmbarque = DE.IDEmbarque"
        Sql &= " AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        Sql &= " AND DetS.IDDocumentoSalida = HTC.IDDocumentoSalida "
        Sql &= " AND DetS.IDDetalleSalida = HTC.IDDetalleSalida "
        Sql &= " AND DetS.IDSubdetalleSalida = HTC.IDSubdetalleSalida "
        Sql &= " AND DE.IDEmbarque = E.IDEmbarque"
        Sql &= " AND DE.IDEstadoEmbarque IN (7)"
        Sql &= " AND HTC.IDTipoTransaccion IN (5) "
        Sql &= " AND HTC.IDConjunto = HTC.IDContenedor"
        If Me.IDBodega.ToString <> Nothing Then
            Sql &= " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania.ToString <> Nothing Then
            Sql &= " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.FechaInicial <> Nothing Then
            Sql &= " AND E.FechaSurtido >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            Sql &= " AND E.FechaSurtido < " & FormateaFecha(Me.FechaFinal)
        End If
        Sql &= " GROUP BY DetS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre,"
        Sql &= " DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetS.IDProducto, P.Nombre, HTC.IDConjunto"
        Sql &= " UNION ALL "
        Sql &= "SELECT DetS.IDDocumentoSalida, DS.DocumentoReferencia,"
        Sql &= " DS.IDDestino, D.Nombre NombreDestino, DetS.IDEmbarque, DetS.IDDetalleEmbarque,"
        Sql &= " NULL IDProducto, 'Multiproducto' NombreProducto, NULL CantidadP, HTC.IDContenedor IDConjunto, SUM(HTC.Cantidad) CantidadC, NULL Embarques"
        Sql &= " FROM DetalleSalida DetS, DocumentoSalida DS, Destino D, DetalleEmbarque DE, Embarque E, Producto P, HistTransConjunto HTC"
        Sql &= " WHERE DetS.IDDocumentoSalida = DS.IDDocumentoSalida"
        Sql &= " AND DetS.IDCompania = P.IDCompania"
        Sql &= " AND DetS.IDProducto = P.IDProducto"
        Sql &= " AND DS.IDDestino = D.IDDestino"
        Sql &= " AND DetS.IDEmbarque = DE.IDEmbarque"
        Sql &= " AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        Sql &= " AND DetS.IDDocumentoSalida = HTC.IDDocumentoSalida "
        Sql &= " AND DetS.IDDetalleSalida = HTC.IDDetalleSalida "
        Sql &= " AND DetS.IDSubdetalleSalida = HTC.IDSubdetalleSalida "
        Sql &= " AND DE.IDEmbarque = E.IDEmbarque"
        Sql &= " AND DE.IDEstadoEmbarque IN (7)"
        Sql &= " AND HTC.IDTipoTransaccion IN (5) "
        Sql &= " AND HTC.IDConjunto <> HTC.IDContenedor"
        If Me.IDBodega.ToString <> Nothing Then
            Sql &= " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania.ToString <> Nothing Then
            Sql &= " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.FechaInicial <> Nothing Then
            Sql &= " AND E.FechaSurtido >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            Sql &= " AND E.FechaSurtido < " & FormateaFecha(Me.FechaFinal)
        End If
        Sql &= " GROUP BY DetS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre,"
        Sql &= " DetS.IDEmbarque, DetS.IDDetalleEmbarque, HTC.IDContenedor"
        Return Sql
    End Function

    ''' <summary>
    ''' Joins the TransConjunto and HistTransConjunto builders into four SELECT branches. The ORDER
    ''' BY appended at the end applies to the whole combined result. Moving _ClausulaOrden into
    ''' either half would put an ORDER BY inside a union branch.
    ''' </summary>
    Private Function _CreaAgrupadoPorContenedor() As String
        Dim Sql As String
        Sql = _CreaAgrupadoPorContenedorV()
        Sql &= " UNION ALL "
        Sql &= _CreaAgrupadoPorContenedorH()
        Sql &= _ClausulaOrden("DetS.IDDocumentoSalida")
        Return Sql
    End Function

#End Region ' Secuencia de Surtido

#Region "Constructores"
    ''' <summary>
    ''' Lists shipment details marked CargaCamion = 'SI' whose state is 4, 5 or 6, together with
    ''' catalog names. CadenaOuter is called before the string is built; its result is not used
    ''' here.
    ''' </summary>
    Private Function CreaCadenaFaltanteCarga() As String
        Dim Sql As String
        CadenaOuter()
        Sql = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Sql &= " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        Sql &= " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Sql &= " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Sql &= " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Sql &= " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        Sql &= " DE.IDAnden, A.Nombre as NombreAnden,"
        Sql &= " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Sql &= " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Sql &= " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Sql &= " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Sql &= " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Sql &= " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Sql &= " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Sql &= " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Sql &= " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        ' The LEFT JOINs bind only to DetalleEmbarque DE, the last item in the comma-separated
        ' FROM list. That is why their ON clauses use DE columns only; an ON clause that uses E,
        ' EE or TA would not compile.
        Sql &= " FROM Embarque E, EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        ' Outer joins keep details that have no transport, dock, location or state catalog entry;
        ' those name columns come back NULL. EE and TA are inner joins, so a detail with no
        ' matching shipment state or grouping type is dropped.
        Sql &= " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Sql &= " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        Sql &= " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        Sql &= " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Sql &= " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Sql &= " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        Sql &= " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Sql &= " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Sql &= " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        Sql &= " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Sql &= " WHERE DE.IDEmbarque = E.IDEmbarque"
        Sql &= " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Sql &= " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        ' Unlike the grouping builders, warehouse and company are required here. Both are
        ' concatenated with no check, so they must be set before the call.
        Sql &= " AND E.IDBodega = " & Me.IDBodega.ToString
        Sql &= " AND E.IDCompania = " & Me.IDCompania.ToString
        Sql &= " AND DE.CargaCamion = 'SI'"
        Sql &= " AND DE.IDEstadoEmbarque >= 4 AND DE.IDEstadoEmbarque < 7"

        ' The dock filter applies only when IDAnden is nonzero. It repeats the warehouse on DE
        ' because a dock is identified by the pair (IDBodega, IDAnden).
        If Me.IDAnden <> 0 Then
            Sql &= " AND DE.IDBodega = " & Me.IDBodega.ToString
            Sql &= " AND DE.IDAnden = " & Me.IDAnden.ToString
        End If
        If Me.IDEmbarque <> Nothing Then
            ' IDEmbarque is compared as text, with single quotes doubled: O'X becomes 'O''X'.
            Sql &= " AND DE.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        End If
        ' The default order is two columns; it passes through because _ClausulaOrden does not
        ' check its fallback.
        Sql &= _ClausulaOrden("DE.IDEmbarque, DE.IDDetalleEmbarque")
        Return Sql
    End Function

    ''' <summary>
    ''' Same columns and joins as CreaCadenaFaltanteCarga, but it selects details with
    ''' AplicaSurtidoConsolidado = 'SI' and starts at state 3, so the states are 3, 4, 5 and 6.
    ''' </summary>
    Private Function CreaCadenaEmbarquesPorSurtirConsolidado() As String
        Dim Sql As String
        CadenaOuter()
        Sql = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Sql &= " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        Sql &= " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Sql &= " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Sql &= " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Sql &= " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        Sql &= " DE.IDAnden, A.Nombre as NombreAnden,"
        Sql &= " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Sql &= " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Sql &= " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Sql &= " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Sql &= " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Sql &= " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Sql &= " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Sql &= " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Sql &= " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        Sql &= " FROM Embarque E, EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        Sql &= " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Sql &= " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        Sql &= " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        Sql &= " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Sql &= " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Sql &= " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        Sql &= " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Sql &= " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Sql &= " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        Sql &= " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Sql &= " WHERE DE.IDEmbarque = E.IDEmbarque"
        Sql &= " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Sql &= " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        Sql &= " AND E.IDBodega = " & Me.IDBodega.ToString
        Sql &= " AND E.IDCompania = " & Me.IDCompania.ToString
        Sql &= " AND DE.AplicaSurtidoConsolidado = 'SI'"
        Sql &= " AND DE.IDEstadoEmbarque >= 3 AND DE.IDEstadoEmbarque < 7"

        If Me.IDAnden <> 0 Then
            Sql &= " AND DE.IDBodega = " & Me.IDBodega.ToString
            Sql &= " AND DE.IDAnden = " & Me.IDAnden.ToString
        End If
        If Me.IDEmbarque <> Nothing Then
            Sql &= " AND DE.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        End If
        Sql &= _ClausulaOrden("DE.IDEmbarque, DE.IDDetalleEmbarque")
        Return Sql
    End Function
    ''' <summary>
    ''' Returns shipment and detail keys with dock, warehouse and company for details in state 3, 4
    ''' or 5. A detail qualifies only if it has output lines whose document type is set to
    ''' SurteEmbarqueAutomatico = 'SI' for that warehouse and company, and also picking tasks in
    ''' state 4 or 5. No instance filter or ORDER BY is applied, so all warehouses and companies are
    ''' included.
    ''' </summary>
    Private Function _CreaCadenaEmbarquePorSurtirAutomatico() As String
        Dim Sql As String
        Sql = " select DE.IDEmbarque,DE.IDDetalleEmbarque,DE.IDanden,DE.IDbodega,E.IDCompania"
        Sql &= " from detalleembarque DE,Embarque E"
        Sql &= " where DE.IDembarque = E.IDEmbarque"
        Sql &= " and (DE.IDEstadoEmbarque >=3 and DE.idestadoEmbarque < 6)"
        ' The two-part key is matched by concatenating IDEmbarque with STR(IDDetalleEmbarque). STR
        ' pads to ten characters by default, so detail 3 becomes nine spaces and "3"; both sides
        ' use the same expression, so the padding lines up.
        Sql &= " and DE.idembarque+str(DE.IDDetalleEmbarque) in  (select  DetS.idembarque+str(DetS.IDDetalleEmbarque)"
        Sql &= " from detallesalida DetS, DocumentoSalida DS, ConfiguracionSurtido CS"
        Sql &= " where DetS.IDDocumentoSalida = DS.IDDocumentoSalida"
        Sql &= " and DS.IDBodega = CS.IDbodega"
        Sql &= " and DS.IDCompania = CS.IDCompania"
        Sql &= " AND DS.IDTipoSalida = CS.IDTipoSalida"
        Sql &= " AND CS.SurteEmbarqueAutomatico = 'SI'"
        ' Grouping inside the IN subquery only removes duplicate keys; it does not change which
        ' details match.
        Sql &= " group by  DetS.idembarque,DetS.IDDetalleEmbarque)"
        Sql &= " and DE.idembarque+str(DE.IDDetalleEmbarque) in  (select idembarque+str(IDDetalleEmbarque)"
        Sql &= " from detalletareasurtido "
        ' Only picking tasks in state 4 or 5 make a detail eligible.
        Sql &= " where idestadotarea in "
        Sql &= "(4,5)"
        Sql &= " Group by idembarque,IDDetalleEmbarque )"
        Return Sql
    End Function

#End Region 'Constructores
End Class
