' Builds SQL SELECT text that lists outbound documents by stage: ready to ship, already on a
' shipment, all, fully assigned, short on assignment, not yet shipped, and on an open shipment.
' Each builder only returns a string and reads the class's filter and sort properties at call
' time, so those properties must be set before the call. The two view-based builders first load
' the company configuration to choose between a view with assignment and one without. The
' DocumentoSalida-based builders share one filter and search block and pass custom sorting to
' _ClausulaOrden.
Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class

#Region " Metodos Privados "

    ''' <summary>
    ''' Loads the company configuration before building anything. If that load reports Err, sSql is
    ''' never assigned and the function returns Nothing, so callers get no query text.
    ''' </summary>
    Private Function _PorEmbarcarPrimeroCalificarDocumento() As Object
        Dim sSql As String
        Dim Observador As New ConfiguracionCompania_Class
        Dim dFechaSistema As Date

        ' IDCompania has to be copied in before SeleccionaProceso runs, because that call fills
        ' Err and AsignaExistencias, which are read right after.
        Observador.IDCompania = IDCompania
        Observador.SeleccionaProceso()
        If Not Observador.Err Then
            ' Now is read once so both ends of the validity window below compare against the same
            ' instant.
            dFechaSistema = Now
            sSql = "SELECT v.IDDocumentoSalida,v.IDBodega,v.IDCompania,v.IDTipoSalida,v.NombreTipoSalida,"
            sSql += " v.IDDestino,v.NombreDestino,v.IDOrigen,v.IDProducto,v.IDTipoBackOrder,v.DocumentoReferencia,"
            sSql += " v.DocumentoAlternativo,v.FechaDocumento,v.FechaInicio,v.FechaFin,v.Cantidad,"
            sSql += " v.FechaCaducidad,v.IDPrioridad,v.IDPrioridadDestino,v.PrioridadTotal,v.IDZona, "
            sSql += " v.NombreZona, v.asignado, SUM(v.Peso) as Peso, SUM(v.Volumen) AS Volumen,"
            sSql += " v.Observacion, v.Nota1, v.Nota2,"
            sSql += " d.CalleNumero,d.ColoniaPoblacion,d.DelegacionMunicipio,d.EstadoFederativo,d.CodigoPostal,"
            ' COUNT(DISTINCT) gives the number of detail lines per document even when the join
            ' repeats a line. TotalPz adds up the required pieces.
            sSql += " count(distinct ds.iddetallesalida)Lineas, sum(ds.CantidadRequerida)TotalPz"

            ' Only the exact text "SI" selects the view with assignment. Any other value,
            ' including empty, uses the view without assignment.
            If Observador.AsignaExistencias = "SI" Then
                sSql += " FROM vDoctosXEmbarcarConAsignacion v"
            Else
                sSql += " FROM vDoctosXEmbarcarSinAsignacion v"
            End If

            sSql += "  INNER JOIN Destino d ON d.IDDestino = v.IDDestino"
            sSql += "  INNER JOIN DetalleSalida ds ON ds.IDDocumentoSalida = v.IDDocumentoSalida"
            ' "1 = 1" lets every optional filter below begin with AND, whichever of them are
            ' added.
            sSql += " WHERE 1 = 1 "
            ' A zero warehouse or company id adds no filter, so zero means all of them.
            If IDBodega <> 0 Then sSql += " AND v.IDBodega = " & IDBodega.ToString
            If IDCompania <> 0 Then sSql += " AND v.IDCompania = " & IDCompania.ToString
            ' A document qualifies only while the current instant falls in its window. For
            ' example, with FechaInicio on day 1 and FechaFin on day 10, a run on day 5 includes
            ' it and a run on day 11 does not.
            sSql += " AND (v.FechaInicio <= " & FormateaFecha(dFechaSistema)
            sSql += " AND v.FechaFin >= " & FormateaFecha(dFechaSistema) & ")"
            ' This filter is added every time, even when ArmaEmbarqueAutomatico is empty, and then
            ' only rows with that empty value match.
            sSql += " AND v.ArmaEmbarqueAutomatico = '" & ArmaEmbarqueAutomatico & "'"
            ' No % is appended, so LIKE acts as an exact match unless the value itself holds % or
            ' _. An empty or Nothing value skips the filter.
            If DocumentoReferencia <> Nothing Then sSql += " AND v.DocumentoReferencia LIKE '" & Replace(DocumentoReferencia, "'", "''") & "'"
            If IDDocumentoSalida <> Nothing Then sSql += " AND v.IDDocumentoSalida LIKE '" & Replace(IDDocumentoSalida, "'", "''") & "'"
            If IDTipoSalida <> 0 Then sSql += " AND v.IDTipoSalida = " & IDTipoSalida.ToString
            If IDDestino <> Nothing Then sSql += " AND v.IDDestino LIKE '" & Replace(IDDestino, "'", "''") & "'"
            If IDZona <> 0 Then sSql += " AND v.IDZona = " & IDZona.ToString
            ' A non-zero route narrows the results to destinations listed for that route in
            ' RutaDestino.
            If IDRuta <> 0 Then
                sSql += " AND v.IDDestino IN (SELECT IDDestino FROM RutaDestino "
                sSql += " WHERE IDRuta = " & IDRuta.ToString & ")"
            End If

            ' GROUP BY must name every non-aggregated column in the SELECT list, so a column added
            ' above has to be added here too.
            sSql += " group by v.IDDocumentoSalida,v.IDBodega,v.IDCompania,v.IDTipoSalida,v.NombreTipoSalida,"
            sSql += " v.IDDestino,v.NombreDestino,v.IDOrigen,v.IDProducto,v.IDTipoBackOrder,v.DocumentoReferencia,"
            sSql += " v.DocumentoAlternativo,v.FechaDocumento,v.FechaInicio,v.FechaFin,v.Cantidad,"
            sSql += " v.FechaCaducidad,v.IDPrioridad,v.IDPrioridadDestino,v.PrioridadTotal,v.IDZona, "
            sSql += " v.NombreZona, v.Asignado, v.Observacion, v.Nota1, v.Nota2,"
            sSql += " d.CalleNumero,d.ColoniaPoblacion,d.DelegacionMunicipio,d.EstadoFederativo,d.CodigoPostal"

            ' If either sort value is missing, rows sort by document id. Otherwise CampoOrdena
            ' gets a "v." prefix and is appended as written, without going through _ClausulaOrden.
            If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                sSql += " ORDER BY v.IDDocumentoSalida"
            Else
                sSql += " ORDER BY v." & CampoOrdena & " " & TipoOrdena
            End If
        End If
        ' The result is Nothing when the configuration load set Err.
        Return sSql
    End Function

    ''' <summary>
    ''' Uses the same view choice as the builder above but takes the in-shipment views. Warehouse,
    ''' company, shipment and detail-shipment filters are always applied, so a zero IDBodega matches
    ''' only warehouse 0 and does not mean all warehouses.
    ''' </summary>
    Private Function _EnEmbarque() As Object
        Dim sSql As String
        Dim Observador As New ConfiguracionCompania_Class

        Observador.IDCompania = IDCompania
        Observador.SeleccionaProceso()
        If Not Observador.Err Then
            Dim dFechaSistema As Date = Now
            sSql = "SELECT IDDocumentoSalida,IDBodega,IDCompania,IDTipoSalida,NombreTipoSalida,"
            sSql += " IDDestino,NombreDestino,IDOrigen,IDProducto,IDTipoBackOrder,DocumentoReferencia,"
            sSql += " DocumentoAlternativo,FechaDocumento,FechaInicio,FechaFin,Cantidad,"
            sSql += " FechaCaducidad,IDPrioridad,IDPrioridadDestino,PrioridadTotal,IDZona, "
            sSql += " NombreZona, Asignado, SUM(Peso) AS Peso, SUM(Volumen) AS Volumen,"
            sSql += " Observacion, Nota1, Nota2"
            If Observador.AsignaExistencias = "SI" Then
                sSql += " FROM vDoctosEnEmbarqueConAsignacion"
            Else
                sSql += " FROM vDoctosEnEmbarqueSinAsignacion"
            End If
            sSql += " WHERE IDBodega = " & IDBodega.ToString
            sSql += " AND IDCompania = " & IDCompania.ToString
            ' Quotes are doubled so that a quote inside IDEmbarque stays within the SQL literal.
            sSql += " AND IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
            sSql += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
            sSql += " GROUP BY IDDocumentoSalida,IDBodega,IDCompania,IDTipoSalida,NombreTipoSalida,"
            sSql += " IDDestino,NombreDestino,IDOrigen,IDProducto,IDTipoBackOrder,DocumentoReferencia,"
            sSql += " DocumentoAlternativo,FechaDocumento,FechaInicio,FechaFin,Cantidad,"
            sSql += " FechaCaducidad,IDPrioridad,IDPrioridadDestino,PrioridadTotal,IDZona, "
            sSql += " NombreZona, Asignado, Observacion, Nota1, Nota2"
            ' Missing sort values fall back to the document id, and custom sorting is appended as
            ' given.
            If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                sSql += " ORDER BY IDDocumentoSalida"
            Else
                sSql += " ORDER BY " & CampoOrdena & " " & TipoOrdena
            End If
        End If
        Return sSql
    End Function

    ''' <summary>
    ''' Lists documents for one warehouse and company with no stage condition. The assignment and
    ''' shipment builders below repeat these same filters and add one subquery each.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctos() As Object
        Dim sCadena As String

        sCadena = "SELECT  DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.IDDestino, D.Nombre AS NombreDestino, DS.FechaInicio, DS.FechaFin"
        sCadena += " FROM DocumentoSalida AS DS INNER JOIN Destino AS D ON DS.IDDestino = D.IDDestino"
        sCadena += " WHERE DS.IDBodega = " & CStr(IDBodega)
        sCadena += " AND DS.IDCompania = " & CStr(IDCompania)
        ' Origin, destination and document id are exact matches, and each is skipped when empty or
        ' Nothing.
        If IDOrigen <> Nothing Then sCadena += " AND DS.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        If IDDestino <> Nothing Then sCadena += " AND DS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        If IDDocumentoSalida <> Nothing Then sCadena += " AND DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        ' Search values are prefix matches. For example, ValorBusca "AB" gives LIKE 'AB%', which
        ' matches "AB123". A CampoBusca value not listed adds no condition.
        Select Case CampoBusca
            Case "IDDocumentoSalida" : sCadena += " AND DS.IDDocumentoSalida LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida" : sCadena += " AND DS.IDTipoSalida = " & _ValorNumericoBusca()
            Case "TipoSalida" : sCadena += " AND TS.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDestino" : sCadena += " AND DS.IDDestino LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Destino" : sCadena += " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen" : sCadena += " AND DS.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia" : sCadena += " AND DS.DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        ' _ClausulaOrden quotes the field. For example, CampoOrdena "IDDestino" with TipoOrdena
        ' "desc" gives " ORDER BY [IDDestino] DESC".
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sCadena += " ORDER BY DS.IDDocumentoSalida"
        Else
            sCadena += _ClausulaOrden()
        End If

        Return sCadena
    End Function

    ''' <summary>
    ''' Keeps documents that have no pending, uncancelled detail line, meaning every active line is
    ''' fully assigned.
    ''' </summary>
    Private Function _CreaCadenaDoctosAsignados() As Object
        Dim sCadena As String

        sCadena = "SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.IDDestino, D.Nombre AS NombreDestino, DS.FechaInicio, DS.FechaFin"
        sCadena += " FROM DocumentoSalida AS DS INNER JOIN Destino AS D ON DS.IDDestino = D.IDDestino"
        sCadena += " WHERE DS.IDBodega = " & CStr(IDBodega)
        sCadena += " AND DS.IDCompania = " & CStr(IDCompania)
        If IDOrigen <> Nothing Then sCadena += " AND DS.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        If IDDestino <> Nothing Then sCadena += " AND DS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        If IDDocumentoSalida <> Nothing Then sCadena += " AND DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        Select Case CampoBusca
            Case "IDDocumentoSalida" : sCadena += " AND DS.IDDocumentoSalida LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida" : sCadena += " AND DS.IDTipoSalida = " & _ValorNumericoBusca()
            Case "TipoSalida" : sCadena += " AND TS.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDestino" : sCadena += " AND DS.IDDestino LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Destino" : sCadena += " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen" : sCadena += " AND DS.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia" : sCadena += " AND DS.DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        ' A line with CantidadRequerida 10 and CantidadAsignada 6, or with no assigned amount at
        ' all, excludes its document. A 10-of-10 line does not. Lines with a cancellation reason
        ' are ignored, and a document with no detail lines passes.
        sCadena += " AND DS.IDDocumentoSalida NOT IN (SELECT IDDocumentoSalida"
        sCadena += " FROM DetalleSalida "
        sCadena += " WHERE (CantidadAsignada IS NULL OR (CantidadRequerida > CantidadAsignada))"
        sCadena += " AND IDMotivoCancelacion IS NULL)"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sCadena += " ORDER BY DS.IDDocumentoSalida"
        Else
            sCadena += _ClausulaOrden()
        End If

        Return sCadena
    End Function

    ''' <summary>
    ''' Uses the same base query as the builders above with the opposite subquery test from
    ''' _CreaCadenaDoctosAsignados. A document is listed when at least one active line is still
    ''' short of its required quantity.
    ''' </summary>
    Private Function _CreaCadenaDoctosFalAsignacion() As Object
        Dim sCadena As String

        sCadena = "SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.IDDestino, D.Nombre AS NombreDestino, DS.FechaInicio, DS.FechaFin"
        sCadena += " FROM DocumentoSalida AS DS INNER JOIN Destino AS D ON DS.IDDestino = D.IDDestino"
        sCadena += " WHERE DS.IDBodega = " & CStr(IDBodega)
        sCadena += " AND DS.IDCompania = " & CStr(IDCompania)
        If IDOrigen <> Nothing Then sCadena += " AND DS.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        If IDDestino <> Nothing Then sCadena += " AND DS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        If IDDocumentoSalida <> Nothing Then sCadena += " AND DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        Select Case CampoBusca
            Case "IDDocumentoSalida" : sCadena += " AND DS.IDDocumentoSalida LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida" : sCadena += " AND DS.IDTipoSalida = " & _ValorNumericoBusca()
            Case "TipoSalida" : sCadena += " AND TS.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDestino" : sCadena += " AND DS.IDDestino LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Destino" : sCadena += " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen" : sCadena += " AND DS.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia" : sCadena += " AND DS.DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        ' IN here, where the fully-assigned list uses NOT IN over the same subquery, so a document
        ' with one pending line appears here and not there.
        sCadena += " AND DS.IDDocumentoSalida IN (SELECT IDDocumentoSalida"
        sCadena += " FROM DetalleSalida"
        sCadena += " WHERE (CantidadAsignada IS NULL OR (CantidadRequerida > CantidadAsignada))"
        sCadena += " AND IDMotivoCancelacion IS NULL)"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sCadena += " ORDER BY DS.IDDocumentoSalida"
        Else
            sCadena += _ClausulaOrden()
        End If

        Return sCadena
    End Function

    ''' <summary>
    ''' Keeps documents with at least one uncancelled detail line that is not yet on any shipment.
    ''' </summary>
    Private Function _CreaCadenaDoctosProcesoNoEmb() As Object
        Dim sCadena As String

        sCadena = "SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.IDDestino, D.Nombre AS NombreDestino, DS.FechaInicio, DS.FechaFin"
        sCadena += " FROM DocumentoSalida AS DS INNER JOIN Destino AS D ON DS.IDDestino = D.IDDestino"
        sCadena += " WHERE DS.IDBodega = " & CStr(IDBodega)
        sCadena += " AND DS.IDCompania = " & CStr(IDCompania)
        If IDOrigen <> Nothing Then sCadena += " AND DS.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        If IDDestino <> Nothing Then sCadena += " AND DS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        If IDDocumentoSalida <> Nothing Then sCadena += " AND DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        Select Case CampoBusca
            Case "IDDocumentoSalida" : sCadena += " AND DS.IDDocumentoSalida LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida" : sCadena += " AND DS.IDTipoSalida = " & _ValorNumericoBusca()
            Case "TipoSalida" : sCadena += " AND TS.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDestino" : sCadena += " AND DS.IDDestino LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Destino" : sCadena += " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen" : sCadena += " AND DS.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia" : sCadena += " AND DS.DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        sCadena += " AND DS.IDDocumentoSalida IN (SELECT IDDocumentoSalida"
        sCadena += " FROM DetalleSalida"
        ' Both shipment ids must be NULL. A line with only one of them set does not count as
        ' unshipped.
        sCadena += " WHERE IDEmbarque IS NULL"
        sCadena += " AND IDDetalleEmbarque IS NULL"
        sCadena += " AND IDMotivoCancelacion IS NULL)"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sCadena += " ORDER BY DS.IDDocumentoSalida"
        Else
            sCadena += _ClausulaOrden()
        End If

        Return sCadena
    End Function

    ''' <summary>
    ''' Keeps documents with at least one detail line tied to a shipment detail whose state is below
    ''' 7.
    ''' </summary>
    Private Function _CreaCadenaDoctosProcesoEmb() As Object
        Dim sCadena As String

        sCadena = "SELECT  DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.IDDestino, D.Nombre AS NombreDestino, DS.FechaInicio, DS.FechaFin"
        sCadena += " FROM DocumentoSalida AS DS INNER JOIN Destino AS D ON DS.IDDestino = D.IDDestino"
        sCadena += " WHERE DS.IDBodega = " & CStr(IDBodega)
        sCadena += " AND DS.IDCompania = " & CStr(IDCompania)
        If IDOrigen <> Nothing Then sCadena += " AND DS.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        If IDDestino <> Nothing Then sCadena += " AND DS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        If IDDocumentoSalida <> Nothing Then sCadena += " AND DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        Select Case CampoBusca
            Case "IDDocumentoSalida" : sCadena += " AND DS.IDDocumentoSalida LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida" : sCadena += " AND DS.IDTipoSalida = " & _ValorNumericoBusca()
            Case "TipoSalida" : sCadena += " AND TS.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDestino" : sCadena += " AND DS.IDDestino LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Destino" : sCadena += " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDOrigen" : sCadena += " AND DS.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia" : sCadena += " AND DS.DocumentoReferencia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        sCadena += " AND DS.IDDocumentoSalida IN (SELECT IDDocumentoSalida"
        sCadena += " FROM DetalleSalida AS DetS INNER JOIN"
        sCadena += " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque"
        ' A shipment in state 6 qualifies and one in state 7 does not, the same threshold the
        ' open-shipment and at-least-closed builders use. Cancelled lines are not excluded here,
        ' and warehouse and company are filtered only on the outer query.
        sCadena += " WHERE DetE.IDEstadoEmbarque < 7)"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sCadena += " ORDER BY DS.IDDocumentoSalida"
        Else
            sCadena += _ClausulaOrden()
        End If

        Return sCadena
    End Function

#End Region

End Class
