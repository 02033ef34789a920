' Builds SQL text for queries over DetalleSalida that support assembling shipments: lines ready to
' ship, lines already on a shipment, load-sequence grids, picking preparation and documents per
' truck. Each private function reads the instance's current properties (IDDocumentoSalida,
' IDEmbarque, IDDetalleEmbarque, IDCompania, IDProducto, IDEstadoCalidad, SecuenciaCarga,
' CampoOrdena, TipoOrdena) and splices them straight into the text, so those properties must be
' set before the call. None of these functions run the query. Text keys are wrapped in single
' quotes and numeric keys are appended with ToString. The consolidated-release query and the three
' sequence queries return the same thirteen columns, each grouped at a different level.
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports LORSANIX.General_Module

Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class


#Region "Constructores"


#End Region

#Region "Funciones y Procedimientos Privados"

    ''' <summary>
    ''' Returns the picked lines of the current document that have a transfer set but no shipment
    ''' yet. It lists each line with the names of its company, product and status catalogs. Company
    ''' and product use inner joins, so a line without a matching company or product row is dropped.
    ''' The other catalogs use outer joins, so a missing catalog row only leaves its Nombre column
    ''' NULL.
    ''' </summary>
    Private Function _CreaCadenaSurtidosPorTraspaso() As String

        CadenaOuter()

        Dim Cadena As String = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,DS.IDCompania,"
        Cadena += " C.Nombre NombreCompania,DS.IDProducto,Pr.Nombre NombreProducto,DS.IDTipoContenedor,"
        Cadena += " TC.Nombre NombreTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,DS.IDMotivoCancelacion,"
        Cadena += " MC.Nombre NombreMotivoCancelacion,DS.IDEstadoCalidad,ECal.Nombre NombreEstadoCalidad,"
        Cadena += " DS.IDEstadoAsignacion,EA.Nombre NombreEstadoAsignacion,DS.IDEstadoSurtido,"
        Cadena += " ES.Nombre NombreEstadoSurtido,DS.IDEstadoEmpaque,EE.Nombre NombreEstadoEmpaque,"
        Cadena += " DS.IDEstadoCarga,EC.Nombre NombreEstadoCarga,DS.IDProcedencia,P.Nombre NombreProcedencia,"
        Cadena += " IDEmbarque,IDDetalleEmbarque,DocumentoAlternativo,SecuenciaCarga,CantidadImportada,CantidadRequerida,CantidadAsignada,"
        Cadena += " CantidadXPresurtir,CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada,"
        Cadena += " DS.EtiquetaMaestra, DS.Observacion, DS.Nota1, DS.Nota2"
        Cadena += " FROM DetalleSalida AS DS INNER JOIN"
        Cadena += " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        Cadena += " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        Cadena += " TipoContenedor AS TC ON DS.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN"
        Cadena += " MotivoCancelacion AS MC ON DS.IDMotivoCancelacion = MC.IDMotivoCancelacion LEFT OUTER JOIN"
        Cadena += " EstadoCalidad AS ECal ON DS.IDEstadoCalidad = ECal.IDEstadoCalidad LEFT OUTER JOIN"
        Cadena += " EstadoAsignacion AS EA ON DS.IDEstadoAsignacion = EA.IDEstadoAsignacion LEFT OUTER JOIN"
        Cadena += " EstadoSurtido AS ES ON DS.IDEstadoSurtido = ES.IDEstadoSurtido LEFT OUTER JOIN"
        Cadena += " EstadoEmpaque AS EE ON DS.IDEstadoEmpaque = EE.IDEstadoEmpaque LEFT OUTER JOIN"
        Cadena += " EstadoCarga AS EC ON DS.IDEstadoCarga = EC.IDEstadoCarga LEFT OUTER JOIN"
        Cadena += " Procedencia AS P ON DS.IDProcedencia = P.IDProcedencia"
        Cadena += " WHERE "
        ' The subquery filters DetalleConjuntoTraspaso by the same document id. The line therefore
        ' appears only if that document has at least one transfer-set row; otherwise the result is
        ' empty.
        Cadena += "     IDDocumentoSalida In (Select Distinct idDocumentoSalida From DetalleConjuntoTraspaso Where idDocumentoSalida = '" & IDDocumentoSalida & "')"
        ' Only the cancellation ids -1 and -3 pass. A line with a NULL IDMotivoCancelacion never
        ' matches IN, so it is excluded too.
        Cadena += " AND DS.IDMotivoCancelacion in (-1, -3)"
        ' IsNull turns a missing CantidadSurtida into 0, so lines with no recorded picking fail
        ' the > 0 test.
        Cadena += " AND IsNull(DS.CantidadSurtida, 0) > 0 "
        ' Both shipment keys must be NULL, which keeps out lines already placed on any shipment or
        ' shipment detail.
        Cadena += " AND idEmbarque is Null "
        Cadena += " AND idDetalleEmbarque is Null "

        ' With String, VB's = Nothing is also true for an empty string. If either the column or
        ' the direction is blank, the default key order is used. Otherwise both values are
        ' appended verbatim, for example "CantidadSurtida" and "DESC" give "ORDER BY
        ' CantidadSurtida DESC".
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena += " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            Cadena += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns the lines of the current document that are still off any shipment and can be loaded,
    ''' with the weight and volume of their assigned quantity. The inner UNION ALL is wrapped as the
    ''' derived table PorEmbarcar, so the document filter and the ORDER BY at the end apply to both
    ''' branches together.
    ''' </summary>
    Private Function _CreaCadenaConsultaPorEmbarcar() As String

        Dim Cadena As String

        Cadena = "SELECT * FROM (" & vbCrLf
        Cadena += "SELECT DETS.IDDocumentoSalida, DETS.IDDetalleSalida, DETS.IDSubDetalleSalida, DETS.IDCompania, DETS.IDProducto, P.Nombre AS NombreProducto, " & vbCrLf
        Cadena += " 	DETS.IDTipoContenedor, DETS.Lote, DETS.IDTipoLote, DETS.UnidadXCaja, DETS.CajaXConjunto, DETS.IDMotivoCancelacion, DETS.IDEstadoCalidad, " & vbCrLf
        Cadena += " 	DETS.IDEstadoAsignacion, DETS.IDEstadoSurtido, DETS.IDEstadoEmpaque, DETS.IDEstadoCarga, DETS.IDProcedencia, DETS.IDEmbarque, " & vbCrLf
        Cadena += " 	DETS.IDDetalleEmbarque, DETS.SecuenciaCarga, DETS.CantidadRequerida AS Cantidad, DETS.CantidadXPresurtir, " & vbCrLf

        ' Weight is chosen per product. If IDUnidadCubicacion = 1 it uses Peso; otherwise it uses
        ' PesoPieza, in both cases times CantidadAsignada. For example, Peso 2.5 with
        ' CantidadAsignada 10 gives 25. A NULL weight counts as 0. CASE can sit outside SUM
        ' because IDUnidadCubicacion is in the GROUP BY.
        Cadena += " 	CASE P.IDUnidadCubicacion WHEN 1 THEN SUM(ISNULL(P.Peso, 0) * DetS.CantidadAsignada) ELSE SUM(ISNULL(P.PesoPieza, 0) * DetS.CantidadAsignada)END AS Peso," & vbCrLf
        Cadena += " 	CASE P.IDUnidadCubicacion WHEN 1 THEN SUM(ISNULL(P.Volumen, 0) * DetS.CantidadAsignada) ELSE SUM(ISNULL(P.VolumenPieza, 0) * DetS.CantidadAsignada)END AS Volumen" & vbCrLf

        Cadena += " FROM DocumentoSalida DS" & vbCrLf
        Cadena += " 	INNER JOIN DetalleSalida DetS ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida" & vbCrLf
        Cadena += " 	INNER JOIN TipoSalida TS ON DS.IDTipoSalida = TS .IDTipoSalida" & vbCrLf
        Cadena += " 	INNER JOIN Destino D ON DS.IDDestino = D .IDDestino" & vbCrLf
        Cadena += " 	INNER JOIN ConfiguracionCompania CC ON DS.IDCompania = CC.IDCompania" & vbCrLf
        Cadena += " 	INNER JOIN Zona Z ON D.IDZona = Z.IDZona" & vbCrLf
        Cadena += " 	INNER JOIN Producto P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto" & vbCrLf
        Cadena += " 	INNER JOIN ConfiguracionSurtido CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida" & vbCrLf

        ' Only picking configurations with IDTipoSurtido 2 and ArmadoEmbarque 'SI' qualify. The
        ' ConfiguracionSurtido row is matched on warehouse, company and outbound type of the
        ' document.
        Cadena += " WHERE CS.IDTipoSurtido = 2 AND CS.ArmadoEmbarque = 'SI' " & vbCrLf
        ' When SurtidoInterno is 'NO', the line passes. When it is 'SI', the concatenated key
        ' built from the document and line ids must also appear in the DetalleOrdenPresurtido
        ' subquery.
        Cadena += " 	AND (CS.SurtidoInterno = 'NO' OR (CS.SurtidoInterno = 'SI' AND (DetS.IDDocumentoSalida + STR(DetS.IDDetalleSalida) + STR(DetS.IDDetalleSalida)) IN" & vbCrLf
        Cadena += "                           (SELECT     DetS.IDDocumentoSalida + STR(DetS.IDDetalleSalida) + STR(DetS.IDDetalleSalida)" & vbCrLf
        Cadena += "                             FROM          DetalleOrdenPresurtido))) " & vbCrLf
        Cadena += "     AND DetS.IDMotivoCancelacion IS NULL AND (DetS.IDEmbarque IS NULL AND DetS.IDDetalleEmbarque IS NULL) " & vbCrLf
        ' This first branch covers stock-assigning setups. Both the company and the picking
        ' configuration must have AsignaExistencias 'SI', the assignment state must be 2 or 3, and
        ' CantidadAsignada must be positive.
        Cadena += " 	AND (IDEstadoAsignacion IS NOT NULL AND IDEstadoAsignacion IN (2, 3)) " & vbCrLf
        Cadena += " 	AND ((CantidadAsignada IS NOT NULL) AND (CantidadAsignada > 0))" & vbCrLf
        Cadena += " 	AND CC.AsignaExistencias = 'SI' AND CS.AsignaExistencias = 'SI'" & vbCrLf
        Cadena += " GROUP BY P.IDUnidadCubicacion,DETS.IDDocumentoSalida, DETS.IDDetalleSalida, DETS.IDSubDetalleSalida, DETS.IDCompania, DETS.IDProducto, P.Nombre," & vbCrLf
        Cadena += " 	DETS.IDTipoContenedor, DETS.Lote, DETS.IDTipoLote, DETS.UnidadXCaja, DETS.CajaXConjunto, DETS.IDMotivoCancelacion, DETS.IDEstadoCalidad, " & vbCrLf
        Cadena += " 	DETS.IDEstadoAsignacion, DETS.IDEstadoSurtido, DETS.IDEstadoEmpaque, DETS.IDEstadoCarga, DETS.IDProcedencia, DETS.IDEmbarque, " & vbCrLf
        Cadena += " 	DETS.IDDetalleEmbarque, DETS.SecuenciaCarga, DETS.CantidadRequerida, DETS.CantidadXPresurtir" & vbCrLf

        ' UNION ALL keeps every row from both branches without removing duplicates. The branches
        ' differ only in their assignment filters.
        Cadena += " UNION ALL" & vbCrLf

        Cadena += " SELECT DETS.IDDocumentoSalida, DETS.IDDetalleSalida, DETS.IDSubDetalleSalida, DETS.IDCompania, DETS.IDProducto, P.Nombre AS NombreProducto, " & vbCrLf
        Cadena += " 	DETS.IDTipoContenedor, DETS.Lote, DETS.IDTipoLote, DETS.UnidadXCaja, DETS.CajaXConjunto, DETS.IDMotivoCancelacion, DETS.IDEstadoCalidad, " & vbCrLf
        Cadena += " 	DETS.IDEstadoAsignacion, DETS.IDEstadoSurtido, DETS.IDEstadoEmpaque, DETS.IDEstadoCarga, DETS.IDProcedencia, DETS.IDEmbarque, " & vbCrLf
        Cadena += " 	DETS.IDDetalleEmbarque, DETS.SecuenciaCarga, DETS.CantidadRequerida AS Cantidad, DETS.CantidadXPresurtir, " & vbCrLf

        Cadena += " 	CASE P.IDUnidadCubicacion WHEN 1 THEN SUM(ISNULL(P.Peso, 0) * DetS.CantidadAsignada) ELSE SUM(ISNULL(P.PesoPieza, 0) * DetS.CantidadAsignada)END AS Peso," & vbCrLf
        Cadena += " 	CASE P.IDUnidadCubicacion WHEN 1 THEN SUM(ISNULL(P.Volumen, 0) * DetS.CantidadAsignada) ELSE SUM(ISNULL(P.VolumenPieza, 0) * DetS.CantidadAsignada)END AS Volumen" & vbCrLf

        Cadena += " FROM DocumentoSalida DS" & vbCrLf
        Cadena += " 	INNER JOIN DetalleSalida DetS ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida" & vbCrLf
        Cadena += " 	INNER JOIN TipoSalida TS ON DS.IDTipoSalida = TS .IDTipoSalida" & vbCrLf
        Cadena += " 	INNER JOIN Destino D ON DS.IDDestino = D .IDDestino" & vbCrLf
        Cadena += " 	INNER JOIN ConfiguracionCompania CC ON DS.IDCompania = CC.IDCompania" & vbCrLf
        Cadena += " 	INNER JOIN Zona Z ON D.IDZona = Z.IDZona" & vbCrLf
        Cadena += " 	INNER JOIN Producto P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto" & vbCrLf
        Cadena += " 	INNER JOIN ConfiguracionSurtido CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida" & vbCrLf

        Cadena += " WHERE CS.IDTipoSurtido = 2 AND CS.ArmadoEmbarque = 'SI' " & vbCrLf
        Cadena += " 	AND (CS.SurtidoInterno = 'NO' OR (CS.SurtidoInterno = 'SI' AND (DetS.IDDocumentoSalida + STR(DetS.IDDetalleSalida) + STR(DetS.IDDetalleSalida)) IN" & vbCrLf
        Cadena += "                           (SELECT     DetS.IDDocumentoSalida + STR(DetS.IDDetalleSalida) + STR(DetS.IDDetalleSalida)" & vbCrLf
        Cadena += "                             FROM          DetalleOrdenPresurtido))) " & vbCrLf
        Cadena += "     AND DetS.IDMotivoCancelacion IS NULL AND (DetS.IDEmbarque IS NULL AND DetS.IDDetalleEmbarque IS NULL) " & vbCrLf
        ' The second branch covers picking configurations that do not assign stock. It drops the
        ' assignment-state and quantity checks of the first branch and does not look at the
        ' company setting. A line that does not satisfy either branch's filters is not returned.
        Cadena += " 	AND CS.AsignaExistencias = 'NO'" & vbCrLf
        Cadena += " GROUP BY P.IDUnidadCubicacion,DETS.IDDocumentoSalida, DETS.IDDetalleSalida, DETS.IDSubDetalleSalida, DETS.IDCompania, DETS.IDProducto, P.Nombre," & vbCrLf
        Cadena += " 	DETS.IDTipoContenedor, DETS.Lote, DETS.IDTipoLote, DETS.UnidadXCaja, DETS.CajaXConjunto, DETS.IDMotivoCancelacion, DETS.IDEstadoCalidad, " & vbCrLf
        Cadena += " 	DETS.IDEstadoAsignacion, DETS.IDEstadoSurtido, DETS.IDEstadoEmpaque, DETS.IDEstadoCarga, DETS.IDProcedencia, DETS.IDEmbarque, " & vbCrLf
        Cadena += " 	DETS.IDDetalleEmbarque, DETS.SecuenciaCarga, DETS.CantidadRequerida, DETS.CantidadXPresurtir) PorEmbarcar" & vbCrLf
        ' The document filter is applied to the outer derived table, so each branch first
        ' evaluates every qualifying document before rows for other documents are discarded.
        Cadena += " WHERE IDDocumentoSalida = '" & IDDocumentoSalida & "'"
        Cadena += " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"


        Return Cadena

    End Function

    ''' <summary>
    ''' Lists the lines of the current document that are pending shipment, followed by its lines
    ''' already on the current shipment detail. Which views are read depends on the company
    ''' configuration, which is loaded first through ConfiguracionCompania_Class for IDCompania.
    ''' </summary>
    Private Function _CreaCadenaConsultaDetallesDoctoEmbarque() As String

        Dim Cadena As String
        Dim InfoConfCompania As New ConfiguracionCompania_Class

        InfoConfCompania.IDCompania = IDCompania
        InfoConfCompania.SeleccionaProceso()

        ' If loading the configuration sets Err, no text is assigned and the function returns
        ' Nothing.
        If Not InfoConfCompania.Err Then

            Cadena = "(SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
            Cadena += " IDCompania,IDProducto,NombreProducto,IDTipoContenedor,Lote,"
            Cadena += " IDTipoLote,UnidadXCaja,CajaXConjunto,IDMotivoCancelacion,"
            Cadena += " IDEstadoCalidad,IDEstadoAsignacion,IDEstadoSurtido,"
            Cadena += " IDEstadoEmpaque,IDEstadoCarga,IDProcedencia,IDEmbarque,"
            Cadena += " IDDetalleEmbarque,SecuenciaCarga,Cantidad,CantidadXPresurtir,"
            Cadena += " Peso, Volumen"

            ' The comparison is exact. Only "SI" selects the ConAsignacion views; any other value,
            ' including "si" or blank, selects the SinAsignacion views. The same choice is
            ' repeated for the second half, so both halves always read the same kind of view.
            If InfoConfCompania.AsignaExistencias = "SI" Then
                Cadena += " from vDetallesXEmbarcarConAsignacion"
            Else
                Cadena += " from vDetallesXEmbarcarSinAsignacion"
            End If

            Cadena += " WHERE IDDocumentoSalida = '" & IDDocumentoSalida & "')"
            ' The first half filters only by document. The second half also requires IDEmbarque
            ' and IDDetalleEmbarque, so it returns the lines already on this particular shipment
            ' detail.
            Cadena += " UNION ALL "
            Cadena += "(SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
            Cadena += " IDCompania,IDProducto,NombreProducto,IDTipoContenedor,Lote,"
            Cadena += " IDTipoLote,UnidadXCaja,CajaXConjunto,IDMotivoCancelacion,"
            Cadena += " IDEstadoCalidad,IDEstadoAsignacion,IDEstadoSurtido,"
            Cadena += " IDEstadoEmpaque,IDEstadoCarga,IDProcedencia,IDEmbarque,"
            Cadena += " IDDetalleEmbarque,SecuenciaCarga,Cantidad,CantidadXPresurtir,"
            Cadena += " Peso, Volumen"

            If InfoConfCompania.AsignaExistencias = "SI" Then
                Cadena += " from vDetallesEnEmbarqueConAsignacion"
            Else
                Cadena += " from vDetallesEnEmbarqueSinAsignacion"
            End If

            Cadena += " WHERE IDDocumentoSalida = '" & IDDocumentoSalida & "'"
            Cadena += " AND   IDEmbarque = '" & IDEmbarque & "'"
            Cadena += " AND   IDDetalleEmbarque = " & IDDetalleEmbarque.ToString & ")"
            ' This ORDER BY follows the last parenthesized SELECT and applies to the whole union,
            ' so pending and loaded lines come out interleaved by their keys.
            Cadena += " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"

        End If

        InfoConfCompania = Nothing

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns one row per product on the current shipment detail. Every document, destination,
    ''' zone and line column is NULL, and SecuenciaCarga is NULL as well. The NULLs give the same
    ''' thirteen-column shape as the three sequence queries, so this product view can be read in
    ''' place of a sequence grid.
    ''' </summary>
    Private Function _CreaCadenaLibSurtidoConsolidado() As String

        Dim Cadena As String = ""

        Cadena = " SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, NULL AS IDDestino,"
        Cadena += " NULL AS NombreDestino, NULL AS CalleNumero, NULL AS ColoniaPoblacion, NULL AS IDZona,"
        Cadena += " NULL AS NombreZona,NULL AS IDDetalleSalida, NULL AS IDSubDetalleSalida,"
        Cadena += " DETS.IDProducto, P.Nombre AS NombreProducto,NULL AS SecuenciaCarga "
        Cadena += " FROM DetalleSalida DETS INNER JOIN Producto P ON"
        Cadena += " DETS.IDCompania = P.IDCompania"
        Cadena += " AND DETS.IDProducto = P.IDProducto"
        Cadena += " WHERE DETS.IDEmbarque = '" & IDEmbarque & "'"
        Cadena += " AND DETS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        Cadena += " GROUP by DETS.IDProducto,P.Nombre"
        Cadena += " ORDER BY DETS.IDProducto"

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns one row per destination on the current shipment detail, with its address and zone.
    ''' The document, line and product columns are NULL.
    ''' </summary>
    Private Function _CreaCadenaConsultaAsignaSecuenciaDestino() As String

        Dim Cadena As String = ""

        Cadena = " SELECT NULL AS IDDocumentoSalida,NULL AS DocumentoReferencia,DOCS.IDDestino,"
        Cadena += " D.Nombre AS NombreDestino,D.CalleNumero,D.ColoniaPoblacion,D.IDZona,"
        Cadena += " Z.Nombre AS NombreZona,"
        Cadena += " NULL AS IDDetalleSalida,NULL AS IDSubDetalleSalida,"
        ' MIN picks the earliest sequence among the destination's lines. For example, lines with
        ' sequences 3 and 1 show 1.
        Cadena += " NULL AS IDProducto,NULL AS NombreProducto,min(DETS.SecuenciaCarga)SecuenciaCarga"
        Cadena += " FROM DetalleSalida AS DETS INNER JOIN"
        Cadena += " DocumentoSalida AS DOCS ON DETS.IDDocumentoSalida = DOCS.IDDocumentoSalida INNER JOIN"
        Cadena += " Producto AS P ON DETS.IDCompania = P.IDCompania AND DETS.IDProducto = P.IDProducto INNER JOIN"
        Cadena += " Destino AS D ON DOCS.IDDestino = D.IDDestino INNER JOIN"
        Cadena += " Zona AS Z ON D.IDZona = Z.IDZona"
        Cadena += " WHERE DETS.IDEmbarque = '" & IDEmbarque & "'"
        Cadena += " AND DETS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        Cadena += " GROUP BY DOCS.IDDestino,"
        Cadena += " D.Nombre,D.CalleNumero,D.ColoniaPoblacion,D.IDZona,"
        Cadena += " Z.Nombre"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena += " ORDER BY DOCS.IDDestino"
        Else
            Cadena += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns one row per document on the current shipment detail, with its reference, destination
    ''' and zone. SecuenciaCarga is the smallest sequence among that document's lines.
    ''' </summary>
    Private Function _CreaCadenaConsultaAsignaSecuenciaDocumento() As String

        Dim Cadena As String = ""

        Cadena = " SELECT DETS.IDDocumentoSalida,DOCS.DocumentoReferencia,DOCS.IDDestino,"
        Cadena += " D.Nombre AS NombreDestino,D.CalleNumero,D.ColoniaPoblacion,D.IDZona,"
        Cadena += " Z.Nombre AS NombreZona,"
        Cadena += " NULL AS IDDetalleSalida,NULL AS IDSubDetalleSalida,"
        Cadena += " NULL AS IDProducto,NULL AS NombreProducto,min(DETS.SecuenciaCarga)SecuenciaCarga"
        Cadena += " FROM DetalleSalida AS DETS INNER JOIN"
        Cadena += " DocumentoSalida AS DOCS ON DETS.IDDocumentoSalida = DOCS.IDDocumentoSalida INNER JOIN"
        Cadena += " Producto AS P ON DETS.IDCompania = P.IDCompania AND DETS.IDProducto = P.IDProducto INNER JOIN"
        Cadena += " Destino AS D ON DOCS.IDDestino = D.IDDestino INNER JOIN"
        Cadena += " Zona AS Z ON D.IDZona = Z.IDZona"
        Cadena += " WHERE DETS.IDEmbarque = '" & IDEmbarque & "'"
        Cadena += " AND DETS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        ' DocumentoReferencia and the destination columns are in the GROUP BY, so each document
        ' still yields one row as long as it has a single DocumentoSalida row.
        Cadena += " GROUP BY DETS.IDDocumentoSalida,DOCS.DocumentoReferencia,DOCS.IDDestino,"
        Cadena += " D.Nombre,D.CalleNumero,D.ColoniaPoblacion,D.IDZona,"
        Cadena += " Z.Nombre"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena += " ORDER BY DETS.IDDocumentoSalida"
        Else
            Cadena += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns each individual line on the current shipment detail with its own SecuenciaCarga, its
    ''' product name and its document's destination and zone. This is the finest level of the
    ''' sequence grids; it has no grouping.
    ''' </summary>
    Private Function _CreaCadenaConsultaAsignaSecuenciaPartida() As String

        Dim Cadena As String

        Cadena += " SELECT DETS.IDDocumentoSalida,DOCS.DocumentoReferencia,DOCS.IDDestino,"
        Cadena += " D.Nombre AS NombreDestino,D.CalleNumero,D.ColoniaPoblacion,D.IDZona,"
        Cadena += " Z.Nombre AS NombreZona,"
        Cadena += " DETS.IDDetalleSalida,DETS.IDSubDetalleSalida,"
        Cadena += " DETS.IDProducto,P.Nombre AS NombreProducto,DETS.SecuenciaCarga"
        Cadena += " FROM DetalleSalida AS DETS INNER JOIN"
        Cadena += " DocumentoSalida AS DOCS ON DETS.IDDocumentoSalida = DOCS.IDDocumentoSalida INNER JOIN"
        Cadena += " Producto AS P ON DETS.IDCompania = P.IDCompania AND DETS.IDProducto = P.IDProducto INNER JOIN"
        Cadena += " Destino AS D ON DOCS.IDDestino = D.IDDestino INNER JOIN"
        Cadena += " Zona AS Z ON D.IDZona = Z.IDZona"
        Cadena += " WHERE DETS.IDEmbarque = '" & IDEmbarque & "'"
        Cadena += " AND DETS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena += " ORDER BY DETS.IDDocumentoSalida,DETS.IDDetalleSalida,DETS.IDSubdetalleSalida"
        Else
            Cadena += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena

    End Function

    ''' <summary>
    ''' Totals CantidadAssignada on the current shipment detail per product and quality state. For
    ''' example, two lines of one product in state 'A' with 4 and 6 assigned give a single row with
    ''' 10.
    ''' </summary>
    Private Function _CreaCadenaConsultaPreparaSurtido_DALTETRO() As String

        Dim Cadena As String

        Cadena = " SELECT IDProducto,IDEstadoCalidad,SUM(CantidadAsignada) as CantidadAsignada"
        Cadena += " FROM DetalleSalida"
        Cadena += " WHERE IDEmbarque = '" & IDEmbarque & "'"
        Cadena += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        Cadena += " GROUP BY IDProducto,IDEstadoCalidad "

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns the individual lines behind one row of the totals query, ordered by their keys.
    ''' IDCompania, IDProducto and IDEstadoCalidad must be set from that row before this is called.
    ''' IDCompania is appended unquoted, while product and quality are quoted text.
    ''' </summary>
    Private Function _CreaCadenaConsultaPreparaSurtidoDetalles_DALTETRO() As String

        Dim Cadena As String

        Cadena = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        Cadena += " CantidadAsignada"
        Cadena += " FROM DetalleSalida"
        Cadena += " WHERE IDEmbarque = '" & IDEmbarque & "'"
        Cadena += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        Cadena += " AND IDCompania = " & IDCompania.ToString
        Cadena += " AND IDProducto = '" & IDProducto & "'"
        Cadena += " AND IDEstadoCalidad = '" & IDEstadoCalidad & "'"
        Cadena += " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns the keys of the current document's lines that are eligible to be added to a
    ''' shipment. They must have quality 'A', no cancellation, no IDEmbarque, assignment state 2 or
    ''' 3, and a positive assigned quantity. IDDetalleEmbarque is not checked here.
    ''' </summary>
    Private Function _CreaCadenaConsultaArmadoEmbarque() As String

        Dim Cadena As String

        Cadena = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Cadena += " FROM DetalleSalida"
        Cadena += " WHERE IDDocumentoSalida = '" & IDDocumentoSalida & "'"
        Cadena += " AND IDEstadoCalidad = 'A'"
        Cadena += " AND IDMotivoCancelacion is NULL"
        Cadena += " AND IDEmbarque IS NULL"
        Cadena += " AND IDEstadoAsignacion in (2,3)"
        Cadena += " AND (CantidadAsignada IS NOT NULL AND CantidadAsignada > 0)"

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns the company and product of each line on the current shipment detail that has no
    ''' CriterioSurtido row. There is no DISTINCT, so a product appears once per line. The SQL
    ''' dialect comes from the first value of the appSettings key strDB. If that value is not SQL,
    ''' ORA or DB2, no case matches and the function returns Nothing.
    ''' </summary>
    Private Function _CreaCadConsultaNoCriterioSurtido() As String
        Dim Cadena As String
        Dim TipoConexion As String = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        Select Case TipoConexion

            Case "SQL"

                Cadena = " SELECT IDCompania,IDProducto"
                Cadena += " FROM DetalleSalida"
                Cadena += " WHERE IDEmbarque = '" & IDEmbarque & "'"
                Cadena += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                ' SQL Server form: a correlated NOT EXISTS that matches CriterioSurtido on both
                ' company and product.
                Cadena += " AND NOT EXISTS "
                Cadena += " (SELECT CriS.IDCompania,CriS.IDProducto FROM CriterioSurtido CriS"
                Cadena += " WHERE CriS.IDCompania = DetalleSalida.IDCompania AND CriS.IDProducto = DetalleSalida.IDProducto)"

            Case "ORA"

                Cadena = " SELECT IDCompania,IDProducto"
                Cadena += " FROM DetalleSalida"
                Cadena += " WHERE IDEmbarque = '" & IDEmbarque & "'"
                Cadena += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                ' Oracle form: compares the (IDCompania, IDProducto) pair as a row value against
                ' the subquery's pairs.
                Cadena += " AND (IDCompania,IDProducto) NOT IN"
                Cadena += " (SELECT IDCompania, IDProducto FROM CriterioSurtido)"

            Case "DB2"

                Cadena = " SELECT IDCompania,IDProducto"
                Cadena += " FROM DetalleSalida"
                Cadena += " WHERE IDEmbarque = '" & IDEmbarque & "'"
                Cadena += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                ' DB2 form: compares a single text key made of the company converted with CHAR,
                ' followed by the product, against the same key built from CriterioSurtido.
                Cadena += " AND (CHAR(IDCompania) CONCAT IDProducto) NOT IN"
                Cadena += " (SELECT (CHAR(IDCompania) CONCAT IDProducto) FROM CriterioSurtido)"

        End Select

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns each distinct SecuenciaCarga on the current shipment detail in ascending order.
    ''' GROUP BY acts as DISTINCT here, so lines sharing a sequence give one row. A NULL sequence,
    ''' if present, forms its own group.
    ''' </summary>
    Private Function _CreaCadenaConsultaSecuenciasDeCargaEmbarque() As String

        Dim Cadena As String

        Cadena = " SELECT SecuenciaCarga"
        Cadena += " FROM DetalleSalida"
        Cadena += " WHERE IDEmbarque = '" & IDEmbarque & "'"
        Cadena += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        Cadena += " GROUP BY SecuenciaCarga"
        Cadena += " ORDER BY SecuenciaCarga ASC"

        Return Cadena

    End Function

    ''' <summary>
    ''' Returns each document on the current shipment detail once, with its outbound type, company
    ''' and warehouse. DISTINCT collapses the several lines of one document into a single row.
    ''' </summary>
    Private Function _CreaCadenaConsultaDocumentoCamionRemision() As String

        Dim Cadena As String

        Cadena = " SELECT distinct DES.Iddocumentosalida,DS.IDTipoSalida,DS.IdCompania,DS.IDBodega"
        Cadena += " FROM DetalleSalida DES inner join DocumentoSalida DS"
        Cadena += " on DS.IdDocumentoSalida = DES.IdDocumentoSalida"
        Cadena += " WHERE IDEmbarque = '" & IDEmbarque & "'"
        Cadena += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        Return Cadena

    End Function

    ''' <summary>
    ''' Sums CantidadRequerida for one load sequence of the current shipment detail, so
    ''' SecuenciaCarga must be set first. Lines are grouped by product, quality, container, lot,
    ''' packing and the SurtidoInterno setting. For example, two matching lines with 4 and 6
    ''' required give one row with 10.
    ''' </summary>
    Private Function _CreaCadenaConsultaPreparaSurtido() As String

        Dim Cadena As String

        Cadena = " SELECT DETS.IDCompania,DETS.IDProducto,DETS.IDEstadoCalidad,DETS.IDTipoContenedor,"
        Cadena += " DETS.Lote,DETS.IDTipoLote,DETS.UnidadXCaja,DETS.CajaXConjunto,CS.SurtidoInterno,"
        Cadena += " SUM(DETS.CantidadRequerida) as CantidadRequerida,P.ProductoActivo"
        Cadena += " FROM DetalleSalida AS DETS INNER JOIN"
        Cadena += " DocumentoSalida AS DS ON DETS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        Cadena += " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida INNER JOIN"
        ' The inner join with CriterioSurtido drops products that have no picking criteria; those
        ' are the products the NoCriterioSurtido query lists. Only criteria with Pesar 'NO' are
        ' kept.
        Cadena += " CriterioSurtido AS CriSur ON DETS.IDCompania = CriSur.IDCompania AND DETS.IDProducto = CriSur.IDProducto"
        Cadena += " INNER JOIN Producto P ON P.IDCompania=DETS.IDCompania AND P.IDProducto=DETS.IDProducto"
        Cadena += " WHERE CriSur.Pesar = 'NO' "
        ' Products with a ConfiguracionSurtidoPC row for this warehouse, company and product are
        ' excluded.
        Cadena += " AND  NOT EXISTS (SELECT IDBodega,IDCompania,IDProducto"
        Cadena += " FROM ConfiguracionSurtidoPC "
        Cadena += " where IDBodega = DS.IDBodega"
        Cadena += " and IDCompania = DETS.IDCompania"
        Cadena += " and IDProducto = DETS.IDProducto)"
        Cadena += " AND DETS.IDEmbarque = '" & IDEmbarque & "'"
        Cadena += " AND DETS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        Cadena += " AND DETS.SecuenciaCarga =  " & SecuenciaCarga.ToString
        ' A line counts if nothing is assigned yet (NULL or 0). It also counts if a positive
        ' quantity is assigned but its assignment state is NULL or 1. Lines in any other
        ' assignment state with a positive assignment are left out.
        Cadena += " AND ((DETS.CantidadAsignada IS NULL OR DETS.CantidadAsignada = 0) "
        Cadena += " OR (DETS.CantidadAsignada IS NOT NULL AND DETS.CantidadAsignada > 0 AND (DETS.IDEstadoAsignacion IS NULL "
        Cadena += " OR DETS.IDEstadoAsignacion = 1)))"
        Cadena += " GROUP BY DETS.IDCompania,DETS.IDProducto,DETS.IDEstadoCalidad,DETS.IDTipoContenedor,"
        Cadena += " DETS.Lote,DETS.IDTipoLote,DETS.UnidadXCaja,DETS.CajaXConjunto,CS.SurtidoInterno,P.ProductoActivo"
        Cadena += " ORDER BY DETS.IDCompania,DETS.IDProducto,DETS.IDEstadoCalidad,DETS.IDTipoContenedor,"
        Cadena += " DETS.Lote,DETS.IDTipoLote,DETS.UnidadXCaja,DETS.CajaXConjunto,CS.SurtidoInterno"

        Return Cadena

    End Function

#End Region

End Class
