' Builds SQL SELECT text for outbound documents in several states: filled but not yet shipped
' (alone or joined to a truck-loading dock), eligible for stock assignment, and ready to be
' grouped into a shipment. Every builder reads its filters from the instance's own properties
' (warehouse, company, search field and value, sort field and type, and others), so these must be
' set before the call. Free-text values are written into the SQL as literals with single quotes
' doubled, numeric search values go through _ValorNumericoBusca, and requested sorting goes
' through _CadenaOrden, which falls back to a default column. The methods only return text and
' never open a connection or run the query.
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Math
Imports System.Text.RegularExpressions


Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Lists documents with at least one detail line that has been filled (CantidadSurtida above
    ''' 0), is not linked to a shipment, has cancellation reason -1 or -3, and whose document also
    ''' appears in DetalleConjuntoTraspaso. Origen, Producto and Prioridad are outer-joined, so a
    ''' document without them still appears with null names. A document with no matching Bodega,
    ''' Compania, TipoSalida, Destino or TipoBackOrder row is dropped by the inner joins.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDocumentosSinEmbarqueSinCerrarConEquipo(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT DS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        strSQL += " TS.Nombre AS NombreTipoSalida, DS.IDDestino, D.Nombre AS NombreDestino, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDProducto, "
        strSQL += " Pr.Nombre AS NombreProducto, DS.IDPrioridad, P.Nombre AS NombrePrioridad, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, "
        strSQL += " DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, "
        strSQL += " DS.Nota1, DS.Nota2"
        strSQL += " FROM DocumentoSalida AS DS INNER JOIN"
        strSQL += " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " Destino AS D ON DS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        strSQL += " Origen AS O ON DS.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        strSQL += " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        strSQL += " Prioridad AS P ON DS.IDPrioridad = P.IDPrioridad INNER JOIN"
        strSQL += " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder"
        ' ISNULL makes an unfilled line count as 0, so a line whose CantidadSurtida is null never
        ' qualifies a document.
        strSQL += " WHERE DS.IDDocumentoSalida IN (Select Distinct IDDocumentoSalida From DetalleSalida Where IDEmbarque is Null and IDDetalleEmbarque is Null and isNull(CantidadSurtida, 0 ) > 0 and idMotivoCancelacion in (-1, -3))"
        strSQL += " AND DS.IDDocumentoSalida IN (Select Distinct idDocumentoSalida From DetalleConjuntoTraspaso)"

        ' Zero means no filter. For example, IDBodega = 0 lists every warehouse, while IDBodega =
        ' 3 appends " AND DS.IDBodega = 3".
        If Me.IDBodega <> 0 Then
            strSQL = strSQL & " AND DS.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            strSQL = strSQL & " AND DS.IDCompania = " & Me.IDCompania.ToString
        End If
        ' At most one search condition is added. A CampoBusca value not listed here adds nothing.
        ' The LIKE cases are prefix matches: ValorBusca "AB'C" becomes LIKE 'AB''C%'.
        Select Case Me.CampoBusca
            Case "IDDocumentoSalida"
                strSQL = strSQL & " AND DS.IDDocumentoSalida LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida"
                ' This is an equality test rather than LIKE, so the value is written as a bare
                ' number when it parses and as a quoted string when it does not.
                strSQL = strSQL & " AND DS.IDTipoSalida = " & _ValorNumericoBusca()
            Case "TipoSalida"
                strSQL = strSQL & " AND TS.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDDestino"
                strSQL = strSQL & " AND DS.IDDestino LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "Destino"
                strSQL = strSQL & " AND D.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                strSQL = strSQL & " AND DS.IDOrigen LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                strSQL = strSQL & " AND DS.DocumentoReferencia LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select

        ' If either sort property is unset, the order is by document id. Otherwise _CadenaOrden
        ' validates the requested column and direction and falls back to the same default if they
        ' fail.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY DS.IDDocumentoSalida"
        Else
            strSQL = strSQL & _CadenaOrden("DS.IDDocumentoSalida")
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Applies the same filters as the previous builder, but uses comma joins with equalities in
    ''' WHERE and also requires a link in AndenDoctoSalida with CargaCamion = 'SI', returning its
    ''' IDAnden. Whatever text cadOuter holds is inserted just before "=" on the Origen, Producto
    ''' and Prioridad conditions. With an empty cadOuter these are plain equalities, so documents
    ''' lacking those rows are excluded. A document linked to several loading docks yields one row
    ''' per dock.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDocumentosSinEmbarqueSinCerrarConAnden(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT DS.IDDocumentoSalida,DS.IDBodega,B.Nombre NombreBodega,DS.IDCompania,"
        strSQL = strSQL & " C.Nombre NombreCompania,DS.IDTipoSalida,TS.Nombre NombreTipoSalida,DS.IDDestino,"
        strSQL = strSQL & " D.Nombre NombreDestino,DS.IDOrigen,O.Nombre NombreOrigen,DS.IDProducto,Pr.Nombre NombreProducto,"
        strSQL = strSQL & " DS.IDPrioridad,P.Nombre NombrePrioridad,DS.IDTipoBackOrder,TB.Nombre NombreTipoBackOrder,"
        strSQL = strSQL & " DocumentoReferencia,DocumentoAlternativo,"
        strSQL = strSQL & " FechaDocumento,FechaInicio,FechaFin,Cantidad,"
        strSQL = strSQL & " FechaCaducidad,DS.Observacion,DS.Nota1,DS.Nota2, ADS.IDAnden"
        strSQL = strSQL & " FROM DocumentoSalida DS, Bodega B, Compania C, TipoSalida TS, Destino D, Origen O,"
        strSQL = strSQL & " Producto Pr, Prioridad P, TipoBackOrder TB, AndenDoctoSalida ADS"
        strSQL = strSQL & " WHERE DS.IDBodega = B.IDBodega"
        strSQL = strSQL & " AND DS.IDCompania = C.IDCompania"
        strSQL = strSQL & " AND DS.IDTipoSalida = TS.IDTipoSalida"
        strSQL = strSQL & " AND DS.IDDestino = D.IDDestino"
        strSQL = strSQL & " AND DS.IDOrigen " & cadOuter & "= O.IDOrigen"
        strSQL = strSQL & " AND DS.IDCompania " & cadOuter & "= Pr.IDCompania"
        strSQL = strSQL & " AND DS.IDProducto " & cadOuter & "= Pr.IDProducto"
        strSQL = strSQL & " AND DS.IDPrioridad " & cadOuter & "= P.IDPrioridad"
        strSQL = strSQL & " AND DS.IDDocumentoSalida = ADS.IDDocumentoSalida "
        ' The dock link must belong to the document's own warehouse, so a link recorded under
        ' another warehouse does not join.
        strSQL = strSQL & " AND DS.IDBodega = ADS.IDBodega "
        strSQL = strSQL & " AND DS.IDTipoBackOrder = TB.IDTipoBackOrder"
        strSQL = strSQL & " AND ADS.CargaCamion = 'SI'"
        strSQL = strSQL & " AND DS.IDDocumentoSalida IN (Select Distinct idDocumentoSalida From DetalleSalida Where IDEmbarque is Null and IDDetalleEmbarque is Null and isNull(CantidadSurtida, 0 ) > 0 and idMotivoCancelacion in (-1, -3))"
        strSQL = strSQL & " AND DS.IDDocumentoSalida IN (Select Distinct idDocumentoSalida From DetalleConjuntoTraspaso)"

        ' The dock filter is a subquery rather than a condition on ADS.IDAnden. For example, with
        ' IDAnden = 5, a document linked to dock 5 and to dock 8 (both loading) returns rows for
        ' both docks.
        If Me.IDAnden <> 0 Then
            strSQL = strSQL & " AND DS.IDDocumentoSalida IN (Select Distinct idDocumentoSalida From AndenDoctoSalida Where idAnden = " & Me.IDAnden.ToString & ")"
        End If
        If Me.IDBodega <> 0 Then
            strSQL = strSQL & " AND DS.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            strSQL = strSQL & " AND DS.IDCompania = " & Me.IDCompania.ToString
        End If
        Select Case Me.CampoBusca
            Case "IDDocumentoSalida"
                strSQL = strSQL & " AND DS.IDDocumentoSalida LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida"
                strSQL = strSQL & " AND DS.IDTipoSalida = " & _ValorNumericoBusca()
            Case "TipoSalida"
                strSQL = strSQL & " AND TS.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDDestino"
                strSQL = strSQL & " AND DS.IDDestino LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "Destino"
                strSQL = strSQL & " AND D.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                strSQL = strSQL & " AND DS.IDOrigen LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                strSQL = strSQL & " AND DS.DocumentoReferencia LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY DS.IDDocumentoSalida"
        Else
            strSQL = strSQL & _CadenaOrden("DS.IDDocumentoSalida")
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Lists documents eligible for stock assignment. Both the company and the fill configuration
    ''' must have AsignaExistencias = 'SI', the fill configuration's AsignaExistenciaAutomatico must
    ''' equal the instance's value, the current time must fall inside the document's start/end
    ''' window, and at least one detail line must still need stock. Rows are sorted by combined
    ''' priority. The result is returned by assigning to the function name.
    ''' </summary>
    Private Function _AsignaExistencias()
        Dim strSQL As String
        Dim dtmFechaActual As Date
        Dim strDB As String

        ' The strDB appSettings key chooses the null-replacement function for the target database.
        ' It must be SQL, ORA or DB2: any other value emits no PrioridadTotal column, which leaves
        ' an empty item before ",CS..." and nothing for the final ORDER BY to use.
        strDB = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
        ' One timestamp is taken so both bounds of the date window are compared against the same
        ' instant.
        dtmFechaActual = Now


        strSQL = "SELECT DS.IDDocumentoSalida, DS.IDBodega, DS.IDCompania, DS.IDTipoSalida, TS.Nombre AS NombreTipoSalida, DS.IDDestino, DS.IDOrigen, DS.IDProducto, " & vbCrLf
        strSQL = strSQL & " DS.IDPrioridad, DS.IDTipoBackOrder, DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, " & vbCrLf
        strSQL = strSQL & " DS.FechaCaducidad, DS.Observacion, DS.Nota1, DS.Nota2, D.Nombre AS NombreDestino, D.IDPrioridad AS IDPrioridadDestino," & vbCrLf
        ' PrioridadTotal multiplies document priority by destination priority, with nulls counting
        ' as 0. For example, 2 × 3 gives 6, while a null on either side gives 0 and sorts last
        ' under DESC.
        Select Case strDB
            Case "SQL"
                strSQL = strSQL & " ISNULL(DS.IDPrioridad,0)*ISNULL(D.IDPrioridad,0) as PrioridadTotal" & vbCrLf
            Case "ORA"
                strSQL = strSQL & " NVL(DS.IDPrioridad,0)*NVL(D.IDPrioridad,0) as PrioridadTotal" & vbCrLf
            Case "DB2"
                strSQL = strSQL & " VALUE(DS.IDPrioridad,0)*VALUE(D.IDPrioridad,0) as PrioridadTotal" & vbCrLf
        End Select
        strSQL = strSQL & " ,CS.AsignaExistenciaAutomatico" & vbCrLf
        strSQL = strSQL & " FROM DocumentoSalida AS DS INNER JOIN" & vbCrLf
        strSQL = strSQL & " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN" & vbCrLf
        strSQL = strSQL & " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN" & vbCrLf
        strSQL = strSQL & " ConfiguracionCompania AS CC ON DS.IDCompania = CC.IDCompania INNER JOIN" & vbCrLf
        strSQL = strSQL & " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida" & vbCrLf
        strSQL = strSQL & " WHERE CC.AsignaExistencias = 'SI'" & vbCrLf
        strSQL = strSQL & " AND CS.AsignaExistencias = 'SI'" & vbCrLf
        strSQL = strSQL & " AND CS.AsignaExistenciaAutomatico = '" & Replace(Me.AsignaExistenciaAutomatico, "'", "''") & "'" & vbCrLf
        ' For numeric properties, <> Nothing means non-zero, so 0 leaves the filter off.
        If Me.IDBodega <> Nothing Then
            strSQL = strSQL & " AND DS.IDBodega = " & Me.IDBodega.ToString & vbCrLf
        End If
        If Me.IDCompania <> Nothing Then
            strSQL = strSQL & " AND DS.IDCompania = " & Me.IDCompania.ToString & vbCrLf
        End If
        ' Restricts to warehouses the user may access for the company. The subquery uses
        ' Me.IDCompania as-is, so when it is 0 the subquery looks for IDCompania = 0.
        If Me.IDUsuario <> Nothing Then
            strSQL = strSQL & " AND DS.IDBodega IN " & vbCrLf
            strSQL = strSQL & " (SELECT IDBodega FROM UsuarioBodegaCompania " & vbCrLf
            strSQL = strSQL & " WHERE IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'" & vbCrLf
            strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString & ")" & vbCrLf
        End If
        ' No % is appended here, unlike the search builders, so this is an exact match unless the
        ' value itself contains LIKE wildcards.
        If Me.DocumentoReferencia <> Nothing Then
            strSQL = strSQL & " AND DS.DocumentoReferencia LIKE '" & Replace(Me.DocumentoReferencia, "'", "''") & "'" & vbCrLf
        End If
        If Me.IDDocumentoSalida <> Nothing Then
            strSQL = strSQL & " AND DS.IDDocumentoSalida LIKE '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'" & vbCrLf
        End If
        If Me.IDTipoSalida <> Nothing Then
            strSQL = strSQL & " AND DS.IDTipoSalida = " & Me.IDTipoSalida.ToString & vbCrLf
        End If
        If Me.IDDestino <> Nothing Then
            strSQL = strSQL & " AND DS.IDDestino LIKE '" & Replace(Me.IDDestino, "'", "''") & "'" & vbCrLf
        End If
        ' FormateaFecha's result is appended without surrounding quotes, so it must already be a
        ' complete date expression for the database.
        strSQL = strSQL & " AND (FechaInicio <= " & FormateaFecha(dtmFechaActual) & vbCrLf
        strSQL = strSQL & " AND FechaFin >= " & FormateaFecha(dtmFechaActual) & ")" & vbCrLf
        ' A document qualifies through any one detail line that meets all of these: it is not
        ' cancelled, not shipped, not in assignment state 2, and is under-assigned. For example,
        ' required 10 and assigned 4 qualifies, while assigned 10 does not.
        strSQL = strSQL & " AND IDDocumentoSalida IN (SELECT IDDocumentoSalida" & vbCrLf
        strSQL = strSQL & " FROM DetalleSalida" & vbCrLf
        'Se valida por estado de Calidad ya que se maneja por existencias y se hace mas precisa la elección evitando asignar por DiasCaducidad
        strSQL = strSQL & " WHERE IDEstadoCalidad = (select top 1 estadocalidadasignaexistencia from configuracionbodegacompania where idbodega = DS.IDBodega and idcompania = DS.IDCompania)" & vbCrLf
        strSQL = strSQL & " AND IDMotivoCancelacion is NULL" & vbCrLf
        strSQL = strSQL & " AND IDEmbarque IS NULL" & vbCrLf
        strSQL = strSQL & " AND (IDEstadoAsignacion IS NULL or IDEstadoAsignacion <> 2)" & vbCrLf
        strSQL = strSQL & " AND ((CantidadAsignada IS NULL) or (CantidadAsignada < CantidadRequerida)))" & vbCrLf

        strSQL = strSQL & " ORDER BY PrioridadTotal DESC" & vbCrLf

        _AsignaExistencias = strSQL

    End Function

    'Modificada para recuperar pedidos reasignados y completos.
    Private Function _PorEmbarcar()
        ' Lists documents ready to be placed on a shipment. An inner UNION ALL aggregates detail
        ' lines per document, and an outer query applies the instance filters and regroups. Both
        ' branches require fill type 2 with ArmadoEmbarque = 'SI', and only uncancelled, unshipped
        ' lines count. The first branch covers configurations that assign stock and needs assigned
        ' lines. The second covers fill configurations with AsignaExistencias = 'NO' and skips
        ' products marked 'DESCONTINUADO'.
        Dim strSQL As String
        Dim dtmFechaActual As Date

        dtmFechaActual = Now


        strSQL = "  SELECT IDDocumentoSalida,IDBodega,IDCompania,IDTipoSalida,NombreTipoSalida,IDDestino,NombreDestino,IDOrigen,IDProducto,IDTipoBackOrder,"
        strSQL = strSQL & "  DocumentoReferencia,DocumentoAlternativo,FechaDocumento,FechaInicio,FechaFin,Cantidad,FechaCaducidad,IDPrioridad,IDPrioridadDestino,"
        strSQL = strSQL & "  PrioridadTotal,IDZona,NombreZona,asignado,Peso,Volumen,Observacion,Nota1,Nota2,ArmaEmbarqueAutomatico,CalleNumero,ColoniaPoblacion,"
        strSQL = strSQL & "  SUM(Registros)Registros,SUM(CantidadTotal)CantidadTotal "
        strSQL = strSQL + " FROM (" + vbCrLf

        strSQL = strSQL + " SELECT     DS.IDDocumentoSalida, DS.IDBodega, DS.IDCompania, DS.IDTipoSalida, TS .Nombre AS NombreTipoSalida, DS.IDDestino, D .Nombre AS NombreDestino, " + vbCrLf
        strSQL = strSQL + " 	DS.IDOrigen, DS.IDProducto, DS.IDTipoBackOrder, DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, Cantidad, " + vbCrLf
        ' Unlike _AsignaExistencias, this query uses ISNULL and STR directly, with no switch on
        ' strDB.
        strSQL = strSQL + " 	DS.FechaCaducidad, DS.IDPrioridad, D .IDPrioridad AS IDPrioridadDestino, ISNULL(DS.IDPrioridad, 0) * ISNULL(D .IDPrioridad, 0) AS PrioridadTotal, D .IDZona, " + vbCrLf
        strSQL = strSQL + " 	Z.Nombre AS NombreZona, 'SI' AS asignado, " + vbCrLf
        ' IDUnidadCubicacion is a grouping key, so each inner row covers a single unit type. Unit
        ' 1 uses Peso and Volumen; any other unit uses PesoPieza and VolumenPieza. For example,
        ' Peso 2.5 with 4 assigned gives 10. SUM skips lines whose CantidadAsignada is null, which
        ' can happen in the second branch.
        strSQL = strSQL + " 	CASE P.IDUnidadCubicacion WHEN 1 THEN SUM(ISNULL(P.Peso, 0) * DetS.CantidadAsignada) ELSE SUM(ISNULL(P.PesoPieza, 0) * DetS.CantidadAsignada)END AS Peso, " + vbCrLf
        strSQL = strSQL + " 	CASE P.IDUnidadCubicacion WHEN 1 THEN SUM(ISNULL(P.Volumen, 0) * DetS.CantidadAsignada) ELSE SUM(ISNULL(P.VolumenPieza, 0) * DetS.CantidadAsignada)END AS Volumen, " + vbCrLf
        ' Registros counts detail lines. CantidadTotal uses the assigned quantity, or the required
        ' quantity when nothing is assigned. For example, a line requiring 8 with a null
        ' assignment adds 8.
        strSQL = strSQL + " 	DS.Observacion, DS.Nota1, DS.Nota2, CS.ArmaEmbarqueAutomatico, D .CalleNumero, D .ColoniaPoblacion, count(*)Registros,SUM(ISNULL(DetS.CantidadAsignada,DetS.CantidadRequerida))CantidadTotal, DS.IDRuta" + vbCrLf
        strSQL = strSQL + " FROM         DocumentoSalida DS" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN DetalleSalida DetS ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN TipoSalida TS ON DS.IDTipoSalida = TS .IDTipoSalida" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN Destino D ON DS.IDDestino = D .IDDestino" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN ConfiguracionCompania CC ON DS.IDCompania = CC.IDCompania" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN Zona Z ON D.IDZona = Z.IDZona" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN Producto P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN ConfiguracionSurtido CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida" + vbCrLf
        strSQL = strSQL + " WHERE CS.IDTipoSurtido = 2 AND CS.ArmadoEmbarque = 'SI' " + vbCrLf
        strSQL = strSQL + " 	AND (CS.SurtidoInterno = 'NO' OR (CS.SurtidoInterno = 'SI' AND (DetS.IDDocumentoSalida + STR(DetS.IDDetalleSalida) + STR(DetS.IDDetalleSalida)) IN" + vbCrLf
        strSQL = strSQL + "                           (SELECT     DetS.IDDocumentoSalida + STR(DetS.IDDetalleSalida) + STR(DetS.IDDetalleSalida)" + vbCrLf
        strSQL = strSQL + "                             FROM          DetalleOrdenPresurtido))) " + vbCrLf
        ' Cancelled lines and lines already linked to a shipment are excluded; the second branch
        ' repeats this condition.
        strSQL = strSQL + "     AND DetS.IDMotivoCancelacion IS NULL AND (DetS.IDEmbarque IS NULL AND DetS.IDDetalleEmbarque IS NULL) " + vbCrLf
        ' Only this first branch insists on assignment state 2 or 3 and a positive assigned
        ' quantity.
        strSQL = strSQL + " 	AND (IDEstadoAsignacion IS NOT NULL AND IDEstadoAsignacion IN (2, 3)) " + vbCrLf
        strSQL = strSQL + " 	AND ((CantidadAsignada IS NOT NULL) AND (CantidadAsignada > 0))" + vbCrLf
        strSQL = strSQL + " 	AND CC.AsignaExistencias = 'SI' AND CS.AsignaExistencias = 'SI'" + vbCrLf
        strSQL = strSQL + " GROUP BY P.IDUnidadCubicacion,DS.IDDocumentoSalida, DS.IDBodega, DS.IDCompania, DS.IDTipoSalida, TS .Nombre, DS.IDDestino, D .Nombre, DS.IDOrigen, DS.IDProducto, DS.IDTipoBackOrder, " + vbCrLf
        strSQL = strSQL + " 	DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, Cantidad, DS.FechaCaducidad, DS.IDPrioridad, " + vbCrLf
        strSQL = strSQL + " 	D .IDPrioridad, ISNULL(DS.IDPrioridad, 0) * ISNULL(D .IDPrioridad, 0), D .IDZona, Z.Nombre, DS.Observacion, DS.Nota1, DS.Nota2, CS.ArmaEmbarqueAutomatico, " + vbCrLf
        strSQL = strSQL + " 	D .CalleNumero, D .ColoniaPoblacion, DS.IDRuta" + vbCrLf
        ' Because the branches require CS.AsignaExistencias 'SI' and 'NO' respectively, no detail
        ' line is counted in both. UNION ALL therefore adds no double counting.
        strSQL = strSQL + " UNION ALL" + vbCrLf
        strSQL = strSQL + " SELECT     DS.IDDocumentoSalida, DS.IDBodega, DS.IDCompania, DS.IDTipoSalida, TS .Nombre AS NombreTipoSalida, DS.IDDestino, D .Nombre AS NombreDestino, " + vbCrLf
        strSQL = strSQL + " 	DS.IDOrigen, DS.IDProducto, DS.IDTipoBackOrder, DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, Cantidad, " + vbCrLf
        strSQL = strSQL + " 	DS.FechaCaducidad, DS.IDPrioridad, D .IDPrioridad AS IDPrioridadDestino, ISNULL(DS.IDPrioridad, 0) * ISNULL(D .IDPrioridad, 0) AS PrioridadTotal, D .IDZona, " + vbCrLf
        strSQL = strSQL + " 	Z.Nombre AS NombreZona, 'SI' AS asignado, " + vbCrLf
        strSQL = strSQL + " 	CASE P.IDUnidadCubicacion WHEN 1 THEN SUM(ISNULL(P.Peso, 0) * DetS.CantidadAsignada) ELSE SUM(ISNULL(P.PesoPieza, 0) * DetS.CantidadAsignada)END AS Peso, " + vbCrLf
        strSQL = strSQL + " 	CASE P.IDUnidadCubicacion WHEN 1 THEN SUM(ISNULL(P.Volumen, 0) * DetS.CantidadAsignada) ELSE SUM(ISNULL(P.VolumenPieza, 0) * DetS.CantidadAsignada)END AS Volumen, " + vbCrLf
        strSQL = strSQL + " 	DS.Observacion, DS.Nota1, DS.Nota2, CS.ArmaEmbarqueAutomatico, D .CalleNumero, D .ColoniaPoblacion, count(*)Registros, SUM(ISNULL(DetS.CantidadAsignada,DetS.CantidadRequerida))CantidadTotal, DS.IDRuta" + vbCrLf
        strSQL = strSQL + " FROM         DocumentoSalida DS" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN DetalleSalida DetS ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN TipoSalida TS ON DS.IDTipoSalida = TS .IDTipoSalida" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN Destino D ON DS.IDDestino = D .IDDestino" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN ConfiguracionCompania CC ON DS.IDCompania = CC.IDCompania" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN Zona Z ON D.IDZona = Z.IDZona" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN Producto P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto" + vbCrLf
        strSQL = strSQL + " 	INNER JOIN ConfiguracionSurtido CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida" + vbCrLf
        strSQL = strSQL + " WHERE CS.IDTipoSurtido = 2 AND CS.ArmadoEmbarque = 'SI' " + vbCrLf
        strSQL = strSQL + " 	AND (CS.SurtidoInterno = 'NO' OR (CS.SurtidoInterno = 'SI' AND (DetS.IDDocumentoSalida + STR(DetS.IDDetalleSalida) + STR(DetS.IDDetalleSalida)) IN" + vbCrLf
        strSQL = strSQL + "                           (SELECT     DetS.IDDocumentoSalida + STR(DetS.IDDetalleSalida) + STR(DetS.IDDetalleSalida)" + vbCrLf
        strSQL = strSQL + "                             FROM          DetalleOrdenPresurtido))) " + vbCrLf
        strSQL = strSQL + "  AND DetS.IDMotivoCancelacion IS NULL AND (DetS.IDEmbarque IS NULL AND DetS.IDDetalleEmbarque IS NULL) " + vbCrLf
        strSQL = strSQL + " 	AND CS.AsignaExistencias = 'NO'" + vbCrLf
        ' The discontinued-product exclusion applies to this second branch only.
        strSQL = strSQL + "  AND P.ProductoActivo <> 'DESCONTINUADO'" + vbCrLf
        strSQL = strSQL + " GROUP BY P.IDUnidadCubicacion,DS.IDDocumentoSalida, DS.IDBodega, DS.IDCompania, DS.IDTipoSalida, TS .Nombre, DS.IDDestino, D .Nombre, DS.IDOrigen, DS.IDProducto, DS.IDTipoBackOrder, " + vbCrLf
        strSQL = strSQL + " 	DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, Cantidad, DS.FechaCaducidad, DS.IDPrioridad, " + vbCrLf
        strSQL = strSQL + " 	D .IDPrioridad, ISNULL(DS.IDPrioridad, 0) * ISNULL(D .IDPrioridad, 0), D .IDZona, Z.Nombre, DS.Observacion, DS.Nota1, DS.Nota2, CS.ArmaEmbarqueAutomatico, " + vbCrLf
        strSQL = strSQL + " 	D .CalleNumero, D .ColoniaPoblacion, DS.IDRuta) PorEmbarcar" + vbCrLf
        ' WHERE 1 = 1 lets every optional filter below begin with AND.
        strSQL = strSQL + " WHERE 1 = 1" + vbCrLf
        ' These unqualified names are the same instance properties the other builders read through
        ' Me. A zero value skips the filter.
        If IDBodega <> Nothing Then
            strSQL = strSQL + " AND IDBodega = " + IDBodega.ToString + "" + vbCrLf
        End If
        If IDCompania <> Nothing Then
            strSQL = strSQL + " AND IDCompania = " + IDCompania.ToString + "" + vbCrLf
        End If
        strSQL = strSQL + " AND (FechaInicio <= " & FormateaFecha(dtmFechaActual)
        strSQL = strSQL + " AND FechaFin >= " + FormateaFecha(dtmFechaActual) + ")" + vbCrLf
        ' This filter is always applied. An unset ArmaEmbarqueAutomatico becomes = '', which
        ' matches only rows storing an empty string.
        strSQL = strSQL + " AND ArmaEmbarqueAutomatico = '" + Replace(ArmaEmbarqueAutomatico, "'", "''") + "'" + vbCrLf

        If DocumentoReferencia <> Nothing Then
            strSQL = strSQL + " AND DocumentoReferencia LIKE '" + Replace(DocumentoReferencia, "'", "''") + "'" + vbCrLf
        End If
        If IDDocumentoSalida <> Nothing Then
            strSQL = strSQL + " AND IDDocumentoSalida LIKE '" + Replace(IDDocumentoSalida, "'", "''") + "'" + vbCrLf
        End If
        If IDTipoSalida <> Nothing Then
            strSQL = strSQL + " AND IDTipoSalida = " + IDTipoSalida.ToString + "" + vbCrLf
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL + " AND IDDestino LIKE '" + Replace(IDDestino, "'", "''") + "'" + vbCrLf
        End If
        If IDPrioridad <> Nothing Then
            strSQL = strSQL + " AND IDPrioridad = " + IDPrioridad.ToString + "" + vbCrLf
        End If
        If IDZona <> Nothing Then
            strSQL = strSQL + " AND IDZona = " + IDZona.ToString + "" + vbCrLf
        End If
        ' A document passes if its destination belongs to the route in RutaDestino or if the
        ' document itself carries that IDRuta. For example, route 7 accepts either case.
        If IDRuta <> Nothing Then
            strSQL = strSQL + " AND (IDDestino IN (SELECT IDDestino FROM RutaDestino "
            strSQL = strSQL + " WHERE IDRuta = " + IDRuta.ToString + ")OR IDRuta=" + IDRuta.ToString + ")" + vbCrLf
        End If

        ' Inner rows from both branches that share every listed column are merged, with Registros
        ' and CantidadTotal summed. Peso and Volumen are grouping keys, so rows with different
        ' weight or volume, such as two unit types, stay separate.
        strSQL = strSQL + " GROUP BY IDDocumentoSalida,IDBodega,IDCompania,IDTipoSalida,NombreTipoSalida,IDDestino,NombreDestino,IDOrigen,IDProducto,IDTipoBackOrder," + vbCrLf
        strSQL = strSQL + "  DocumentoReferencia,DocumentoAlternativo,FechaDocumento,FechaInicio,FechaFin,Cantidad,FechaCaducidad,IDPrioridad,IDPrioridadDestino," + vbCrLf
        strSQL = strSQL + "  PrioridadTotal,IDZona,NombreZona,asignado,Peso,Volumen,Observacion,Nota1,Nota2,ArmaEmbarqueAutomatico,CalleNumero,ColoniaPoblacion" + vbCrLf

        ' The default and validated ordering rules are the same as in the other builders, but here
        ' they use the unqualified column name.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDDocumentoSalida" & vbCrLf
        Else
            strSQL = strSQL & _CadenaOrden("IDDocumentoSalida") & vbCrLf
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Returns a search value as an invariant-culture number when it parses, otherwise as a quoted
    ''' string. For example, "1e3" gives 1000 and "2.50" gives 2.50. "1,5" fails because the Float
    ''' style allows no group separators, so it gives '1,5'. An empty value gives ''.
    ''' </summary>
    Private Function _ValorNumericoBusca() As String
        Dim valor As Decimal
        If Decimal.TryParse(Me.ValorBusca, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, valor) Then
            Return valor.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return "'" & Replace(Me.ValorBusca, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Builds ORDER BY only from a field shaped like an identifier, optionally prefixed by one
    ''' alias, together with ASC or DESC in any case. For example, "DS.FechaDocumento" with "desc"
    ''' gives " ORDER BY DS.FechaDocumento DESC". Inputs such as "a.b.c", "x;y" or the direction
    ''' "DOWN" fall back to campoDefecto. The check covers shape only, not whether the column
    ''' exists.
    ''' </summary>
    Private Function _CadenaOrden(ByVal campoDefecto As String) As String
        Dim campo As String = Convert.ToString(Me.CampoOrdena).Trim()
        Dim tipo As String = Convert.ToString(Me.TipoOrdena).Trim().ToUpperInvariant()
        If Regex.IsMatch(campo, "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$") AndAlso (tipo = "ASC" OrElse tipo = "DESC") Then
            Return " ORDER BY " & campo & " " & tipo
        End If
        Return " ORDER BY " & campoDefecto
    End Function


End Class
