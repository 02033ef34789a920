' Builds SQL queries over picking records and runs them through the connector returned by TipoDB.
' Each query either returns a DataSet or, for the key lookup, copies the found row into the
' entity's properties. The filters come from the entity's current property values, so callers must
' set those properties before calling any of these methods. Every query runs inside Comando when
' _EsTransaccion is set and on its own otherwise. Afterwards the connector's Err and ErrorStr are
' copied into _Err and _ErrorStr, and callers check _Err before using the result.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility


Partial Public Class RegistroSurtido_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Finds the picking rows whose packing label or master label equals the value held in
    ''' IDEmbarque. It searches both the live RegistroSurtido table and the HistRegistroSurtido
    ''' table, and adds product, destination and status names.
    ''' </summary>
    Private Function _SeleccionaDetalleEtiquetaEmpaque() As DataSet

        Dim SQLConnector As Object = TipoDB("strConnSQL")
        Dim Qy As String = ""

        ' ISNULL turns missing quantities into 0, so callers can add them up without null checks.
        ' The left joins keep a row even when its product, document, destination or status is
        ' missing; those name columns then come back null.
        Qy &= " SELECT R.IDProducto, P.Nombre Producto, ISNULL(R.CantidadCargada, 0) CantidadCargada, ISNULL(R.CantidadFaltante, 0) CantidadFaltante, ISNULL(R.CantidadSurtida, 0) CantidadSurtida, R.IDDocumentoSalida, D.IDDestino, D.Nombre Destino, R.IDEmbarque, ers.Nombre EstadoRegistroSurtido, ERS.IDEstadoRegistroSurtido"
        Qy &= " FROM RegistroSurtido AS R"
        Qy &= " LEFT JOIN Producto AS P ON R.IDCompania = P.IDCompania AND R.IDProducto = P.IDProducto"
        Qy &= " LEFT JOIN DocumentoSalida AS DS ON DS.IDDocumentoSalida = R.IDDocumentoSalida"
        Qy &= " LEFT JOIN Destino AS D ON DS.IDDestino = D.IDDestino"
        Qy &= " LEFT JOIN EstadoRegistroSurtido AS ERS On ERS.IDEstadoRegistroSurtido = R.IDEstadoRegistroSurtido"
        ' Single quotes are doubled so the label stays one SQL string literal, for example O'B
        ' becomes 'O''B'.
        Qy &= " WHERE EtiquetaEmpaque = '" & Replace(IDEmbarque, "'", "''") & "' OR EtiquetaMaestra = '" & Replace(IDEmbarque, "'", "''") & "' "
        ' UNION without ALL drops rows that are identical in both tables. The ORDER BY after the
        ' second SELECT sorts the combined result, putting rows in status order and then product
        ' order.
        Qy &= " UNION"
        Qy &= " SELECT R.IDProducto, P.Nombre Producto, ISNULL(R.CantidadCargada, 0) CantidadCargada, ISNULL(R.CantidadFaltante, 0) CantidadFaltante, ISNULL(R.CantidadSurtida, 0) CantidadSurtida, R.IDDocumentoSalida, D.IDDestino, D.Nombre Destino, R.IDEmbarque, ers.Nombre EstadoRegistroSurtido, ERS.IDEstadoRegistroSurtido"
        Qy &= " FROM HistRegistroSurtido AS R"
        Qy &= " LEFT JOIN Producto AS P ON R.IDCompania = P.IDCompania AND R.IDProducto = P.IDProducto"
        Qy &= " LEFT JOIN DocumentoSalida AS DS ON DS.IDDocumentoSalida = R.IDDocumentoSalida"
        Qy &= " LEFT JOIN Destino AS D ON DS.IDDestino = D.IDDestino"
        Qy &= " LEFT JOIN EstadoRegistroSurtido AS ERS On ERS.IDEstadoRegistroSurtido = R.IDEstadoRegistroSurtido"
        Qy &= " WHERE EtiquetaEmpaque = '" & Replace(IDEmbarque, "'", "''") & "' OR EtiquetaMaestra = '" & Replace(IDEmbarque, "'", "''") & "' "
        Qy &= " ORDER BY ERS.IDEstadoRegistroSurtido, R.IDProducto"

        ' Passing Comando makes the read take part in the caller's open transaction, so it sees
        ' rows that transaction has not yet committed.
        If _EsTransaccion Then
            _SeleccionaDetalleEtiquetaEmpaque = SQLConnector.SeleccionaDB(Qy, "RegistroSurtido", Comando)
        Else
            _SeleccionaDetalleEtiquetaEmpaque = SQLConnector.SeleccionaDB(Qy, "RegistroSurtido")
        End If

        _Err = SQLConnector.Err
        _ErrorStr = SQLConnector.ErrorStr

    End Function
    ''' <summary>
    ''' Loads the single record found by _SeleccionaLlave into this entity's properties, using the
    ''' first row only. A null column becomes Nothing.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim REGTable As DataTable
        Dim REGds As DataSet

        REGds = _SeleccionaLlave()

        ' When the lookup itself failed, _Err is already set by _SeleccionaLlave and the
        ' properties are left untouched.
        If Not _Err Then
            REGTable = REGds.Tables(0)

            If REGTable.Rows.Count > 0 Then

                IDCompania = IIf(REGTable.Rows(0).IsNull("IDCompania"), Nothing, REGTable.Rows(0)("IDCompania"))
                IDProducto = IIf(REGTable.Rows(0).IsNull("IDProducto"), Nothing, REGTable.Rows(0)("IDProducto"))
                IDUsuario = IIf(REGTable.Rows(0).IsNull("IDUsuario"), Nothing, REGTable.Rows(0)("IDUsuario"))
                IDEquipo = IIf(REGTable.Rows(0).IsNull("IDEquipo"), Nothing, REGTable.Rows(0)("IDEquipo"))
                IDEmbarque = IIf(REGTable.Rows(0).IsNull("IDEmbarque"), Nothing, REGTable.Rows(0)("IDEmbarque"))
                IDDetalleEmbarque = IIf(REGTable.Rows(0).IsNull("IDDetalleEmbarque"), Nothing, REGTable.Rows(0)("IDDetalleEmbarque"))
                IDBodega = IIf(REGTable.Rows(0).IsNull("IDBodega"), Nothing, REGTable.Rows(0)("IDBodega"))
                IDUbicacionActual = IIf(REGTable.Rows(0).IsNull("IDUbicacionActual"), Nothing, REGTable.Rows(0)("IDUbicacionActual"))
                CantidadSurtida = IIf(REGTable.Rows(0).IsNull("CantidadSurtida"), Nothing, REGTable.Rows(0)("CantidadSurtida"))
                IDEstadoRegistroSurtido = IIf(REGTable.Rows(0).IsNull("IDEstadoRegistroSurtido"), Nothing, REGTable.Rows(0)("IDEstadoRegistroSurtido"))
                EtiquetaMaestra = IIf(REGTable.Rows(0).IsNull("EtiquetaMaestra"), Nothing, REGTable.Rows(0)("EtiquetaMaestra"))
                EtiquetaEmpaque = IIf(REGTable.Rows(0).IsNull("EtiquetaEmpaque"), Nothing, REGTable.Rows(0)("EtiquetaEmpaque"))
                Peso = IIf(REGTable.Rows(0).IsNull("Peso"), Nothing, REGTable.Rows(0)("Peso"))
                IDEstadoCalidad = IIf(REGTable.Rows(0).IsNull("IDEstadoCalidad"), Nothing, REGTable.Rows(0)("IDEstadoCalidad"))
                IDTipoContenedor = IIf(REGTable.Rows(0).IsNull("IDTipoContenedor"), Nothing, REGTable.Rows(0)("IDTipoContenedor"))
                IDTipoLote = IIf(REGTable.Rows(0).IsNull("IDTipoLote"), Nothing, REGTable.Rows(0)("IDTipoLote"))
                Lote = IIf(REGTable.Rows(0).IsNull("Lote"), Nothing, REGTable.Rows(0)("Lote"))
                UnidadXCaja = IIf(REGTable.Rows(0).IsNull("UnidadXCaja"), Nothing, REGTable.Rows(0)("UnidadXCaja"))
                CajaXConjunto = IIf(REGTable.Rows(0).IsNull("CajaXConjunto"), Nothing, REGTable.Rows(0)("CajaXConjunto"))
                AsignaExistencias = IIf(REGTable.Rows(0).IsNull("AsignaExistencias"), Nothing, REGTable.Rows(0)("AsignaExistencias"))
                SurtidoInterno = IIf(REGTable.Rows(0).IsNull("SurtidoInterno"), Nothing, REGTable.Rows(0)("SurtidoInterno"))
                IDUbicacionDestino = IIf(REGTable.Rows(0).IsNull("IDUbicacionDestino"), Nothing, REGTable.Rows(0)("IDUbicacionDestino"))
                IDAnden = IIf(REGTable.Rows(0).IsNull("IDAnden"), Nothing, REGTable.Rows(0)("IDAnden"))
                CantidadCargada = IIf(REGTable.Rows(0).IsNull("CantidadCargada"), Nothing, REGTable.Rows(0)("CantidadCargada"))
                CantidadFaltante = IIf(REGTable.Rows(0).IsNull("CantidadFaltante"), Nothing, REGTable.Rows(0)("CantidadFaltante"))
                IDConjunto = IIf(REGTable.Rows(0).IsNull("IDConjunto"), Nothing, REGTable.Rows(0)("IDConjunto"))
                NumeroPaquete = IIf(REGTable.Rows(0).IsNull("NumeroPaquete"), Nothing, REGTable.Rows(0)("NumeroPaquete"))

            Else
                ' An empty result counts as an error too. The message lists the key values that
                ' were searched, so the failing record can be identified.
                _Err = True
                _ErrorStr = "Falta información en la entidad RegistroSurtido para"
                _ErrorStr &= " el IDDocumento,IDDetalleSalida,IDSubdetalleSalida,FechaHoraSurtido "
                _ErrorStr &= IDDocumentoSalida & "," & IDDetalleSalida.ToString & "," & IDSubDetalleSalida.ToString
                _ErrorStr &= FechaHoraSurtido.ToString

            End If
        End If

        ' The DataSet and table are disposed on every path, including the error paths, once the
        ' values have been copied out.
        If REGds IsNot Nothing Then
            REGds.Dispose()
            REGds = Nothing
        End If
        If REGTable IsNot Nothing Then
            REGTable.Dispose()
            REGTable = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Returns the picking rows filtered by output document and/or master label. With neither
    ''' filter set, every row in the table is returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim SQLConnector As Object = TipoDB("strConnSQL")
        Dim Qy As String

        Qy = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        Qy &= " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
        Qy &= " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
        Qy &= " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
        Qy &= " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
        Qy &= " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
        Qy &= " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
        Qy &= " CantidadCargada,CantidadFaltante,IDConjunto,NumeroPaquete"
        Qy &= " FROM RegistroSurtido(NOLOCK)"
        ' WHERE 1 = 1 lets each optional filter below start with AND, whichever filters are
        ' present.
        Qy &= " WHERE 1 = 1"
        ' VB treats a Nothing string as equal to an empty string here, so an empty value also
        ' skips the filter.
        If IDDocumentoSalida <> Nothing Then
            Qy &= " AND IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        End If
        If EtiquetaMaestra <> Nothing Then
            Qy &= " AND EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
        End If
        ' If either the sort column or the direction is missing, the default key order is used.
        ' The two values are added to the query as given, so CampoOrdena must be a valid column
        ' expression and TipoOrdena a direction such as ASC or DESC.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Qy &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,FechaHoraSurtido"
        Else
            Qy &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = SQLConnector.SeleccionaDB(Qy, "RegistroSurtido", Comando)
        Else
            _SeleccionaBuscaGeneral = SQLConnector.SeleccionaDB(Qy, "RegistroSurtido")
        End If
        _Err = SQLConnector.Err
        _ErrorStr = SQLConnector.ErrorStr
    End Function
    ''' <summary>
    ''' Returns picking rows in status 3 with product data, the weight picked and the user of the
    ''' matching set transaction. It accepts optional filters by user, document, label, label list
    ''' and product type.
    ''' </summary>
    Private Function _SeleccionaBuscaEmpacados() As DataSet
        Dim SQLConnector As Object = TipoDB("strConnSQL")
        Dim Qy As String

        ' DISTINCT collapses identical rows that the left join to TransConjunto can produce when
        ' several matching transaction rows give the same values.
        Qy = "SELECT DISTINCT RS.IDDocumentoSalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida," & vbCrLf
        Qy &= " RS.FechaHoraSurtido,RS.IDCompania,RS.IDProducto,RS.IDUsuario,RS.IDEquipo," & vbCrLf
        Qy &= " RS.IDEmbarque,RS.IDDetalleEmbarque,RS.IDBodega,RS.IDUbicacionActual," & vbCrLf
        Qy &= " RS.CantidadSurtida,RS.IDEstadoRegistroSurtido,RS.EtiquetaMaestra," & vbCrLf
        Qy &= " RS.EtiquetaEmpaque, RS.Peso, RS.Volumen,RS.IDEstadoCalidad," & vbCrLf
        Qy &= " RS.IDTipoContenedor,RS.IDTipoLote,RS.Lote,RS.UnidadXCaja,RS.CajaXConjunto," & vbCrLf
        Qy &= " RS.AsignaExistencias,RS.SurtidoInterno,RS.IDUbicacionDestino,RS.IDAnden," & vbCrLf
        Qy &= " RS.CantidadCargada,RS.CantidadFaltante,RS.IDConjunto,RS.NumeroPaquete," & vbCrLf
        ' The weight picked is the product's unit weight times the quantity picked. A null unit
        ' weight counts as 0. The cast rounds to two decimals, for example 0.125 × 3 = 0.375 gives
        ' 0.38.
        Qy &= " P.Nombre NombreProducto,P.EAN13,CAST(ISNULL(P.Peso,0)*RS.CantidadSurtida AS NUMERIC(16,2))PesoSurtido," & vbCrLf
        Qy &= " C.IDUsuario IDUsuarioTrans" & vbCrLf
        Qy &= " FROM RegistroSurtido AS RS(NOLOCK)" & vbCrLf
        Qy &= "   INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto" & vbCrLf
        ' The left join keeps rows that have no matching set transaction; IDUsuarioTrans is null
        ' for them.
        Qy &= "   LEFT JOIN TransConjunto AS C(NOLOCK)ON C.IDCompania=RS.IDCompania AND RS.IDConjunto=C.IDConjunto AND C.IDTipoTransaccion=42" & vbCrLf
        Qy &= " WHERE 1 = 1 AND RS.IDEstadoRegistroSurtido = 3 " & vbCrLf

        If IDUsuario <> Nothing Then
            Qy &= " AND RS.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'" & vbCrLf
        End If
        If IDDocumentoSalida <> Nothing Then
            Qy &= " AND RS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'" & vbCrLf
        End If
        If EtiquetaEmpaque <> Nothing Then
            ' The value in EtiquetaEmpaque is compared with the EtiquetaMaestra column.
            Qy &= " AND RS.EtiquetaMaestra = '" & Replace(EtiquetaEmpaque, "'", "''") & "'" & vbCrLf
        End If
        ' The list is placed inside IN (...) as given, so it must already be a comma-separated
        ' list of quoted SQL values.
        If ListaEtiquetaMaestra <> Nothing Then
            Qy &= " AND RS.EtiquetaMaestra IN (" & ListaEtiquetaMaestra & ")" & vbCrLf
        End If
        If _IDTipoProducto <> Nothing Then
            Qy &= " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Qy &= " ORDER BY RS.IDDocumentoSalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida,RS.FechaHoraSurtido" & vbCrLf
        Else
            Qy &= " ORDER BY " & CampoOrdena & " " & TipoOrdena & vbCrLf
        End If

        If _EsTransaccion Then
            _SeleccionaBuscaEmpacados = SQLConnector.SeleccionaDB(Qy, "RegistroSurtido", Comando)
        Else
            _SeleccionaBuscaEmpacados = SQLConnector.SeleccionaDB(Qy, "RegistroSurtido")
        End If
        _Err = SQLConnector.Err
        _ErrorStr = SQLConnector.ErrorStr
    End Function
    ''' <summary>
    ''' Summarises, per product and container type, the quantity picked and the quantity packed for
    ''' a set of labels, limited to one destination or one remarks value. It also returns the packed
    ''' quantity as a whole percentage of the picked quantity. EtiquetasMaestras must be a
    ''' ready-made comma-separated list of quoted values.
    ''' </summary>
    Private Function _SeleccionaMultipleEmpaque(ByVal EtiquetasMaestras As String, ByVal TipoAgrupacion As String, ByVal IDDestino As String) As DataSet
        Dim SQLConnector As Object = TipoDB("strConnSQL")
        Dim Qy As String

        ' The percentage is packed × 100 / picked, truncated because round's third argument is 1.
        ' For example, 20 packed of 30 picked gives 66. When nothing was picked, NULLIF gives null
        ' and COALESCE turns the result into 0.
        Qy = "select IDProducto,Producto,IDTC,TipoContenedor,sum(CantidadSurtida) Surtida,sum(CantidadEmpacada) Empacada,convert(float,round(COALESCE(sum(CantidadEmpacada) * 100 / NULLIF(sum(CantidadSurtida),0), 0),0,1)) 'Porcentaje' from (" & vbCrLf
        ' The first branch counts a row as picked when either of its labels is in the list. The
        ' second branch counts it as packed only when its packing label is in the list, so such a
        ' row adds to both columns.
        Qy &= " SELECT RS.IDproducto,P.Nombre Producto,RS.IDTipoContenedor IDTC,TC.Nombre TipoContenedor,RS.CantidadSurtida,0 CantidadEmpacada" & vbCrLf
        Qy &= " FROM RegistroSurtido AS RS(NOLOCK)" & vbCrLf
        Qy &= "  INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto" & vbCrLf
        Qy &= "  left join TipoContenedor TC on RS.IDTipoContenedor = TC.IDTipoContenedor" & vbCrLf
        Qy &= "  inner join DocumentoSalida DS on RS.IDDocumentoSalida = DS.IDDocumentoSalida and RS.IDCompania=DS.IDCompania and RS.IDBodega=DS.IDBodega" & vbCrLf
        Qy &= "  inner join Destino D on DS.IDDestino = D.IDDestino" & vbCrLf
        Qy &= " WHERE 1 = 1 AND RS.IDEstadoRegistroSurtido in (2,3)" & vbCrLf
        Qy &= " AND (RS.etiquetamaestra in (" & EtiquetasMaestras & ") or RS.etiquetaempaque in (" & EtiquetasMaestras & ")) and" & vbCrLf
        ' TipoAgrupacion "IDDestino" filters by destination id. Any other value compares the
        ' document's Observacion with the same IDDestino argument. The branch at 212 must stay
        ' identical to this one, or the two halves would cover different documents.
        If TipoAgrupacion = "IDDestino" Then
            Qy &= " DS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'" & vbCrLf
        Else
            Qy &= " DS.Observacion = '" & Replace(IDDestino, "'", "''") & "'" & vbCrLf
        End If
        ' UNION ALL keeps duplicate rows, which the sums below need. Plain UNION would merge equal
        ' quantities and undercount them.
        Qy &= " union all" & vbCrLf
        ' The result column names come from the first SELECT, so this second alias does not change
        ' the name CantidadEmpacada.
        Qy &= " SELECT RS.IDproducto,P.Nombre Producto,RS.IDTipoContenedor IDTC,TC.Nombre TipoContenedor,0 'CantidadSurtida',RS.CantidadSurtida 'CantidadEmpcada'" & vbCrLf
        Qy &= " FROM RegistroSurtido AS RS(NOLOCK)" & vbCrLf
        Qy &= "  INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto" & vbCrLf
        Qy &= "  left join TipoContenedor TC on RS.IDTipoContenedor = TC.IDTipoContenedor" & vbCrLf
        Qy &= "  inner join DocumentoSalida DS on RS.IDDocumentoSalida = DS.IDDocumentoSalida and RS.IDCompania=DS.IDCompania and RS.IDBodega=DS.IDBodega" & vbCrLf
        Qy &= "  inner join Destino D on DS.IDDestino = D.IDDestino" & vbCrLf
        Qy &= " WHERE 1 = 1 AND RS.IDEstadoRegistroSurtido in (2,3)" & vbCrLf
        Qy &= " AND RS.etiquetaempaque in (" & EtiquetasMaestras & ") and" & vbCrLf
        If TipoAgrupacion = "IDDestino" Then
            Qy &= " DS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'" & vbCrLf
        Else
            Qy &= " DS.Observacion = '" & Replace(IDDestino, "'", "''") & "'" & vbCrLf
        End If
        Qy &= " ) TablaEmpaque Group by IDProducto,Producto,IDTC,TipoContenedor" & vbCrLf
        ' Within each product, rows are sorted by ascending percentage, so the least-packed
        ' container type comes first.
        Qy &= " Order By Producto,Porcentaje"


        If _EsTransaccion Then
            _SeleccionaMultipleEmpaque = SQLConnector.SeleccionaDB(Qy, "EmpaqueMultiple", Comando)
        Else
            _SeleccionaMultipleEmpaque = SQLConnector.SeleccionaDB(Qy, "EmpaqueMultiple")
        End If
        _Err = SQLConnector.Err
        _ErrorStr = SQLConnector.ErrorStr
    End Function
End Class
