' Builds SQL query text over DetalleSalida rows and their lookup tables, taking every filter from
' the instance's own properties: IDDocumentoSalida, IDEmbarque, IDDetalleEmbarque, IDBodega,
' IDCompania, IDProducto, IDDestino and the date range. String keys are embedded as quoted
' literals with single quotes doubled, and numeric keys are appended through ToString. Every
' builder returns the text without executing it. Most builders end with the same ordering step:
' _OrdenValido checks CampoOrdena and TipoOrdena, and only when both pass are they written into
' ORDER BY; otherwise the method falls back to its own fixed key order. The sort properties, like
' the filter properties, must therefore be set on the instance before a builder is called.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Text.RegularExpressions

Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class

#Region "Genericos"

    ''' <summary>
    ''' Joins two branches with UNION ALL. The first keeps details tied to a shipment line and adds
    ''' that line's state and state name. The second keeps details with no shipment and fills the
    ''' same four shipment columns with NULL, so both branches line up column for column. A detail
    ''' with both shipment keys set falls in the first branch and one with both null falls in the
    ''' second; a detail with only one key set appears in neither.
    ''' </summary>
    Private Function _CreaCadenaDoctosFalAsignacion()
        'Obtiene los detalles, con o sin embarque, que no tengan asignada la cantidad requerida,
        'que no tengan motivo de cancelacion y que pertenezcan al documento de salida dado.

        Dim strSQL As String

        strSQL = " SELECT DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, ISNULL(DetS.CantidadImportada, 0) "

        strSQL = strSQL & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "

        strSQL = strSQL & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DetS.IDProcedencia, "

        strSQL = strSQL & " Proce.Nombre AS NombreProcedencia, DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetE.IDEstadoEmbarque, EE.Nombre AS NombreEstadoEmbarque"

        strSQL = strSQL & " FROM DetalleSalida AS DetS INNER JOIN"

        strSQL = strSQL & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"

        strSQL = strSQL & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia INNER JOIN"

        ' These INNER JOINs drop shipped details whose DetalleEmbarque or EstadoEmbarque row is
        ' missing, so such details are not listed at all.
        strSQL = strSQL & " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque INNER JOIN"

        strSQL = strSQL & " EstadoEmbarque AS EE ON DetE.IDEstadoEmbarque = EE.IDEstadoEmbarque"

        strSQL = strSQL & " WHERE DetS.IDEmbarque IS NOT NULL"

        strSQL = strSQL & " AND DetS.IDDetalleEmbarque IS NOT NULL"

        ' Example: requerida 10 with asignada 4 passes, requerida 10 with asignada 10 is dropped,
        ' and asignada NULL passes whatever requerida is. A NULL requerida with a non-null
        ' asignada makes the comparison unknown, so that row is dropped.
        strSQL = strSQL & " AND (CantidadAsignada IS NULL OR (CantidadRequerida > CantidadAsignada))"


        'Que no tenga motivo de cancelacion
        strSQL = strSQL & " AND IDMotivoCancelacion IS NULL"


        'Que pertenezca al documento dado
        strSQL = strSQL & " AND DetS.IDDocumentoSalida  = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"

        'Uniendo
        strSQL = strSQL & " UNION ALL "


        strSQL = strSQL & " SELECT   DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, ISNULL(DetS.CantidadImportada, 0) "

        strSQL = strSQL & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "

        strSQL = strSQL & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DetS.IDProcedencia, "

        ' These NULL columns keep the names and positions of the first branch's shipment columns;
        ' a column added to or removed from one branch needs the same change in the other, or
        ' UNION ALL rejects the statement.
        strSQL = strSQL & " Proce.Nombre AS NombreProcedencia, NULL AS IDEmbarque, NULL AS IDDetalleEmbarque, NULL AS IDEstadoEmbarque, NULL AS NombreEstadoEmbarque"

        strSQL = strSQL & " FROM DetalleSalida AS DetS INNER JOIN"

        strSQL = strSQL & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"

        strSQL = strSQL & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia"


        strSQL = strSQL & " WHERE DetS.IDEmbarque IS NULL"

        strSQL = strSQL & " AND DetS.IDDetalleEmbarque IS NULL"

        strSQL = strSQL & " AND (CantidadAsignada IS NULL OR (CantidadRequerida > CantidadAsignada))"


        'Que no tenga motivo de cancelacion
        strSQL = strSQL & " AND IDMotivoCancelacion IS NULL"


        'Que pertenezca al documento dado
        strSQL = strSQL & " AND DetS.IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"


        ' The ORDER BY is appended once after both branches, so it sorts the combined result
        ' rather than either branch alone.
        If Not _OrdenValido() Then
            strSQL = strSQL & " ORDER BY DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Takes the document's details that have neither shipment key and no cancellation reason. With
    ''' no join to the shipment tables, the two state columns are returned as NULL so the layout
    ''' matches the other document builders in this region.
    ''' </summary>
    Private Function _CreaCadenaDoctosProcesoNoEmb()
        'Obtiene los documentos sin embarque y detalle embarque

        Dim strSQL As String

        strSQL = " SELECT DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, ISNULL(DetS.CantidadImportada, 0) "

        strSQL = strSQL & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "

        strSQL = strSQL & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DetS.IDProcedencia, "

        strSQL = strSQL & " Proce.Nombre AS NombreProcedencia, DetS.IDEmbarque, DetS.IDDetalleEmbarque, NULL AS IDEstadoEmbarque, NULL AS NombreEstadoEmbarque"

        strSQL = strSQL & " FROM DetalleSalida AS DetS INNER JOIN"

        strSQL = strSQL & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"

        strSQL = strSQL & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia"


        'Que pertenezca al documento dado
        strSQL = strSQL & " WHERE DetS.IDDocumentoSalida  = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"

        strSQL = strSQL & " AND DetS.IDEmbarque IS NULL"


        strSQL = strSQL & " AND DetS.IDDetalleEmbarque IS NULL"


        'Que no tenga motivo de cancelacion
        strSQL = strSQL & " AND DetS.IDMotivoCancelacion IS NULL"


        If Not _OrdenValido() Then
            strSQL = strSQL & " ORDER BY DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Takes the document's details whose shipment line is in a state below 7. The INNER JOINs
    ''' require an existing shipment line and state row, so unshipped details never appear here. No
    ''' IDMotivoCancelacion test is applied, so details with a cancellation reason are kept.
    ''' </summary>
    Private Function _CreaCadenaDoctosProcesoEmb()
        'Obtiene los documentos con embarque y detalle embarque en estatus anterior a facturado

        Dim strSQL As String


        strSQL = " SELECT  DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, ISNULL(DetS.CantidadImportada, 0) "

        strSQL = strSQL & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "

        strSQL = strSQL & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DetS.IDProcedencia, "

        strSQL = strSQL & " Proce.Nombre AS NombreProcedencia, DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetE.IDEstadoEmbarque, EE.Nombre AS NombreEstadoEmbarque"

        strSQL = strSQL & " FROM DetalleSalida AS DetS INNER JOIN"

        strSQL = strSQL & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"

        strSQL = strSQL & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia INNER JOIN"

        strSQL = strSQL & " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque INNER JOIN"

        strSQL = strSQL & " EstadoEmbarque AS EE ON DetE.IDEstadoEmbarque = EE.IDEstadoEmbarque"


        ' Together with the "= 7" test in _CreaCadenaDoctosFacturados, this splits shipped details
        ' into two disjoint sets; a detail whose state is above 7 is returned by neither builder.
        strSQL = strSQL & " WHERE DetE.IDEstadoEmbarque < 7"


        'Que pertenezca al documento dado
        strSQL = strSQL & " AND DetS.IDDocumentoSalida  = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"


        If Not _OrdenValido() Then
            strSQL = strSQL & " ORDER BY DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Uses the same columns and joins as _CreaCadenaDoctosProcesoEmb and differs only in the state
    ''' test, so a change to one column list usually belongs in both.
    ''' </summary>
    Private Function _CreaCadenaDoctosFacturados()
        'Obtiene los documentos con embarque, y detalleEmbarque dentro de este estatus.  

        Dim strSQL As String


        strSQL = " SELECT  DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, ISNULL(DetS.CantidadImportada, 0) "

        strSQL = strSQL & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "

        strSQL = strSQL & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DetS.IDProcedencia, "

        strSQL = strSQL & " Proce.Nombre AS NombreProcedencia, DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetE.IDEstadoEmbarque, EE.Nombre AS NombreEstadoEmbarque"

        strSQL = strSQL & " FROM DetalleSalida AS DetS INNER JOIN"

        strSQL = strSQL & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"

        strSQL = strSQL & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia INNER JOIN"

        strSQL = strSQL & " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque INNER JOIN"

        strSQL = strSQL & " EstadoEmbarque AS EE ON DetE.IDEstadoEmbarque = EE.IDEstadoEmbarque"


        strSQL = strSQL & " WHERE DetE.IDEstadoEmbarque = 7"


        'Que pertenezca al documento dado
        strSQL = strSQL & " AND DetS.IDDocumentoSalida  = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"


        If Not _OrdenValido() Then
            strSQL = strSQL & " ORDER BY DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Compares two totals from the vDiferenciaCierreEmbarque view, the quantity marked to remove
    ''' and the quantity marked to close, per warehouse, company, product and quality state, for the
    ''' instance's IDBodega and IDCompania only.
    ''' </summary>
    Private Function _CreaCadenaDiferenciaCierreEmbarque() As String


        Dim strSQL As String

        strSQL = "SELECT IDBodega,IDCompania,IDProducto,NombreProducto,IDEstadoCalidad,NombreEstadoCalidad,"

        strSQL &= " SUM(CantidadAEliminar) CantidadAEliminar,"

        strSQL &= " SUM(CantidadACerrar) CantidadACerrar,"

        ' Example: rows summing to 12 to remove and 9 to close give Diferencia 3; a negative value
        ' means more is marked to close than to remove.
        strSQL &= " SUM(CantidadAEliminar) - SUM(CantidadACerrar) Diferencia"

        strSQL &= " FROM vDiferenciaCierreEmbarque"

        ' IDBodega and IDCompania are written unquoted through ToString, so the query compares
        ' them as numbers.
        strSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString

        strSQL &= " AND IDCompania = " & Me.IDCompania.ToString

        strSQL &= " GROUP BY IDBodega,IDCompania,IDProducto,NombreProducto,IDEstadoCalidad,NombreEstadoCalidad"


        ' Groups whose totals cancel out, such as 5 and 5, are dropped, so an empty result means
        ' every product in the warehouse and company balances.
        strSQL &= " HAVING SUM(CantidadAEliminar) - SUM(CantidadACerrar) <> 0"


        If Not _OrdenValido() Then
            ' The default order keeps quality states together and lists products inside each
            ' state.
            strSQL &= " ORDER BY IDBodega,IDCompania,IDEstadoCalidad,IDProducto"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Obtiene los datos de la: DetalleSalida 
    ''' </summary>
    ''' <history>
    ''' 09/abr/2010	    Creacion
    ''' </history>
    Private Function _CreaCadenaProductoPorSurtirEmbarque() As String
        Dim strServerName As String = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        Dim strSQL As String

        ' For each product on the given shipment line, returns its weight, its volume, the
        ' GeneraMovPiezas flag from CriterioSurtido and a packing configuration from Armado.
        ' Because these are INNER JOINs, a product lacking a Producto, CriterioSurtido or Armado
        ' row is left out.
        strSQL = "SELECT DetS.IDProducto, P.Peso, P.Volumen, CS.GeneraMovPiezas, A.UnidadXCaja, A.CajaXConjunto"

        strSQL &= " from DetalleSalida AS DetS INNER JOIN"

        strSQL &= " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"

        strSQL &= " CriterioSurtido AS CS ON P.IDCompania = CS.IDCompania AND P.IDProducto = CS.IDProducto INNER JOIN"

        strSQL &= " Armado AS A ON DetS.IDCompania = A.IDCompania AND DetS.IDProducto = A.IDProducto"

        strSQL &= " where DetS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"

        ' IDEmbarque is compared as a quoted string, while IDDetalleEmbarque is appended unquoted
        ' as a number.
        strSQL &= " and DetS.iddetalleEmbarque = " & Me.IDDetalleEmbarque.ToString

        ' The correlated subquery keeps only the Armado rows with the largest units per set for
        ' that product. Example: configurations 6 × 4 = 24 and 12 × 3 = 36 keep only 12 × 3. A tie
        ' such as 6 × 6 and 12 × 3, both 36, keeps both rows.
        strSQL &= " and (A.UnidadXCaja * A.CajaXConjunto) = (select MAX(UnidadXCaja * CajaXConjunto)"

        strSQL &= " FROM Armado "

        strSQL &= " where IDCompania = DetS.IDCompania"

        strSQL &= " and IDProducto = DetS.IDProducto)"

        ' Grouping by every selected column merges several detail lines of the same product into
        ' one row, as a DISTINCT would. Tied Armado rows still give the product one row per
        ' configuration, because their UnidadXCaja and CajaXConjunto differ.
        strSQL &= " group by DetS.IDProducto,P.Peso,P.Volumen,CS.GeneraMovPiezas,A.UnidadXCaja,"

        strSQL &= " A.CajaXConjunto"

        strSQL &= " order by DetS.IDProducto ASC"

        Return strSQL
    End Function

    ''' <summary>
    ''' Obtiene los datos de la: DetalleSalida
    ''' </summary>
    ''' <history>
    ''' 09/abr/2010	    Creacion
    ''' 04/nov/2010     Soporte: Se quita el order by
    ''' </history>
    Private Function _CreaCadenaProductosPorSurtirPCEmbarque() As String

        Dim strSQL As String

        ' Returns the ids of products on the shipment line that have a ConfiguracionSurtidoPC row
        ' for IDBodega. There is no grouping or DISTINCT, so a product appears once for each
        ' matching pair of detail row and configuration row.
        strSQL = "SELECT DetS.IDProducto"

        strSQL &= " from DetalleSalida DetS inner join ConfiguracionSurtidoPC CSPC on "

        strSQL &= " DetS.IDCompania = CSPC.IDCompania"

        strSQL &= " and DetS.IDProducto = CSPC.IDProducto"

        strSQL &= " where DetS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"

        strSQL &= " and DetS.iddetalleEmbarque = " & Me.IDDetalleEmbarque.ToString


        'Que pertenezca a la bodega dada
        strSQL &= " and CSPC.IDBodega = " & Me.IDBodega.ToString


        strSQL &= " ORDER BY DetS.IDProducto ASC"

        Return strSQL

    End Function

    ''' <summary>
    ''' Decides whether CampoOrdena and TipoOrdena may be written straight into an ORDER BY clause;
    ''' every caller uses its own default order when this returns False.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' If either sort property is unset, the caller's default order is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return False
        End If

        ' One identifier is either a plain name starting with a letter or underscore, or any
        ' bracketed text without a closing bracket, optionally joined by dots. Example:
        ' "DetS.IDProducto" and "[Nombre Producto]" match, while "IDProducto DESC" does not,
        ' because of the space followed by a second word.
        Dim strIdentificador As String = "(\[[^\]]+\]|[A-Za-z_][A-Za-z0-9_]*)(\.(\[[^\]]+\]|[A-Za-z_][A-Za-z0-9_]*))*"

        ' The whole of CampoOrdena must be a comma-separated list of such identifiers, and
        ' TipoOrdena must be exactly ASC or DESC in any case. TipoOrdena is appended once after
        ' the list, so "IDProducto, Nombre" with "DESC" sorts only Nombre descending, and
        ' IDProducto keeps SQL's default ascending order.
        Return Regex.IsMatch(CStr(CampoOrdena), "^\s*" & strIdentificador & "(\s*,\s*" & strIdentificador & ")*\s*$") _
            AndAlso Regex.IsMatch(CStr(TipoOrdena), "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)
    End Function


#End Region

#Region "Listados"
    ''' <summary>
    ''' Obtener la información de todos los surtidos de un documento.
    ''' </summary>
    ''' <history>
    ''' 21/04/2010  Creación
    ''' </history>
    Private Function _CreaCadenaDetallesDeUnDocumentoConEmbarque() As String

        CadenaOuter()

        ' Lists every detail of one shipment line, optionally narrowed to one document, with a
        ' name for each lookup key. Compania and Producto are INNER JOINs, so a detail missing
        ' either row disappears. The container, cancellation, state and procedencia joins are LEFT
        ' OUTER, so a detail with a null or unmatched key still appears with a NULL name.
        Dim strSQL As String

        ' Nombres de campos agregados: 16 de marzo de 2009
        strSQL = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,DS.IDCompania,"

        strSQL &= " C.Nombre NombreCompania,DS.IDProducto,Pr.Nombre NombreProducto,DS.IDTipoContenedor,"

        strSQL &= " TC.Nombre NombreTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,DS.IDMotivoCancelacion,"

        strSQL &= " MC.Nombre NombreMotivoCancelacion,DS.IDEstadoCalidad,ECal.Nombre NombreEstadoCalidad,"

        strSQL &= " DS.IDEstadoAsignacion,EA.Nombre NombreEstadoAsignacion,DS.IDEstadoSurtido,"

        strSQL &= " ES.Nombre NombreEstadoSurtido,DS.IDEstadoEmpaque,EE.Nombre NombreEstadoEmpaque,"

        strSQL &= " DS.IDEstadoCarga,EC.Nombre NombreEstadoCarga,DS.IDProcedencia,P.Nombre NombreProcedencia,"

        ' Unqualified columns such as IDEmbarque, Lote and the quantities resolve to DetalleSalida
        ' only while no joined table has a column of the same name; adding one to a lookup table
        ' would make them ambiguous.
        strSQL &= " IDEmbarque,IDDetalleEmbarque,SecuenciaCarga,CantidadImportada,CantidadRequerida,CantidadAsignada,"

        strSQL &= " CantidadXPresurtir,CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada,"

        strSQL &= " DS.Observacion, DS.Nota1, DS.Nota2"

        strSQL &= " FROM DetalleSalida AS DS INNER JOIN"

        strSQL &= " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"

        strSQL &= " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"

        strSQL &= " TipoContenedor AS TC ON DS.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN"

        strSQL &= " MotivoCancelacion AS MC ON DS.IDMotivoCancelacion = MC.IDMotivoCancelacion LEFT OUTER JOIN"

        strSQL &= " EstadoCalidad AS ECal ON DS.IDEstadoCalidad = ECal.IDEstadoCalidad LEFT OUTER JOIN"

        strSQL &= " EstadoAsignacion AS EA ON DS.IDEstadoAsignacion = EA.IDEstadoAsignacion LEFT OUTER JOIN"

        strSQL &= " EstadoSurtido AS ES ON DS.IDEstadoSurtido = ES.IDEstadoSurtido LEFT OUTER JOIN"

        strSQL &= " EstadoEmpaque AS EE ON DS.IDEstadoEmpaque = EE.IDEstadoEmpaque LEFT OUTER JOIN"

        strSQL &= " EstadoCarga AS EC ON DS.IDEstadoCarga = EC.IDEstadoCarga LEFT OUTER JOIN"

        strSQL &= " Procedencia AS P ON DS.IDProcedencia = P.IDProcedencia"


        'Que pertenezca al embarque dado
        strSQL &= " WHERE IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"


        'Que pertenezca al detalle de embarque dado
        strSQL &= " AND IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString


        'Que pertenezca al documento dado (OPCIONAL)
        If Me.IDDocumentoSalida <> Nothing Then
            ' When IDDocumentoSalida is unset, no document filter is added and the shipment line
            ' is listed across all of its documents.
            strSQL &= " AND IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
        End If

        If Not _OrdenValido() Then
            ' The default order groups rows by document and then by detail and subdetail.
            strSQL &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Obtiene los detalles de un documento de salida que NO tiene embarque, y que se puede cancelar (o sea, que no tenga motivo o cancelación).
    ''' </summary>
    ''' <history>
    ''' 21/04/2010  Creación
    ''' </history>
    Private Function _CreaCadenaDetallesDeUnDocumentoSinEmbarqueParaCancelar() As String

        CadenaOuter()

        ' Uses the same columns and joins as _CreaCadenaDetallesDeUnDocumentoConEmbarque, but
        ' filters by document instead of by shipment line. The three filters below together leave
        ' only the details that still have no shipment and no cancellation reason.
        Dim strSQL As String

        ' Nombres de campos agregados: 16 de marzo de 2009
        strSQL = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,DS.IDCompania,"

        strSQL &= " C.Nombre NombreCompania,DS.IDProducto,Pr.Nombre NombreProducto,DS.IDTipoContenedor,"

        strSQL &= " TC.Nombre NombreTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,DS.IDMotivoCancelacion,"

        strSQL &= " MC.Nombre NombreMotivoCancelacion,DS.IDEstadoCalidad,ECal.Nombre NombreEstadoCalidad,"

        strSQL &= " DS.IDEstadoAsignacion,EA.Nombre NombreEstadoAsignacion,DS.IDEstadoSurtido,"

        strSQL &= " ES.Nombre NombreEstadoSurtido,DS.IDEstadoEmpaque,EE.Nombre NombreEstadoEmpaque,"

        strSQL &= " DS.IDEstadoCarga,EC.Nombre NombreEstadoCarga,DS.IDProcedencia,P.Nombre NombreProcedencia,"

        strSQL &= " IDEmbarque,IDDetalleEmbarque,SecuenciaCarga,CantidadImportada,CantidadRequerida,CantidadAsignada,"

        strSQL &= " CantidadXPresurtir,CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada,"

        strSQL &= " DS.Observacion, DS.Nota1, DS.Nota2"

        strSQL &= " FROM DetalleSalida AS DS INNER JOIN"

        strSQL &= " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"

        strSQL &= " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"

        strSQL &= " TipoContenedor AS TC ON DS.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN"

        strSQL &= " MotivoCancelacion AS MC ON DS.IDMotivoCancelacion = MC.IDMotivoCancelacion LEFT OUTER JOIN"

        strSQL &= " EstadoCalidad AS ECal ON DS.IDEstadoCalidad = ECal.IDEstadoCalidad LEFT OUTER JOIN"

        strSQL &= " EstadoAsignacion AS EA ON DS.IDEstadoAsignacion = EA.IDEstadoAsignacion LEFT OUTER JOIN"

        strSQL &= " EstadoSurtido AS ES ON DS.IDEstadoSurtido = ES.IDEstadoSurtido LEFT OUTER JOIN"

        strSQL &= " EstadoEmpaque AS EE ON DS.IDEstadoEmpaque = EE.IDEstadoEmpaque LEFT OUTER JOIN"

        strSQL &= " EstadoCarga AS EC ON DS.IDEstadoCarga = EC.IDEstadoCarga LEFT OUTER JOIN"

        strSQL &= " Procedencia AS P ON DS.IDProcedencia = P.IDProcedencia"


        'Que pertenezca al documento dado
        strSQL &= " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"


        'Que NO tenga embarque
        strSQL &= " AND IDEmbarque IS NULL"


        'Que NO tenga detalle de embarque
        strSQL &= " AND IDDetalleEmbarque IS NULL"

        'Que NO tenga motivo de cancelacion
        strSQL &= " AND DS.IDMotivoCancelacion IS NULL"


        If Not _OrdenValido() Then
            strSQL &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds one row per output document holding the given product, inside the warehouse, company
    ''' and date range, with the detail quantities summed per document and the destination name
    ''' attached. The inventory view is chosen by iTipoReporte. The query has two parenthesised
    ''' branches joined by UNION, followed by a single ORDER BY.
    ''' </summary>
    Private Function _CreaCadenaDetallesDeUnDocumentoPorProductoRequerido(ByVal iTipoReporte As Integer) As String


        Dim strSQL As String

        ' NULL AS IDTipoTransaccion adds an always-empty column, so each row has that column name
        ' with no value.
        strSQL = "(SELECT DS.IDDocumentoSalida, DocS.IDDestino, D.Nombre, NULL AS IDTipoTransaccion, SUM(ISNULL(DS.CantidadRequerida, 0)) AS CantidadRequerida, "

        strSQL &= " SUM(ISNULL(DS.CantidadAsignada, 0)) AS CantidadAsignada, SUM(ISNULL(DS.CantidadSurtida, 0)) AS CantidadSurtida, "

        strSQL &= " SUM(ISNULL(DS.CantidadCargada, 0))   AS CantidadCargada"

        strSQL &= " FROM .DetalleSalida AS DS INNER JOIN"

        strSQL &= " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"

        strSQL &= " Destino AS D ON DocS.IDDestino = D.IDDestino LEFT OUTER JOIN"


        ' Only the values 1, 2 and 3 write a view name into the FROM clause: total available,
        ' available without location, and available in location. The same choice is repeated in
        ' the second branch.
        Select Case iTipoReporte

            Case 1

                strSQL &= " vInventarioDisponibleTotal vID"
            Case 2

                strSQL &= " vInventarioDisponibleSinUbicacion vID"

            Case 3

                strSQL &= " vInventarioDisponibleEnUbicacion vID"

        End Select

        ' Neither branch selects a column from vID, so the view only decides which detail rows
        ' survive and how often each feeds the SUMs. If the view has several rows for the same
        ' warehouse, company and product, each detail row is repeated once per match before
        ' summing.
        strSQL &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto "


        strSQL &= " WHERE DocS.IDBodega = " & Me.IDBodega.ToString


        ' IDDestino is optional; when it is unset, documents for every destination are included.
        If Me.IDDestino <> Nothing Then
            strSQL &= " AND DocS.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"
        End If

        ' Both date bounds are inclusive, so documents dated exactly at FechaInicial or FechaFinal
        ' are counted.
        strSQL &= " AND DocS.FechaDocumento >= " & FormateaFechaHora(Me.FechaInicial)

        strSQL &= " AND DocS.FechaDocumento <= " & FormateaFechaHora(Me.FechaFinal)

        strSQL &= " AND DS.IDCompania = " & Me.IDCompania.ToString

        ' IDProducto is always applied and is required; each row reports one product's quantities
        ' per document.
        strSQL &= " AND DS.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        strSQL &= " GROUP BY DS.IDDocumentoSalida,DocS.IDDestino,D.Nombre)"


        ' Warehouse, company and product are fixed by the WHERE, so a document's detail rows
        ' either all match the view or none do. A matched document yields identical rows in both
        ' branches, and UNION keeps only one copy. An unmatched document comes only from the first
        ' branch.
        strSQL &= " UNION "

        strSQL &= "(SELECT DS.IDDocumentoSalida, DocS.IDDestino, D.Nombre, NULL AS IDTipoTransaccion, SUM(ISNULL(DS.CantidadRequerida, 0)) AS CantidadRequerida, "

        strSQL &= " SUM(ISNULL(DS.CantidadAsignada, 0)) AS CantidadAsignada, SUM(ISNULL(DS.CantidadSurtida, 0)) AS CantidadSurtida, SUM(ISNULL(DS.CantidadCargada, 0)) "

        strSQL &= " AS CantidadCargada"

        strSQL &= " FROM DetalleSalida AS DS INNER JOIN"

        strSQL &= " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"

        ' In this branch the view is joined with INNER JOIN, so only documents whose product
        ' appears in the chosen view produce rows here.
        strSQL &= " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"

        Select Case iTipoReporte

            Case 1

                strSQL &= " vInventarioDisponibleTotal vID"
            Case 2

                strSQL &= " vInventarioDisponibleSinUbicacion vID"

            Case 3

                strSQL &= " vInventarioDisponibleEnUbicacion vID"

        End Select

        strSQL &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"


        strSQL &= " WHERE  DocS.IDBodega = " & Me.IDBodega.ToString


        If Me.IDDestino <> Nothing Then
            strSQL &= " AND DocS.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"
        End If


        strSQL &= " AND DocS.FechaDocumento >= " & FormateaFechaHora(Me.FechaInicial)
        strSQL &= " AND DocS.FechaDocumento <= " & FormateaFechaHora(Me.FechaFinal)


        strSQL &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        strSQL &= " AND DS.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        strSQL &= " GROUP BY DS.IDDocumentoSalida,DocS.IDDestino,D.Nombre)"

        'Para procesar lo ordena
        If Not _OrdenValido() Then
            ' The default sort by IDDocumentoSalida works on the combined result because both
            ' branches expose that column under the same name.
            strSQL &= " ORDER BY IDDocumentoSalida"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Works like _CreaCadenaDetallesDeUnDocumentoPorProductoRequerido but without the destination
    ''' join. Each row carries the document date as FechaHora instead of the destination, which
    ''' suits a listing across the period.
    ''' </summary>
    Private Function _CreaCadenaDetallesDeUnDocumentoPorProductoRequeridoPorPeriodo(ByVal iTipoReporte As Integer) As String


        Dim strSQL As String

        strSQL = "(SELECT  DocS.FechaDocumento AS FechaHora, DocS.IDDocumentoSalida, SUM(ISNULL(DS.CantidadRequerida, 0)) AS CantidadRequerida, SUM(ISNULL(DS.CantidadAsignada, "

        strSQL &= " 0)) AS CantidadAsignada, SUM(ISNULL(DS.CantidadSurtida, 0)) AS CantidadSurtida, SUM(ISNULL(DS.CantidadCargada, 0)) AS CantidadCargada"

        strSQL &= " FROM DetalleSalida AS DS INNER JOIN"

        strSQL &= " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida LEFT OUTER JOIN"

        Select Case iTipoReporte

            Case 1

                strSQL &= " vInventarioDisponibleTotal vID"
            Case 2

                strSQL &= " vInventarioDisponibleSinUbicacion vID"

            Case 3

                strSQL &= " vInventarioDisponibleEnUbicacion vID"

        End Select

        strSQL &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"


        strSQL &= " WHERE DocS.IDBodega = " & Me.IDBodega.ToString


        If Me.IDDestino <> Nothing Then
            strSQL &= " AND DocS.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"
        End If


        strSQL &= " AND DocS.FechaDocumento >= " & FormateaFechaHora(Me.FechaInicial)
        strSQL &= " AND DocS.FechaDocumento <= " & FormateaFechaHora(Me.FechaFinal)

        strSQL &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        strSQL &= " AND DS.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        ' Adding FechaDocumento to the grouping lets each document's date be selected next to its
        ' totals without aggregating it.
        strSQL &= " GROUP BY DocS.FechaDocumento, DocS.IDDocumentoSalida)"

        strSQL &= " UNION "

        strSQL &= "(SELECT  DocS.FechaDocumento AS FechaHora, DocS.IDDocumentoSalida, SUM(ISNULL(DS.CantidadRequerida, 0)) AS CantidadRequerida, SUM(ISNULL(DS.CantidadAsignada, "

        strSQL &= " 0)) AS CantidadAsignada, SUM(ISNULL(DS.CantidadSurtida, 0)) AS CantidadSurtida, SUM(ISNULL(DS.CantidadCargada, 0)) AS CantidadCargada"

        strSQL &= " FROM DetalleSalida AS DS INNER JOIN"

        strSQL &= " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"

        Select Case iTipoReporte

            Case 1

                strSQL &= " vInventarioDisponibleTotal vID"
            Case 2

                strSQL &= " vInventarioDisponibleSinUbicacion vID"

            Case 3

                strSQL &= " vInventarioDisponibleEnUbicacion vID"

        End Select

        strSQL &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"

        strSQL &= " WHERE DocS.IDBodega = " & Me.IDBodega.ToString


        If Me.IDDestino <> Nothing Then
            strSQL &= " AND DocS.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"
        End If


        strSQL &= " AND DocS.FechaDocumento >= " & FormateaFechaHora(Me.FechaInicial)
        strSQL &= " AND DocS.FechaDocumento <= " & FormateaFechaHora(Me.FechaFinal)

        strSQL &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        strSQL &= " AND DS.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        strSQL &= " GROUP BY DocS.FechaDocumento, DocS.IDDocumentoSalida)"

        If Not _OrdenValido() Then
            ' By default rows come out by document date, earliest first.
            strSQL &= " ORDER BY DocS.FechaDocumento"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return strSQL

    End Function


#End Region

End Class
