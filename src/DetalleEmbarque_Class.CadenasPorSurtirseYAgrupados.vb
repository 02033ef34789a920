' Builds, without running them, the SQL SELECT strings that DetalleEmbarque_Class uses to read
' shipment details: details filtered by picking and loading state, details of one transport
' reception or of one dock, a per-destination picking summary, a picking-priority check, and
' grouped views of shipments in state 7. Each function reads its filters and sort order from the
' instance's own properties (IDBodega, IDCompania, ValorBusca, CampoBusca, CampoOrdena,
' TipoOrdena, ListaEstaciones, IncluyeSinEstacion, FechaInicial, FechaFinal and others) and
' concatenates them into the returned text. Text values are embedded between single quotes with
' embedded quotes doubled, while numeric IDs are appended through ToString. The three detail
' queries call CadenaOuter before building their text. The three Agrupado functions return the
' same twelve-column layout, with NULL in the columns a grouping doesn't use, so their results
' have one shape.
Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class

#Region " Piezas de Construcción  (Constructores, Destructor, Métodos privados) "


#Region " Creación Cadenas Select "

    ''' <summary>
    ''' Crea la cadena de consulta para filtrar embarques en surtido cargados y listos para cerrarse
    ''' </summary>
    ''' 
    Private Function _CreaCadenaConsultaEnSurtidoCargadoListoCierre() As String

        CadenaOuter()

        ' Name columns come from joined lookup tables so each row carries both the ID and its
        ' display name; the select list must stay in step with the GROUP BY further down.
        Dim sSQL As String = " SELECT DE.IDEmbarque, DE.IDDetalleEmbarque,"
        sSQL += " E.IDBodega, B.Nombre as NombreBodega,"
        sSQL += " E.IDCompania, C.Nombre as NombreCompania,"
        sSQL += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        sSQL += " DE.IDEstadoSurtido, ES.Nombre as NombreEstadoSurtido,"
        sSQL += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        sSQL += " DE.IDAnden, A.Nombre NombreAnden, DE.Placas, DE.Peso, DE.Volumen,"
        ' CantidadAsignada is the only aggregate: it totals the assigned quantity of every
        ' DetalleSalida line that belongs to the shipment detail, so one row comes back per
        ' detail.
        sSQL += " SUM(DetSal.CantidadAsignada) as CantidadAsignada, DE.Observacion, DE.LiberaTareasSecuencias"
        sSQL += " FROM EstadoEmbarque EE,Embarque E,Bodega B, Compania C, DetalleEmbarque DE "
        ' DetalleSalida is matched on both IDEmbarque and IDDetalleEmbarque, because a detail is
        ' identified by the pair and matching on IDEmbarque alone would add lines from sibling
        ' details to the sum.
        sSQL += " RIGHT JOIN DetalleSalida DetSal ON DetSal.IDEmbarque = DE.IDEmbarque AND DetSal.IDDetalleEmbarque = DE.IDDetalleEmbarque "
        sSQL += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        sSQL += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        sSQL += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        sSQL += " WHERE DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        sSQL += " AND DE.IDEmbarque = E.IDEmbarque"
        sSQL += " AND E.IDBodega = B.IDBodega"
        sSQL += " AND E.IDCompania = C.IDCompania"
        ' Warehouse, company, shipment state and picking state must all be set on the instance;
        ' they are compared for equality, so each call returns details in exactly one combination
        ' of these states.
        sSQL += " AND E.IDBodega = " & Me.IDBodega.ToString
        sSQL += " AND E.IDCompania = " & Me.IDCompania.ToString
        sSQL += " AND DE.IDEstadoEmbarque = " & Me.IDEstadoEmbarque.ToString
        sSQL += " AND DE.IDEstadoSurtido = " & Me.IDEstadoSurtido.ToString
        ' The loading rule depends on CargaCamion: a detail marked 'SI' qualifies only with
        ' IDEstadoCarga 3, while one marked 'NO' qualifies with IDEstadoCarga NULL or 1; a 'SI'
        ' detail with a NULL loading state is excluded.
        sSQL += " AND ((DE.CargaCamion = 'SI' AND DE.IDEstadoCarga = 3)"
        sSQL += " OR   (DE.CargaCamion = 'NO' AND DE.IDEstadoCarga IS NULL)"
        sSQL += " OR   (DE.CargaCamion = 'NO' AND DE.IDEstadoCarga = 1))"

        ' VB treats an empty string as equal to Nothing, so the search filter is added only when
        ' ValorBusca has text, and only when CampoBusca is one of the six names below; any other
        ' field name adds no filter.
        If Me.ValorBusca <> Nothing Then
            Select Case CampoBusca
                Case "IDEmbarque"
                    ' IDEmbarque and Placas are prefix searches: ValorBusca "AB" matches values
                    ' starting with AB, and "O'B" is sent as 'O''B%' so the quote doesn't end the
                    ' literal.
                    sSQL += " AND DE.IDEmbarque LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
                Case "IDDetalleEmbarque"
                    ' The remaining fields need an exact match; Peso and Volumen are compared
                    ' against a quoted string, so the value must match as the database converts
                    ' it.
                    sSQL += " AND DE.IDDetalleEmbarque= '" & Replace(Me.ValorBusca, "'", "''") & "'"
                Case "IDAnden"
                    sSQL += " AND DE.IDAnden= '" & Replace(Me.ValorBusca, "'", "''") & "'"
                Case "Placas"
                    sSQL += " AND DE.Placas LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
                Case "Peso"
                    sSQL += " AND DE.Peso= '" & Replace(Me.ValorBusca, "'", "''") & "'"
                Case "Volumen"
                    sSQL += " AND DE.Volumen= '" & Replace(Me.ValorBusca, "'", "''") & "'"
            End Select
        End If

        ' Lists every non-aggregated column of the select; a column added to the select without
        ' being added here makes the statement fail in SQL Server.
        sSQL += " GROUP BY DE.IDEmbarque, DE.IDDetalleEmbarque, E.IDBodega, B.Nombre,"
        sSQL += " E.IDCompania, C.Nombre, DE.IDEstadoEmbarque, EE.Nombre,"
        sSQL += " DE.IDEstadoSurtido, ES.Nombre, DE.IDEstadoCarga, EC.Nombre,"
        sSQL += " DE.IDAnden, A.Nombre, DE.Placas, DE.Peso, DE.Volumen, DE.Observacion, DE.LiberaTareasSecuencias"

        ' The default order applies when either CampoOrdena or TipoOrdena is empty; both must be
        ' set to override it, and they are appended verbatim, so CampoOrdena must use the query's
        ' aliases (DE., E., and so on).
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL += " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return sSQL
    End Function
    ''' <summary>
    ''' Returns every detail of the transport reception in IDRecepcionTransporte, with each state,
    ''' transport, dock, location and packing ID paired with its name; there is no state filter, so
    ''' details in any shipment state are returned.
    ''' </summary>
    Private Function _CreaCadenaConsultaPorRecepcion() As String

        'Arma cadena outer
        CadenaOuter()

        Dim sSQL As String = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        sSQL += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        sSQL += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        sSQL += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        sSQL += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        sSQL += " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        sSQL += " DE.IDAnden, A.Nombre as NombreAnden,"
        sSQL += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        sSQL += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        sSQL += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        sSQL += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        sSQL += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        sSQL += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        sSQL += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        sSQL += " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        sSQL += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        ' EstadoEmbarque and TipoAgrupacion are joined through the WHERE clause, so a detail
        ' without a valid shipment state or grouping type is dropped, while the LEFT JOINs keep
        ' details whose other IDs are NULL and return NULL names for them.
        sSQL += " FROM EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        sSQL += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        sSQL += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        sSQL += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        sSQL += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        sSQL += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        sSQL += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        sSQL += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        sSQL += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        sSQL += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        sSQL += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        sSQL += " WHERE DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        sSQL += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        ' IDRecepcionTransporte is compared as text, with quotes doubled the same way as the
        ' search values.
        sSQL += " AND DE.IDRecepcionTransporte = '" & Replace(Me.IDRecepcionTransporte, "'", "''") & "'"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL += " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return sSQL
    End Function
    ''' <summary>
    ''' Lists the details assigned to one dock of one warehouse that are below shipment state 7,
    ''' with the same lookups as the reception query plus AplicaSurtidoConsolidado and
    ''' CierraEmbarqueAutomatico.
    ''' </summary>
    Private Function _CreaCadenaConsultaPorAnden() As String

        'Arma cadena outer
        CadenaOuter()

        Dim sSQL As String = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        sSQL += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        sSQL += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        sSQL += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        sSQL += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        sSQL += " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        sSQL += " DE.IDAnden, A.Nombre as NombreAnden,"
        sSQL += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        sSQL += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        sSQL += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        sSQL += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        sSQL += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        sSQL += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        sSQL += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        sSQL += " DE.CargaPiso,DE.CargaCamion,"
        sSQL += " DE.AplicaSurtidoConsolidado,DE.CierraEmbarqueAutomatico,"
        sSQL += " DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        sSQL += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        sSQL += " FROM EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        sSQL += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte"
        sSQL += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        sSQL += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        ' The dock is joined on both IDAnden and IDBodega, because a dock ID is matched together
        ' with its warehouse; joining on IDAnden alone could pick up a same-numbered dock from
        ' another warehouse and duplicate rows.
        sSQL += " LEFT JOIN Anden A ON A.IDAnden = DE.IDAnden AND A.IDBodega = DE.IDBodega "
        sSQL += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        sSQL += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        sSQL += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        sSQL += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        sSQL += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        sSQL += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        sSQL += " WHERE DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        sSQL += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        sSQL += " AND DE.IDBodega = " & Me.IDBodega.ToString
        sSQL += " AND DE.IDAnden = " & Me.IDAnden.ToString
        ' Both IDAnden and IDBodega are required here, since they are appended as numbers and an
        ' unset value would filter on that value instead of being skipped.
        sSQL += " AND DE.IDEstadoEmbarque < 7"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL += " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return sSQL
    End Function

    ''' <summary>
    ''' Produces one row per shipment detail, dock and destination whose shipment state is from 3
    ''' through 6, with the number of exit documents, the number of lines, a picked percentage, and
    ''' two flags PG and PP, built as a union of three inner queries over the picking-task chain.
    ''' </summary>
    Private Function _CreaCadenaConsultaEmbarquesPorSurtirse()

        Dim sSQL As String = "SELECT vt.IDEmbarque,vt.IDDetalleEmbarque,vt.IDAnden,vt.IDDestino,vt.Nombre, "
        ' The outer query sums the three branches per key; each branch is already grouped by the
        ' same key, so each adds at most one row per key, which keeps PG and PP at 0 or 1 and
        ' leaves nDocumentos, Promedio and nPartidas exactly as the first branch computed them.
        sSQL += " SUM(vt.nDocumentos) as nDocumentos,SUM(vt.Promedio) as Promedio, "
        sSQL += " SUM(vt.nPartidas) as nPartidas,"
        sSQL += " SUM(vt.PG) as PG,Sum(vt.PP) as PP, vt.Observacion"
        sSQL += " FROM ("
        sSQL += " (SELECT DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetE.IDAnden, DocS.IDDestino,D.Nombre, "
        sSQL += " COUNT(DISTINCT DetS.IDDocumentoSalida) AS nDocumentos,  "
        ' Promedio is the summed picked quantity over the summed assigned quantity, times 100; a
        ' line with CantidadSurtida NULL counts as 0, so with totals of 30 picked and 40 assigned
        ' (using decimal division) it gives 75.
        sSQL += " (SUM(ISNULL(DetS.CantidadSurtida,0))/SUM(DetS.CantidadAsignada)) * 100 as promedio, "
        sSQL += " COUNT(*) as nPartidas,0 as PG,0 as PP, DetE.Observacion"
        sSQL += " FROM DetalleSalida DetS, DesgloseDetalleTareaSurtido DDTS, DetalleTareaSurtido DTS,"
        sSQL += " DocumentoSalida DocS, Destino D,DetalleEmbarque DetE "
        sSQL += " WHERE DetS.IDDocumentoSalida = DDTS.IDDocumentoSalida"
        sSQL += " AND DetS.IDDetalleSalida = DDTS.IDDetalleSalida"
        sSQL += " AND DetS.IDSubdetalleSalida = DDTS.IDSubdetalleSalida"
        sSQL += " AND DDTS.IDTarea = DTS.IDTarea"
        sSQL += " AND DetS.IDDocumentoSalida = DocS.IDDocumentoSalida "
        sSQL += " AND DetS.IDembarque = DetE.IDembarque "
        sSQL += " AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque "
        sSQL += " AND DocS.IDDestino = D.IDDestino "
        sSQL += " AND (DetE.IDEstadoEmbarque >= 3 AND DetE.IDEStadoEmbarque < 7) "
        ' When ListaEstaciones is set, only tasks in state 4 whose origin location belongs to one
        ' of the listed stations in this warehouse qualify; ListaEstaciones is placed inside IN
        ' (...) as it stands, so it must already be a comma-separated list of station IDs.
        If ListaEstaciones <> Nothing Then
            sSQL += " AND ((DTS.IDEstadoTarea = 4 "
            sSQL += " AND  DTS.IDBodega = " & IDBodega.ToString
            sSQL += " AND DTS.IDUbicacionOrigen in (SELECT IDUbicacion "
            sSQL += " FROM EstacionUbicacion WHERE IDEstacion IN (" & ListaEstaciones & ") "
            sSQL += " AND IDBodega = " & IDBodega.ToString & "))"
            ' With IncluyeSinEstacion "SI" the OR also admits tasks in states 1, 2, 3, 5 and 6
            ' regardless of station; the closing parentheses here and on the Else branch close the
            ' group opened by "AND ((", so both branches must keep them balanced.
            If IncluyeSinEstacion = "SI" Then
                sSQL += " OR (DTS.IDEstadoTarea IN (1,2,3,5,6)))"
            Else
                sSQL += " )"
            End If
        Else
            ' Without a station list only states 1, 2, 3, 5 and 6 qualify, so tasks in state 4 are
            ' left out entirely.
            sSQL += " AND (DTS.IDEstadoTarea IN (1,2,3,5,6))"
        End If

        sSQL += " GROUP BY DetS.IDEmbarque, DetS.IDDetalleEmbarque, "
        sSQL += " DetE.IDAnden, DocS.IDDestino, D.Nombre, DetE.Observacion) "

        ' The second branch repeats the same joins and task filter but only for documents with
        ' IDTipoSalida 1, and emits PG = 1 in place of the counts, so PG marks destinations that
        ' have such a document.
        sSQL += " UNION ALL "
        sSQL += " (SELECT DetS.IDEmbarque, DetS.IDDetalleEmbarque, "
        sSQL += " DetE.IDAnden, DocS.IDDestino,D.Nombre, 0 as nDocumentos, 0 as promedio, "
        sSQL += " 0 as nPartidas, 1 as PG,0 as PP, DetE.Observacion"
        sSQL += " FROM DetalleSalida DetS, DesgloseDetalleTareaSurtido DDTS, DetalleTareaSurtido DTS,"
        sSQL += " DocumentoSalida DocS, Destino D,DetalleEmbarque DetE "
        sSQL += " WHERE DetS.IDDocumentoSalida = DDTS.IDDocumentoSalida"
        sSQL += " AND DetS.IDDetalleSalida = DDTS.IDDetalleSalida"
        sSQL += " AND DetS.IDSubdetalleSalida = DDTS.IDSubdetalleSalida"
        sSQL += " AND DDTS.IDTarea = DTS.IDTarea "
        sSQL += " AND DetS.IDDocumentoSalida = DocS.IDDocumentoSalida "
        sSQL += " AND DetS.IDembarque = DetE.IDembarque "
        sSQL += " AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque "
        sSQL += " AND DocS.IDDestino = D.IDDestino "
        ' This exit-type filter is the only condition that differs from the first branch; the task
        ' filter below must stay identical in all three branches or the flags would be computed
        ' over a different set of tasks than the counts.
        sSQL += " AND DocS.IDTipoSalida = 1 "
        sSQL += " AND (DetE.IDEstadoEmbarque >= 3 "
        sSQL += " AND DetE.IDEStadoEmbarque < 7) "
        If ListaEstaciones <> Nothing Then
            sSQL += " AND ((DTS.IDEstadoTarea = 4 "
            sSQL += " AND  DTS.IDBodega = " & IDBodega.ToString
            sSQL += " AND DTS.IDUbicacionOrigen in (SELECT IDUbicacion "
            sSQL += " FROM EstacionUbicacion WHERE IDEstacion IN (" & ListaEstaciones & ") "
            sSQL += " AND IDBodega = " & IDBodega.ToString & "))"
            If IncluyeSinEstacion = "SI" Then
                sSQL += " OR (DTS.IDEstadoTarea IN (1,2,3,5,6)))"
            Else
                sSQL += " )"
            End If
        Else
            sSQL += " AND (DTS.IDEstadoTarea IN (1,2,3,5,6))"
        End If

        sSQL += " GROUP BY DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetE.IDAnden,"
        sSQL += " DocS.IDDestino, D.Nombre, DetE.Observacion)"

        sSQL += " UNION ALL "
        sSQL += " (SELECT DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetE.IDAnden, DocS.IDDestino,D.Nombre, "
        sSQL += " 0 as nDocumentos,0 as promedio,0 as nPartidas, 0 as PG,1 as PP, DetE.Observacion"
        sSQL += " FROM DetalleSalida DetS, DesgloseDetalleTareaSurtido DDTS, DetalleTareaSurtido DTS,"
        sSQL += " DocumentoSalida DocS, Destino D,DetalleEmbarque DetE "
        sSQL += " WHERE DetS.IDDocumentoSalida = DDTS.IDDocumentoSalida"
        sSQL += " AND DetS.IDDetalleSalida = DDTS.IDDetalleSalida"
        sSQL += " AND DetS.IDSubdetalleSalida = DDTS.IDSubdetalleSalida"
        sSQL += " AND DDTS.IDTarea = DTS.IDTarea "
        sSQL += " AND DetS.IDDocumentoSalida = DocS.IDDocumentoSalida "
        sSQL += " AND DetS.IDembarque = DetE.IDembarque "
        sSQL += " AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque "
        sSQL += " AND DocS.IDDestino = D.IDDestino "
        ' The third branch works the same way for IDTipoSalida 10 and sets PP = 1 instead.
        sSQL += " AND DocS.IDTipoSalida = 10 "
        sSQL += " AND (DetE.IDEstadoEmbarque >= 3 "
        sSQL += " AND DetE.IDEStadoEmbarque < 7) "
        If ListaEstaciones <> Nothing Then
            sSQL += " AND ((DTS.IDEstadoTarea = 4 "
            sSQL += " AND  DTS.IDBodega = " & IDBodega.ToString
            sSQL += " AND DTS.IDUbicacionOrigen in (SELECT IDUbicacion "
            sSQL += " FROM EstacionUbicacion WHERE IDEstacion IN (" & ListaEstaciones & ") "
            sSQL += " AND IDBodega = " & IDBodega.ToString & "))"
            If IncluyeSinEstacion = "SI" Then
                sSQL += " OR (DTS.IDEstadoTarea IN (1,2,3,5,6)))"
            Else
                sSQL += " )"
            End If
        Else
            sSQL += " AND (DTS.IDEstadoTarea IN (1,2,3,5,6))"
        End If

        sSQL += " GROUP BY DetS.IDEmbarque, DetS.IDDetalleEmbarque, "
        sSQL += " DetE.IDAnden, DocS.IDDestino, D.Nombre, DetE.Observacion)) as vt "

        ' Grouping the derived table vt by the same six columns the branches use merges the count
        ' row with the PG and PP rows for each key into a single line.
        sSQL += " GROUP BY vt.IDEmbarque, vt.IDDetalleEmbarque, vt.IDAnden,"
        sSQL += " vt.IDDestino, vt.Nombre, vt.Observacion"

        Return sSQL

    End Function

    ''' <summary>
    ''' Checks whether any picking configuration that applies to the exit documents of this shipment
    ''' detail, matched by warehouse, company and exit type, has SeleccionaPrioridad set to 'NO'.
    ''' </summary>
    Private Function _CreaCadenaConsultaEmbarqueSurtidoDestinoAutomatico() As String

        Dim sSQL As String = Nothing
        ' The SQL dialect is chosen from the first value of the strDB application setting.
        Select Case CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))
            Case "SQL" ' Microsoft SQL Server
                sSQL = "SELECT DISTINCT ConfiguracionSurtido.SeleccionaPrioridad"
                sSQL += " FROM ConfiguracionSurtido INNER JOIN ("
                sSQL += "   DocumentoSalida INNER JOIN DetalleSalida"
                sSQL += "   ON DocumentoSalida.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida"
                sSQL += "   AND DetalleSalida.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
                sSQL += "   AND DetalleSalida.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString & ")"
                sSQL += "   ON ConfiguracionSurtido.IDBodega = DocumentoSalida.IDBodega"
                sSQL += "   AND ConfiguracionSurtido.IDCompania = DocumentoSalida.IDCompania "
                sSQL += "   AND ConfiguracionSurtido.IDTipoSalida = DocumentoSalida.IDTipoSalida "
                ' DISTINCT together with this filter means the query returns a single 'NO' row
                ' when at least one matching configuration has that value, and no rows otherwise,
                ' so a caller can test for an empty result.
                sSQL += " WHERE ConfiguracionSurtido.SeleccionaPrioridad = 'NO'"
            Case "ORA" ' Oracle
            Case "DB2" ' IBM DB2

            Case Else
        End Select
        Return sSQL

    End Function

    ''' <summary>
    ''' Lists the exit documents that have at least one line in a shipment detail in state 7,
    ''' filtered by the shipment's warehouse and company and by an optional picking-date range, with
    ''' the product and shipment columns left NULL.
    ''' </summary>
    Private Function _CreaAgrupadoPorDocumento() As String
        Dim sSQL As String = "SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia,"
        sSQL += " DS.IDDestino, D.Nombre NombreDestino, NULL IDEmbarque, NULL IDDetalleEmbarque,"
        ' Count(*) counts the Destino and DocumentoSalida rows in each group; the IN subquery only
        ' filters, so several qualifying lines for one document don't raise the count.
        sSQL += " NULL IDProducto, NULL NombreProducto, NULL CantidadP, NULL IDConjunto, NULL CantidadC, Count(*) Embarques"
        sSQL += " FROM Destino D, DocumentoSalida DS"
        sSQL += " WHERE D.IDDestino = DS.IDDestino"
        ' The state 7 condition and the other filters apply to the shipment rows inside the
        ' subquery, so a document qualifies if any one of its lines meets them.
        sSQL += " AND DS.IDDocumentoSalida IN "
        sSQL += " (SELECT IDDocumentoSalida "
        sSQL += " FROM DetalleSalida DetS, DetalleEmbarque DE, Embarque E"
        sSQL += " WHERE DetS.IDEmbarque = DE.IDEmbarque"
        sSQL += " AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        sSQL += " AND DE.IDEmbarque = E.IDEmbarque"
        sSQL += " AND DE.IDEstadoEmbarque IN (7)"
        If Me.IDBodega.ToString <> Nothing Then
            sSQL += " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania.ToString <> Nothing Then
            sSQL += " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        ' The date range is half-open: FechaSurtido must be on or after FechaInicial and before
        ' FechaFinal, so a start at midnight of a day and an end at midnight of the next day cover
        ' exactly that one day.
        If FechaInicial <> Nothing Then
            sSQL += " AND E.FechaSurtido >= " + FormateaFecha(FechaInicial)
        End If
        ' Either bound may be left as Nothing, which leaves that side of the range open.
        If FechaFinal <> Nothing Then
            sSQL += " AND E.FechaSurtido < " + FormateaFecha(FechaFinal)
        End If
        sSQL += " ) GROUP BY DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL += " ORDER BY DS.IDDocumentoSalida"
        Else
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return sSQL
    End Function
    ''' <summary>
    ''' Applies the same filters as the document grouping but groups by destination, so Embarques
    ''' holds the number of qualifying exit documents for each destination; three such documents for
    ''' a destination give 3.
    ''' </summary>
    Private Function _CreaAgrupadoPorDestino() As String
        Dim sSQL As String = "SELECT NULL IDDocumentoSalida, NULL DocumentoReferencia,"
        sSQL += " DS.IDDestino, D.Nombre NombreDestino, NULL IDEmbarque, NULL IDDetalleEmbarque,"
        sSQL += " NULL IDProducto, NULL NombreProducto, NULL CantidadP, NULL IDConjunto, NULL CantidadC, Count(*) Embarques"
        sSQL += " FROM Destino D, DocumentoSalida DS"
        sSQL += " WHERE D.IDDestino = DS.IDDestino"
        sSQL += " AND DS.IDDocumentoSalida IN "
        sSQL += " (SELECT IDDocumentoSalida "
        sSQL += " FROM DetalleSalida DetS, DetalleEmbarque DE, Embarque E"
        sSQL += " WHERE DetS.IDEmbarque = DE.IDEmbarque"
        sSQL += " AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        sSQL += " AND DE.IDEmbarque = E.IDEmbarque"
        sSQL += " AND DE.IDEstadoEmbarque IN (7)"
        If Me.IDBodega.ToString <> Nothing Then
            sSQL += " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania.ToString <> Nothing Then
            sSQL += " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        If FechaInicial <> Nothing Then
            sSQL += " AND E.FechaSurtido >= " + FormateaFecha(FechaInicial)
        End If
        If FechaFinal <> Nothing Then
            sSQL += " AND E.FechaSurtido < " + FormateaFecha(FechaFinal)
        End If
        ' The document columns are selected as NULL, so only IDDestino and D.Nombre need to be in
        ' this GROUP BY.
        sSQL += " ) GROUP BY DS.IDDestino, D.Nombre"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL += " ORDER BY DS.IDDestino"
        Else
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return sSQL
    End Function
    ''' <summary>
    ''' Lists one row per exit document and shipment detail pair in state 7, joining DetalleSalida
    ''' directly instead of going through a subquery, with the same warehouse, company and date
    ''' filters.
    ''' </summary>
    Private Function _CreaAgrupadoPorEmbarque() As String
        Dim sSQL As String = "SELECT DetS.IDDocumentoSalida, DS.DocumentoReferencia, "
        sSQL += " DS.IDDestino, D.Nombre NombreDestino, DetS.IDEmbarque, DetS.IDDetalleEmbarque,"
        ' Embarques is the constant 1 here, so a caller that totals this column gets the number of
        ' document and shipment-detail pairs.
        sSQL += " NULL IDProducto, NULL NombreProducto, NULL CantidadP, NULL IDConjunto, NULL CantidadC, 1 Embarques"
        sSQL += " FROM DetalleSalida DetS, DocumentoSalida DS, Destino D, DetalleEmbarque DE, Embarque E"
        sSQL += " WHERE DetS.IDDocumentoSalida = DS.IDDocumentoSalida"
        sSQL += " AND DS.IDDestino = D.IDDestino"
        sSQL += " AND DetS.IDEmbarque = DE.IDEmbarque"
        sSQL += " AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        sSQL += " AND DE.IDEmbarque = E.IDEmbarque"
        sSQL += " AND DE.IDEstadoEmbarque IN (7)"
        If Me.IDBodega.ToString <> Nothing Then
            sSQL += " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania.ToString <> Nothing Then
            sSQL += " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        If FechaInicial <> Nothing Then
            sSQL += " AND E.FechaSurtido >= " + FormateaFecha(FechaInicial)
        End If
        If FechaFinal <> Nothing Then
            sSQL += " AND E.FechaSurtido < " + FormateaFecha(FechaFinal)
        End If
        ' Grouping collapses the several DetalleSalida lines that a document can have in the same
        ' shipment detail into one row.
        sSQL += " GROUP BY DetS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre,"
        sSQL += " DetS.IDEmbarque, DetS.IDDetalleEmbarque"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL += " ORDER BY DetS.IDDocumentoSalida"
        Else
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return sSQL
    End Function
#End Region

#End Region

End Class
