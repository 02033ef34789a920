' Builds SQL SELECT text over outbound detail lines (DetalleSalida) for picking, assignment and
' shipment screens. No method here opens a connection or runs a query; each one only returns the
' string. Every builder reads its filter values from the current instance's properties, such as
' IDEmbarque, IDDetalleEmbarque, IDDocumentoSalida and the product and lot fields, so those must
' be set before the call. Several builders share one ordering rule: when CampoOrdena and
' TipoOrdena are both set they are appended verbatim after ORDER BY; otherwise a fixed key order
' on document, detail and subdetail is used.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Security
Imports System.Drawing
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Configuration

Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class

#Region "                     Métodos Auxiliares Privadas"

    ''' <summary>
    ''' Returns one row per unassigned detail line that matches every product attribute of this
    ''' instance within one shipment detail and load sequence. CantidadDetalle is the total already
    ''' broken down into DesgloseDetalleTareaSurtido, so comparing it with CantidadRequerida shows
    ''' what is still uncovered. Example: a line requiring 10 with breakdown rows of 4 and 3 returns
    ''' CantidadDetalle 7. A line with no breakdown rows returns 0 because of the LEFT join and
    ''' ISNULL.
    ''' </summary>
    Private Function _CreaCadenaConsultaPreparaSurtidoDetalles() As String

        Dim cadena As String

        cadena = " SELECT DETS.IDDocumentoSalida,DETS.IDDetalleSalida,DETS.IDSubdetalleSalida,"
        cadena = cadena & " DETS.CantidadRequerida, SUM(ISNULL(DDTS.CantidadRequerida,0)) AS CantidadDetalle"
        cadena = cadena & " FROM DetalleSalida AS DETS LEFT OUTER JOIN"
        cadena = cadena & " DesgloseDetalleTareaSurtido AS DDTS ON DETS.IDDocumentoSalida = DDTS.IDDocumentoSalida AND DETS.IDDetalleSalida = DDTS.IDDetalleSalida AND "
        cadena = cadena & " DETS.IDSubDetalleSalida = DDTS.IDSubDetalleSalida INNER JOIN"
        cadena = cadena & " DocumentoSalida AS DS ON DETS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        ' The INNER joins keep only lines whose document has a ConfiguracionSurtido row for its
        ' warehouse, company and exit type, which is what makes the SurtidoInterno filter below
        ' possible.
        cadena = cadena & " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida"

        ' IDCompania, IDDetalleEmbarque and SecuenciaCarga are written as bare numbers, while
        ' product, quality state, shipment and SurtidoInterno are enclosed in quotes as text.
        cadena = cadena + " WHERE DETS.IDCompania = " + IDCompania.ToString
        cadena = cadena + " AND DETS.IDProducto = '" + IDProducto + "'"
        cadena = cadena + " AND DETS.IDEstadoCalidad = '" + IDEstadoCalidad + "'"
        cadena = cadena + " AND DETS.IDEmbarque = '" + IDEmbarque + "'"
        cadena = cadena + " AND DETS.IDDetalleEmbarque = " + IDDetalleEmbarque.ToString
        cadena = cadena + " AND DETS.SecuenciaCarga =  " + SecuenciaCarga.ToString
        cadena = cadena + " AND CS.SurtidoInterno = '" + SurtidoInterno + "'"
        ' A line counts as unassigned when CantidadAsignada is NULL or zero; any positive
        ' assignment removes it from the result.
        cadena = cadena & " AND (DETS.CantidadAsignada IS NULL OR DETS.CantidadAsignada = 0) "

        ' Zero in IDTipoContenedor stands for no container type and is matched against NULL, so a
        ' line stored with container type 0 is not found this way.
        If IDTipoContenedor <> 0 Then
            cadena = cadena + " AND DETS.IDTipoContenedor = " + IDTipoContenedor.ToString
        Else
            cadena = cadena & " AND DETS.IDTipoContenedor IS NULL"
        End If

        ' In Visual Basic, a string compared with Nothing treats Nothing as the empty string, so
        ' an empty Lote also selects the IS NULL branch; the same holds for IDTipoLote below.
        If Lote <> Nothing Then
            cadena = cadena + " AND DETS.Lote = '" + Lote + "'"
        Else
            cadena = cadena + " AND DETS.Lote IS NULL"
        End If

        If IDTipoLote <> Nothing Then
            cadena = cadena + " AND DETS.IDTipoLote = '" + IDTipoLote + "'"
        Else
            cadena = cadena + " AND DETS.IDTipoLote IS NULL"
        End If

        ' Packing is matched only when both factors are nonzero. If either is zero, both columns
        ' must be NULL, so UnidadXCaja 12 with CajaXConjunto 0 looks for lines with no packing at
        ' all.
        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            ' InvariantCulture keeps a dot as the decimal separator regardless of the thread's
            ' culture, so the number stays valid SQL.
            cadena = cadena + " AND DETS.UnidadXCaja = " + UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)
            cadena = cadena + " AND DETS.CajaXConjunto = " + CajaXConjunto.ToString
        Else
            cadena = cadena + " AND DETS.UnidadXCaja IS NULL"
            cadena = cadena + " AND DETS.CajaXConjunto IS NULL "

        End If

        ' Grouping on the line key and its own required quantity collapses the joined breakdown
        ' rows to one row per line while letting SUM add their quantities.
        cadena = cadena & " GROUP BY DETS.IDDocumentoSalida,DETS.IDDetalleSalida,DETS.IDSubdetalleSalida,DETS.CantidadRequerida"
        cadena = cadena & " ORDER BY DETS.IDDocumentoSalida,DETS.IDDetalleSalida,DETS.IDSubdetalleSalida"

        Return cadena

    End Function

    ''' <summary>
    ''' Returns full detail lines of one output document, with the names of their company, product
    ''' and every status, restricted to lines that have at least one DetalleAsignaExistencia row. A
    ''' line appears once per matching DetalleAsignaExistencia row, since there is no grouping.
    ''' Lines without a shipment are always eligible. Lines with a shipment are eligible only when
    ''' their shipment detail is in state 2, or in state 3 with no DetalleTareaSurtido row for that
    ''' shipment detail in state 5 that has a user.
    ''' </summary>
    Private Function _CreaCadenaDesAsignaExistencia() As String

        Dim cadena As String

        ' Shipment detail keys are compared as IDEmbarque concatenated with
        ' STR(IDDetalleEmbarque). STR right-aligns the number in ten characters, so shipment 'E1'
        ' detail 7 becomes 'E1' followed by nine spaces and '7'. Both sides are built the same
        ' way, so the IN lists match.
        cadena = "  SELECT DS.IDDocumentoSalida,DS.IDDetalleSalida,DS.IDSubDetalleSalida,DS.IDCompania, C.Nombre NombreCompania,DS.IDProducto," & _
                        " 	Pr.Nombre NombreProducto,DS.IDTipoContenedor, TC.Nombre NombreTipoContenedor,DS.Lote,DS.IDTipoLote,DS.UnidadXCaja,DS.CajaXConjunto," & _
                        " 	DS.IDMotivoCancelacion, MC.Nombre NombreMotivoCancelacion,DS.IDEstadoCalidad,ECal.Nombre NombreEstadoCalidad, " & _
                        " 	DS.IDEstadoAsignacion,EA.Nombre NombreEstadoAsignacion,DS.IDEstadoSurtido, ES.Nombre NombreEstadoSurtido," & _
                        " 	DS.IDEstadoEmpaque,EE.Nombre NombreEstadoEmpaque, DS.IDEstadoCarga,EC.Nombre NombreEstadoCarga,DS.IDProcedencia," & _
                        " 	P.Nombre NombreProcedencia, DS.IDEmbarque,DS.IDDetalleEmbarque,DS.DocumentoAlternativo,DS.SecuenciaCarga,DS.CantidadImportada," & _
                        " 	DS.CantidadRequerida, DS.CantidadAsignada,DS.CantidadXPresurtir,DS.CantidadPresurtida,DS.CantidadSurtida,DS.CantidadEmpacada," & _
                        " 	DS.CantidadCargada, DS.Observacion, DS.Nota1, DS.Nota2 " & _
                        " FROM DetalleSalida DS" & _
                        " 	INNER JOIN DetalleAsignaExistencia DAE ON DS.IDDocumentoSalida = DAE.IDDocumentoSalida AND DS.IDDetalleSalida = DAE.IDDetalleSalida AND DS.IDSubDetalleSalida = DAE.IDSubDetalleSalida" & _
                        " 	INNER JOIN Compania C ON DS.IDCompania = C.IDCompania " & _
                        " 	INNER JOIN Producto Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto " & _
                        " 	LEFT JOIN TipoContenedor TC ON DS.IDTipoContenedor = TC.IDTipoContenedor " & _
                        " 	LEFT JOIN MotivoCancelacion MC ON DS.IDMotivoCancelacion = MC.IDMotivoCancelacion " & _
                        " 	LEFT JOIN EstadoCalidad ECal ON DS.IDEstadoCalidad = ECal.IDEstadoCalidad " & _
                        " 	LEFT JOIN EstadoAsignacion EA ON DS.IDEstadoAsignacion = EA.IDEstadoAsignacion " & _
                        " 	LEFT JOIN EstadoSurtido ES ON DS.IDEstadoSurtido = ES.IDEstadoSurtido " & _
                        " 	LEFT JOIN EstadoEmpaque EE ON DS.IDEstadoEmpaque = EE.IDEstadoEmpaque " & _
                        " 	LEFT JOIN EstadoCarga EC ON DS.IDEstadoCarga = EC.IDEstadoCarga " & _
                        " 	LEFT JOIN Procedencia P ON DS.IDProcedencia = P.IDProcedencia " & _
                        " WHERE  DS.IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'" & _
                        " 	AND ((DS.IDEmbarque is null and DS.IDDetalleEmbarque is null) " & _
                        " 		   OR(DS.IDEmbarque IS NOT NULL AND DS.IDDetalleEmbarque IS NOT NULL " & _
                        " 		        AND IDEmbarque + STR(IDDetalleEmbarque) IN ( SELECT IDEmbarque + STR(IDDetalleEmbarque) FROM DetalleEmbarque WHERE IDEstadoEmbarque = 2 " & _
                        " 		        OR ( IDEstadoEmbarque = 3  AND IDEmbarque + STR(IDDetalleEmbarque) NOT IN  (SELECT IDEmbarque + STR(IDDetalleEmbarque) FROM DetalleTareaSurtido WHERE IDEstadoTarea = 5 " & _
                        " 		        AND IDUsuario IS NOT NULL )))))" & _
                        " ORDER BY DS.IDDocumentoSalida,DS.IDDetalleSalida,DS.IDSubDetalleSalida"

        Return cadena
    End Function

    ''' <summary>
    ''' Lists every detail line on one shipment detail with its document reference, destination and
    ''' product names. NULL quantities are reported as 0 so callers can do arithmetic on them, and
    ''' the INNER joins drop lines whose product or destination row is missing.
    ''' </summary>
    Private Function _CreaCadenaConsultaDetallesDeDetalleEmbarque() As String

        Dim Cadena As String

        Cadena = " SELECT DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre AS NombreDestino, DetS.IDCompania, "
        Cadena = Cadena & " DetS.IDProducto, P.Nombre AS NombreProducto, DetS.IDMotivoCancelacion, DetS.IDEstadoSurtido, ISNULL(DetS.CantidadImportada, 0) AS CantidadImportada, "
        Cadena = Cadena & " ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, ISNULL(DetS.CantidadSurtida, 0) "
        Cadena = Cadena & " AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DS.IDTipoBackOrder"
        Cadena = Cadena & " FROM DetalleSalida AS DetS INNER JOIN"
        Cadena = Cadena & " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        Cadena = Cadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        Cadena = Cadena & " Destino AS D ON DS.IDDestino = D.IDDestino"
        Cadena = Cadena & " WHERE DetS.IDEmbarque = '" + IDEmbarque + "'"
        Cadena = Cadena & " AND DetS.IDDetalleEmbarque = " + IDDetalleEmbarque.ToString

        ' Or evaluates both tests. If either value is empty, for example CampoOrdena set but
        ' TipoOrdena empty, the fixed order is used instead of a half-built clause.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY DetS.IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            ' CampoOrdena goes straight into the ORDER BY, so it must name a column valid for this
            ' FROM clause, for example DetS.IDProducto or the alias NombreProducto.
            Cadena = Cadena & " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return Cadena
    End Function

    ''' <summary>
    ''' Returns the same columns as the previous builder, with optional narrowing by destination and
    ''' by storage-definition class reached through Producto, DefinicionAlmacenaje and
    ''' ClaseDefinicionAlmacenaje. Products without that chain are dropped by the INNER joins even
    ''' when no class filter is set.
    ''' </summary>
    Private Function _CreaCadenaConsultaDetallesDeDetalleEmbarqueGeneral() As String

        Dim Cadena As String

        Cadena = " SELECT DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre AS NombreDestino, DetS.IDCompania, "
        Cadena = Cadena & " DetS.IDProducto, P.Nombre AS NombreProducto, DetS.IDMotivoCancelacion, DetS.IDEstadoSurtido, ISNULL(DetS.CantidadImportada, 0) AS CantidadImportada, "
        Cadena = Cadena & " ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, ISNULL(DetS.CantidadSurtida, 0) "
        Cadena = Cadena & " AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DS.IDTipoBackOrder"
        Cadena = Cadena & " FROM DetalleSalida AS DetS INNER JOIN"
        Cadena = Cadena & " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        Cadena = Cadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        Cadena = Cadena & " DefinicionAlmacenaje AS DA ON P.IDDefinicionAlmacenaje = DA.IDDefinicionAlmacenaje INNER JOIN"
        Cadena = Cadena & " ClaseDefinicionAlmacenaje AS CDA ON DA.IDClaseDefinicionAlmacenaje = CDA.IDClaseDefinicionAlmacenaje INNER JOIN"
        Cadena = Cadena & " Destino AS D ON DS.IDDestino = D.IDDestino"
        Cadena = Cadena & " WHERE DetS.IDEmbarque = '" + IDEmbarque + "'"
        Cadena = Cadena & " AND DetS.IDDetalleEmbarque = " + IDDetalleEmbarque.ToString

        ' An empty IDDestino compares equal to Nothing, so it adds no destination filter.
        If IDDestino <> Nothing Then
            Cadena = Cadena + " AND DS.IDDestino = '" + IDDestino + "'"
        End If

        ' The single-class filter is skipped when the property holds its type's default value.
        ' When it is set together with ListaClases, both conditions apply and a row must satisfy
        ' each.
        If Me.IDClaseDefinicionAlmacenaje <> Nothing Then
            Cadena = Cadena + " AND CDA.IDClaseDefinicionAlmacenaje = " + IDClaseDefinicionAlmacenaje.ToString
        End If

        If Me.ListaClases <> Nothing Then
            ' ListaClases is inserted inside IN (...) as written, so its text must already be a
            ' comma-separated list of class numbers such as 1,4,7.
            Cadena = Cadena + " AND CDA.IDClaseDefinicionAlmacenaje IN (" + ListaClases.ToString() + ")"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY DetS.IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            Cadena = Cadena & " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return Cadena
    End Function

    ''' <summary>
    ''' Works like the per-detail listing but spans every detail of the shipment IDEmbarque and adds
    ''' P.Volumen; IDDetalleEmbarque is not used here, and destination is the only optional filter.
    ''' </summary>
    Private Function _CreaCadenaConsultaDetallesDeDocumentoEmbarque() As String

        Dim Cadena As String

        Cadena = " SELECT  DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre AS NombreDestino, DetS.IDProducto, "
        Cadena = Cadena & " P.Nombre AS NombreProducto, DetS.IDMotivoCancelacion, DetS.IDEstadoSurtido, ISNULL(DetS.CantidadImportada, 0) AS CantidadImportada, "
        Cadena = Cadena & " ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, ISNULL(DetS.CantidadSurtida, 0) "
        Cadena = Cadena & " AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DS.IDTipoBackOrder, P.Volumen"
        Cadena = Cadena & " FROM DetalleSalida AS DetS INNER JOIN"
        Cadena = Cadena & " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        Cadena = Cadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        Cadena = Cadena & " Destino AS D ON DS.IDDestino = D.IDDestino"
        Cadena = Cadena & " WHERE DetS.IDEmbarque = '" + IDEmbarque + "'"

        If IDDestino <> Nothing Then
            Cadena = Cadena + " AND DS.IDDestino = '" + IDDestino + "'"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY DetS.IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            Cadena = Cadena & " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return Cadena
    End Function

    ''' <summary>
    ''' Returns unassigned detail lines of one shipment detail whose product is to be weighed:
    ''' either CriterioSurtido marks Pesar 'SI', or it marks 'NO' and the warehouse, company and
    ''' product combination appears in ConfiguracionSurtidoPC. Each row carries the attributes
    ''' needed to build a matching picking query, plus SurtidoInterno and ProductoActivo.
    ''' </summary>
    Private Function _CreaCadenaConsultaPreparaSurtidoConPeso() As String

        Dim cadena As String

        cadena = " SELECT DETS.IDDocumentoSalida,DETS.IDDetalleSalida,DETS.IDSubDetalleSalida,"

        cadena += " DETS.IDCompania,DETS.IDProducto,DETS.IDEstadoCalidad,DETS.IDTipoContenedor,"
        cadena += " DETS.Lote,DETS.IDTipoLote,DETS.UnidadXCaja,DETS.CajaXConjunto,CS.SurtidoInterno,"
        cadena += " SUM(DETS.CantidadRequerida) as CantidadRequerida,P.ProductoActivo"
        cadena += " FROM DetalleSalida AS DETS INNER JOIN"
        cadena += " DocumentoSalida AS DS ON DETS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        cadena += " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida INNER JOIN"
        cadena += " CriterioSurtido AS CriSur ON DETS.IDCompania = CriSur.IDCompania AND DETS.IDProducto = CriSur.IDProducto"
        cadena += " INNER JOIN Producto P ON DETS.IDCompania = P.IDCompania AND DETS.IDProducto = P.IDProducto"

        ' The enclosing parentheses make the shipment and assignment conditions below apply to
        ' both branches of the Pesar test.
        cadena += " WHERE (CriSur.Pesar = 'SI'"
        cadena += " OR (CriSur.Pesar = 'NO'"
        ' The combination key is STR of warehouse, then STR of company, then the product code.
        ' With warehouse 1, company 2 and product 'A10' it reads nine spaces, 1, nine spaces, 2,
        ' then A10, and the subquery builds the same shape from ConfiguracionSurtidoPC.
        cadena += " AND (STR(DS.IDBodega) + STR(DETS.IDCompania) + DETS.IDProducto) IN "
        cadena += " (SELECT (STR(IDBodega) + STR(IDCompania) + IDProducto)"
        cadena += " FROM ConfiguracionSurtidoPC)))"
        cadena += " AND DETS.IDEmbarque = '" + IDEmbarque + "'"
        cadena += " AND DETS.IDDetalleEmbarque = " + IDDetalleEmbarque.ToString
        cadena += " AND (DETS.CantidadAsignada IS NULL OR DETS.CantidadAsignada = 0) "

        ' The GROUP BY lists every selected non-aggregate column, as SQL Server requires. Since
        ' the line key is among them, each group is one detail line, and SUM adds its quantity
        ' once per joined row.
        cadena += " GROUP BY DETS.IDDocumentoSalida,DETS.IDDetalleSalida,DETS.IDSubDetalleSalida,"
        cadena += " DETS.IDCompania,DETS.IDProducto,DETS.IDEstadoCalidad,DETS.IDTipoContenedor,"
        cadena += " DETS.Lote,DETS.IDTipoLote,DETS.UnidadXCaja,DETS.CajaXConjunto,CS.SurtidoInterno,P.ProductoActivo"

        cadena += " ORDER BY DETS.IDDocumentoSalida,DETS.IDDetalleSalida,DETS.IDSubDetalleSalida,"
        cadena += " DETS.IDCompania,DETS.IDProducto,DETS.IDEstadoCalidad,DETS.IDTipoContenedor,"
        cadena += " DETS.Lote,DETS.IDTipoLote,DETS.UnidadXCaja,DETS.CajaXConjunto,CS.SurtidoInterno"

        Return cadena

    End Function

    ''' <summary>
    ''' For the single line named by IDDocumentoSalida, IDDetalleSalida and IDSubDetalleSalida,
    ''' returns its required quantity and CantidadDetalle, the sum of its
    ''' DesgloseDetalleTareaSurtido rows. CantidadDetalle is 0 when there are none because of the
    ''' LEFT join. Unlike the first builder, it applies no shipment or product filter.
    ''' </summary>
    Private Function _CreaCadenaConsultaPreparaSurtidoDetallesConPeso() As String

        Dim cadena As String

        cadena = " SELECT DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida,"
        cadena += " DetS.CantidadRequerida,SUM(ISNULL(DDTS.CantidadRequerida,0)) as CantidadDetalle"
        cadena += " FROM DetalleSalida AS DetS LEFT OUTER JOIN"
        cadena += " DesgloseDetalleTareaSurtido AS DDTS ON DetS.IDDocumentoSalida = DDTS.IDDocumentoSalida AND DetS.IDDetalleSalida = DDTS.IDDetalleSalida AND "
        cadena += " DetS.IDSubDetalleSalida = DDTS.IDSubDetalleSalida"

        ' Only the document key passes through TextoSQL; the two numeric keys are written with
        ' ToString.
        cadena += " WHERE DetS.IDDocumentoSalida = '" + TextoSQL(IDDocumentoSalida) + "'"
        cadena += " AND DetS.IDDetalleSalida = " + IDDetalleSalida.ToString
        cadena += " AND DetS.IDSubDetalleSalida = " + IDSubDetalleSalida.ToString

        cadena += " GROUP BY DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida,"
        cadena += " DetS.CantidadRequerida"

        Return cadena

    End Function

    ''' <summary>
    ''' Lists detail lines of one shipment detail that have at least one breakdown row belonging to
    ''' a task whose DetalleTareaSurtido state is 12, with assigned and picked quantities defaulting
    ''' to 0. The INNER join to DesgloseDetalleTareaSurtido yields one row per breakdown row, and
    ''' the GROUP BY folds them back to one row per line. The function is declared without As, so it
    ''' returns Object holding the string.
    ''' </summary>
    Private Function _CreaCadenaConsultaDetallesPorSurtir()

        Dim cadena As String

        ' Reads the first value of the strDB application setting; if the key is absent, GetValues
        ' returns Nothing and this line throws before any SQL is built.
        Dim strDB As String = CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))

        cadena = "SELECT DOCS.DocumentoReferencia,DETS.IDDocumentoSalida,DETS.IDDetalleSalida, " & _
        " DETS.IDSubdetalleSalida,DETS.IDProducto," & _
        " P.Nombre as NombreProducto,DETS.CantidadRequerida, ISNULL(DETS.CantidadAsignada,0) as CantidadAsignada, " & _
        " ISNULL(DETS.CantidadSurtida,0) as CantidadSurtida" & _
        " FROM DetalleSalida AS DETS INNER JOIN" & _
        " DocumentoSalida AS DOCS ON DETS.IDDocumentoSalida = DOCS.IDDocumentoSalida INNER JOIN" & _
        " Producto AS P ON DETS.IDCompania = P.IDCompania AND DETS.IDProducto = P.IDProducto INNER JOIN" & _
        " DesgloseDetalleTareaSurtido AS DDTS ON DETS.IDDocumentoSalida = DDTS.IDDocumentoSalida AND DETS.IDDetalleSalida = DDTS.IDDetalleSalida AND " & _
        " DETS.IDSubDetalleSalida = DDTS.IDSubDetalleSalida"

        cadena = cadena & " WHERE IDEmbarque = '" + IDEmbarque + "'"
        cadena = cadena & " AND IDDetalleEmbarque = " + IDDetalleEmbarque.ToString
        cadena = cadena & " AND IDTarea IN (Select IDTarea from DetalleTareaSurtido where IDEstadoTarea = 12)"

        cadena = cadena & " group by DOCS.DocumentoReferencia,DETS.IDDocumentoSalida,DETS.IDDetalleSalida, " & _
        " DETS.IDSubdetalleSalida,DETS.IDProducto," & _
        " P.Nombre,DETS.CantidadRequerida,DETS.CantidadAsignada, " & _
        " DETS.CantidadSurtida"

        ' Because GROUP BY is in force, a custom CampoOrdena must be one of the grouped columns or
        ' the alias of one; otherwise SQL Server rejects the query.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadena = cadena & " ORDER BY DETS.IDDocumentoSalida,DETS.IDDetalleSalida, "
            cadena = cadena & " DETS.IDSubdetalleSalida"

        Else
            cadena = cadena & " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cadena

    End Function

    ''' <summary>
    ''' Returns the distinct destination, zone and load sequence combinations of one shipment detail
    ''' that have picking tasks in the chosen states, ordered by load sequence. Tasks are matched to
    ''' lines by company, product, load sequence and shipment, while IDDetalleEmbarque is filtered
    ''' only on the detail line.
    ''' </summary>
    Private Function _CreaCadenaConsultaSecuenciasPorSurtirDestino(ByVal _TipoConsulta As String) As String

        Dim cadena As String

        cadena = " SELECT D.Nombre AS NombreDestino,DOCS.IDDestino,D.IDZona,"
        cadena = cadena & " Z.Nombre AS NombreZona, DETS.SecuenciaCarga"
        cadena = cadena & " FROM DetalleSalida AS DETS INNER JOIN"
        cadena = cadena & " DocumentoSalida AS DOCS ON DETS.IDDocumentoSalida = DOCS.IDDocumentoSalida INNER JOIN"
        cadena = cadena & " DetalleTareaSurtido AS DetTarS ON DETS.IDCompania = DetTarS.IDCompania AND DETS.IDProducto = DetTarS.IDProducto AND "
        cadena = cadena & " DETS.SecuenciaCarga = DetTarS.SecuenciaCarga AND DETS.IDEmbarque = DetTarS.IDEmbarque INNER JOIN"
        cadena = cadena & " Destino AS D ON DOCS.IDDestino = D.IDDestino INNER JOIN"
        cadena = cadena & " Zona AS Z ON D.IDZona = Z.IDZona"
        ' WHERE 1 = 1 lets every following condition start with AND, whichever branch is taken.
        cadena = cadena & " WHERE 1 = 1"

        ' Only the value "Surtido" selects tasks below state 7; any other value, including an
        ' empty one, selects every task not in state 8.
        If _TipoConsulta = "Surtido" Then
            cadena = cadena & " and DetTarS.IDEstadoTarea < 7"
        Else
            cadena = cadena & " and DetTarS.IDEstadoTarea <> 8"
        End If

        cadena = cadena & " AND DETS.IDEmbarque = '" + IDEmbarque + "'"
        cadena = cadena & " AND DETS.IDDetalleEmbarque = " + IDDetalleEmbarque.ToString

        ' Grouping removes the duplicates produced by several lines or tasks sharing a destination
        ' and sequence.
        cadena = cadena & " GROUP BY D.Nombre,DOCS.IDDestino,D.IDZona,"
        cadena = cadena & " Z.Nombre, DETS.SecuenciaCarga"

        cadena = cadena & " ORDER BY DETS.SecuenciaCarga"


        Return cadena
    End Function

    ''' <summary>
    ''' Returns every detail line of one document in two parts joined by UNION ALL. The first part
    ''' holds lines with a shipment, carrying the state of their DetalleEmbarque row; the second
    ''' holds lines whose shipment and shipment detail are both NULL, with NULL in the state
    ''' columns. A line with a shipment but no matching DetalleEmbarque row, or with only one of the
    ''' two shipment columns set, is in neither part. Any line without a Procedencia row is dropped
    ''' by the INNER join. The function is declared without As, so it returns Object.
    ''' </summary>
    Private Function _CreaCadenaDetallesDeUnDocumento()

        Dim cadena As String

        cadena = " SELECT  DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, ISNULL(DetS.CantidadImportada, 0) "
        cadena = cadena & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "
        cadena = cadena & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DetS.IDProcedencia, "
        cadena = cadena & " Proce.Nombre AS NombreProcedencia, DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetE.IDEstadoEmbarque, EE.Nombre AS NombreEstadoEmbarque"
        cadena = cadena & " FROM DetalleSalida AS DetS INNER JOIN"
        cadena = cadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        cadena = cadena & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia INNER JOIN"
        cadena = cadena & " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque INNER JOIN"
        cadena = cadena & " EstadoEmbarque AS EE ON DetE.IDEstadoEmbarque = EE.IDEstadoEmbarque"


        cadena = cadena & " WHERE DetS.IDDocumentoSalida  = '" + TextoSQL(IDDocumentoSalida) + "'"

        ' Both SELECTs must keep the same column count and compatible types in the same order, so
        ' a column added to one part needs a matching column or NULL in the other.
        cadena = cadena & " UNION ALL "

        cadena = cadena & " SELECT  DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, ISNULL(DetS.CantidadImportada, 0) "
        cadena = cadena & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "
        cadena = cadena & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DetS.IDProcedencia, "
        cadena = cadena & " Proce.Nombre AS NombreProcedencia, DetS.IDEmbarque, DetS.IDDetalleEmbarque, NULL AS IDEstadoEmbarque, NULL AS NombreEstadoEmbarque"
        cadena = cadena & " FROM DetalleSalida AS DetS INNER JOIN"
        cadena = cadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        cadena = cadena & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia"

        cadena = cadena & " WHERE DetS.IDDocumentoSalida  = '" + TextoSQL(IDDocumentoSalida) + "'"

        cadena = cadena & " AND DetS.IDEmbarque IS NULL"
        cadena = cadena & " AND DetS.IDDetalleEmbarque IS NULL"

        ' The ORDER BY applies to the whole union, so a custom CampoOrdena must name a column of
        ' the combined result.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadena = cadena & " ORDER BY DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida"
        Else
            cadena = cadena & " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cadena

    End Function

    ''' <summary>
    ''' Uses the same two-part layout as the previous builder, limited to lines of one document with
    ''' a positive CantidadAsignada and no cancellation reason. The second part returns NULL for the
    ''' shipment columns as well, which matches its filter that both are NULL. The function is
    ''' declared without As, so it returns Object.
    ''' </summary>
    Private Function _CreaCadenaDoctosAsignados()

        Dim cadena As String

        cadena = " SELECT  DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, ISNULL(DetS.CantidadImportada, 0) "
        cadena = cadena & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "
        cadena = cadena & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DetS.IDProcedencia, "
        cadena = cadena & " Proce.Nombre AS NombreProcedencia, DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetE.IDEstadoEmbarque, EE.Nombre AS NombreEstadoEmbarque"
        cadena = cadena & " FROM DetalleSalida AS DetS INNER JOIN"
        cadena = cadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        cadena = cadena & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia INNER JOIN"
        cadena = cadena & " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque INNER JOIN"
        cadena = cadena & " EstadoEmbarque AS EE ON DetE.IDEstadoEmbarque = EE.IDEstadoEmbarque"

        cadena = cadena & " WHERE DetS.IDEmbarque IS NOT NULL"
        cadena = cadena & " AND DetS.IDDetalleEmbarque IS NOT NULL"
        ' A NULL CantidadAsignada already fails the > 0 test, so together these conditions keep
        ' only strictly positive assignments; zero and NULL both drop the line.
        cadena = cadena & " AND CantidadAsignada IS NOT NULL"
        cadena = cadena & " AND CantidadAsignada > 0"
        cadena = cadena & " AND IDMotivoCancelacion IS NULL"
        cadena = cadena + " AND DetS.IDDocumentoSalida  = '" + TextoSQL(IDDocumentoSalida) + "'"

        cadena = cadena & " UNION ALL "

        cadena = cadena & " SELECT  DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, ISNULL(DetS.CantidadImportada, 0) "
        cadena = cadena & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "
        cadena = cadena & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DetS.IDProcedencia, "
        cadena = cadena & " Proce.Nombre AS NombreProcedencia, NULL AS IDEmbarque, NULL AS IDDetalleEmbarque, NULL AS IDEstadoEmbarque, NULL AS NombreEstadoEmbarque"
        cadena = cadena & " FROM DetalleSalida AS DetS INNER JOIN"
        cadena = cadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        cadena = cadena & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia "


        ' Both shipment columns must be NULL here, so a line with only one of them set is excluded
        ' from this part as well as from the first.
        cadena = cadena & " WHERE DetS.IDEmbarque IS NULL"
        cadena = cadena & " AND DetS.IDDetalleEmbarque IS NULL"
        cadena = cadena & " AND CantidadAsignada IS NOT NULL"
        cadena = cadena & " AND CantidadAsignada > 0"
        cadena = cadena & " AND IDMotivoCancelacion IS NULL"
        cadena = cadena + " AND DetS.IDDocumentoSalida = '" + TextoSQL(IDDocumentoSalida) + "'"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadena = cadena & " ORDER BY DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida"
        Else
            cadena = cadena & " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cadena
    End Function

#End Region

End Class
