' Gathers the rows for acknowledgement reports on one transport reception or one shipment, and
' routes a reception report request by its layout type. Each private Obtiene function builds a SQL
' query around the single ID it is given and runs it through a new DBNew_Class with
' ObtienConsulta. It disposes that object and returns the DataSet, so no state is shared between
' calls. The queries differ mainly in grain: some total quantities per product and unit, others
' keep one row per detail line, supplier lot or master label. AcuseReciboPDF is the public entry
' point and passes the reception ID and output file name to the builder that matches TipoAcuse.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Math
Imports System.Web.Mail

Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class ReportePDF_Class

    Inherits ErrorGenerica_Class


    ''' <summary>
    ''' Parameterless constructor with no setup of its own, so every method below can be called
    ''' right after construction.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Returns one row per document, product and unit for the reception, with totals over its
    ''' detail lines; only transaction type 40 and lines with a customs quantity above zero are
    ''' included. Rows come back ordered by unit of measure, so a caller that prints them
    ''' sequentially gets units grouped together. The same connect, query and dispose pattern is
    ''' repeated in every data function in this class.
    ''' </summary>
    Private Function ObtieneDatosAcuseRecibo(ByRef IDRecepcionIngreso As String) As DataSet
        Dim OBJ As New DBNew_Class
        Dim Query As String

        Query = "  SELECT		C.RazonSocial Compania,"
        Query += "		O.RazonSocial Origen,"
        Query += "		ISNULL(O.CalleNumero,'')CalleNumeroO,"
        Query += "		ISNULL(O.DelegacionMunicipio,'')DelegacionMunicipioO "
        Query += "		,RT.IDRecepcionTransporte,"
        ' Wraps RT.Nota1 as a display label: Nota1 '38' becomes 'TE 38 F', and a null Nota1
        ' becomes 'TE 0 F'; values longer than 8 characters are cut by the cast.
        Query += "		'TE '+Cast(ISNULL(RT.Nota1,'0')As Varchar(8))+' F' Temperatura,"
        ' Style 106 of CONVERT renders the date as day, abbreviated month and year, so the report
        ' gets text rather than a datetime.
        Query += "		CONVERT(nvarchar(30), FechaHora, 106)Fecha,"
        Query += "		DI.IDDocumentoIngreso,"
        ' Product code and name are joined with two spaces and truncated to 46 characters, so long
        ' names are cut in the report.
        Query += "		Cast(P.IDProducto+'  '+P.Nombre As Varchar(46)) Producto,"
        Query += "		COUNT(*)Detalle,"
        Query += "		UP.IDUnidadMedidaIngreso,"
        ' Divides the summed quantity by the summed pack factor from DeI.Nota2, with a null Nota2
        ' counted as 1 and a zero total replaced by 1 to avoid division by zero. Because
        ' DeI.CantidadAduana and DeI.Nota2 are in the GROUP BY, each group holds equal values:
        ' three lines of 12 with Nota2 '4' give 36/12 = 3.
        Query += "		SUM(DeI.CantidadAduana)/case (SUM(CAST(ISNULL(DeI.Nota2,'1')AS NUMERIC(18,0))))when 0 then 1 else SUM(CAST(ISNULL(DeI.Nota2,'1')AS NUMERIC(18,0)))end as CantidadAduana,"
        Query += "		SUM(DeI.CantidadAduana)Cantidad,"
        Query += "		ISNULL(RT.Observacion,'')Observacion,"
        Query += "		ISNULL(RT.Nota1,'')Nota1,"
        Query += "		SUM(CAST(ISNULL(DeI.Nota2,'1')AS NUMERIC(18,0)))Nota2"
        Query += " FROM HistTransRecepcionTransporte RT(NOLOCK)"
        Query += "	INNER JOIN HistRecepcionDetIngreso RDI(NOLOCK)ON RT.IDRecepcionTransporte=RDI.IDRecepcionTransporte"
        Query += "	INNER JOIN DocumentoIngreso DI(NOLOCK)ON DI.IDDocumentoIngreso=RDI.IDDocumentoIngreso"
        Query += "	INNER JOIN DetalleIngreso DeI(NOLOCK)ON DI.IDDocumentoIngreso=DeI.IDDocumentoIngreso AND DeI.IDDetalleIngreso=RDI.IDDetalleIngreso"
        Query += "	INNER JOIN Producto P(NOLOCK)ON P.IDProducto=DeI.IDProducto and P.IDCompania=DI.IDCompania"
        Query += "	INNER JOIN Origen O(NOLOCK)ON O.IDOrigen=DI.IDOrigen"
        Query += "	INNER JOIN Compania C(NOLOCK)ON C.IDCompania=DI.IDCompania"
        Query += "	INNER JOIN UnidadProducto UP(NOLOCK)ON UP.IDUnidadProducto=P.IDUnidadProducto"
        ' Single quotes in the ID are doubled so the value stays inside the string literal of the
        ' query.
        Query += " WHERE RT.IDRecepcionTransporte='" & Replace(IDRecepcionIngreso, "'", "''") & "' AND RT.IDTipoTransaccion=40 AND IsNull(DeI.CantidadAduana,0)>0"
        ' RT.TemperaturaIngreso is grouped on but not selected, so rows that differ only in that
        ' column come back as separate rows that look identical.
        Query += " GROUP BY C.RazonSocial,O.RazonSocial,O.CalleNumero,O.DelegacionMunicipio,RT.IDRecepcionTransporte,RT.TemperaturaIngreso,CONVERT(nvarchar(30), FechaHora, 106) "
        Query += "	,DI.IDDocumentoIngreso,P.IDProducto,P.Nombre,UP.IDUnidadMedidaIngreso,DeI.CantidadAduana,RT.Observacion,RT.Nota1,DeI.Nota2"
        Query += " Order by UP.IDUnidadMedidaIngreso"
        ObtieneDatosAcuseRecibo = OBJ.ObtienConsulta(Query)
        OBJ.Dispose()
    End Function
    ''' <summary>
    ''' Variant of the reception query that returns product code and name as separate columns, takes
    ''' the pack factor as a multiplier instead of a divisor, and adds RT.Nota2 as Nota2F. The
    ''' product join uses the company of the reception header (RT.IDCompania) rather than that of
    ''' the document.
    ''' </summary>
    Private Function ObtieneDatosAcuseReciboSYVELIN(ByRef IDRecepcionIngreso As String) As DataSet
        Dim OBJ As New DBNew_Class
        Dim Query As String

        Query = "  SELECT		C.RazonSocial Compania,"
        Query += "		O.RazonSocial Origen,"
        Query += "		ISNULL(O.CalleNumero,'')CalleNumeroO,"
        Query += "		ISNULL(O.DelegacionMunicipio,'')DelegacionMunicipioO "
        Query += "		,RT.IDRecepcionTransporte,"
        Query += "		'TE '+Cast(ISNULL(RT.Nota1,'0')As Varchar(8))+' F' Temperatura,"
        Query += "		CONVERT(nvarchar(30), FechaHora, 106)Fecha,"
        Query += "		DI.IDDocumentoIngreso,"
        Query += "		P.IDProducto,"
        Query += "		P.Nombre NombreProducto,"
        Query += "		COUNT(*)Detalle,"
        Query += "		UP.IDUnidadMedidaIngreso,"
        ' Multiplies the summed quantity by DeI.Nota2 read as NUMERIC(18,2), null counted as 1 and
        ' zero replaced by 1. For example, a summed quantity of 30 with Nota2 '2.5' gives 75.00.
        ' The Nota2 column below sums the same value at NUMERIC(18,0), so fractional factors are
        ' rounded there.
        Query += "		SUM(DeI.CantidadAduana)*case (CAST(ISNULL(DeI.Nota2,'1')AS NUMERIC(18,2)))when 0 then 1 else CAST(ISNULL(DeI.Nota2,'1')AS NUMERIC(18,2))end as CantidadAduana,"
        ' The raw total is cast to NUMERIC(8), which rounds away decimals and fails for totals
        ' with more than eight integer digits.
        Query += "		CAST(SUM(DeI.CantidadAduana)AS NUMERIC(8))Cantidad,"
        Query += "		ISNULL(RT.Observacion,'')Observacion,"
        Query += "		ISNULL(RT.Nota1,'')Nota1,"
        Query += "		ISNULL(RT.Nota2,'')Nota2F,"
        Query += "		SUM(CAST(ISNULL(DeI.Nota2,'1')AS NUMERIC(18,0)))Nota2"
        Query += " FROM HistTransRecepcionTransporte RT(NOLOCK)"
        Query += "	INNER JOIN HistRecepcionDetIngreso RDI(NOLOCK)ON RT.IDRecepcionTransporte=RDI.IDRecepcionTransporte"
        Query += "	INNER JOIN DocumentoIngreso DI(NOLOCK)ON DI.IDDocumentoIngreso=RDI.IDDocumentoIngreso"
        Query += "	INNER JOIN DetalleIngreso DeI(NOLOCK)ON DI.IDDocumentoIngreso=DeI.IDDocumentoIngreso AND DeI.IDDetalleIngreso=RDI.IDDetalleIngreso"
        Query += "	INNER JOIN Producto P(NOLOCK)ON P.IDProducto=DeI.IDProducto and P.IDCompania=RT.IDCompania	"
        Query += "	INNER JOIN Origen O(NOLOCK)ON O.IDOrigen=DI.IDOrigen"
        Query += "	INNER JOIN Compania C(NOLOCK)ON C.IDCompania=DI.IDCompania"
        Query += "	INNER JOIN UnidadProducto UP(NOLOCK)ON UP.IDUnidadProducto=P.IDUnidadProducto"
        Query += " WHERE RT.IDRecepcionTransporte='" & Replace(IDRecepcionIngreso, "'", "''") & "' AND RT.IDTipoTransaccion=40 AND IsNull(DeI.CantidadAduana,0)>0"
        Query += " GROUP BY C.RazonSocial,O.RazonSocial,O.CalleNumero,O.DelegacionMunicipio,RT.IDRecepcionTransporte,RT.TemperaturaIngreso,CONVERT(nvarchar(30), FechaHora, 106) "
        Query += "	,DI.IDDocumentoIngreso,P.IDProducto,P.Nombre,UP.IDUnidadMedidaIngreso,DeI.CantidadAduana,RT.Observacion,RT.Nota1,RT.Nota2,DeI.Nota2"

        Query += " ORDER BY UP.IDUnidadMedidaIngreso"
        ObtieneDatosAcuseReciboSYVELIN = OBJ.ObtienConsulta(Query)
        OBJ.Dispose()
    End Function

    ''' <summary>
    ''' Returns one row per detail line of the reception, keeping the supplier lot. It shows the
    ''' warehouse name and address in place of the company. Unlike the other reception queries it
    ''' does not drop lines with a zero or null customs quantity, which come back as 0, and it has
    ''' no ORDER BY, so row order is whatever the server produces.
    ''' </summary>
    Private Function ObtieneDatosAcuseReciboLote(ByRef IDRecepcionIngreso As String) As DataSet
        Dim OBJ As New DBNew_Class
        Dim Query As String

        Query = "	 SELECT B.RazonSocial Bodega,O.RazonSocial Origen,ISNULL(O.CalleNumero,'')CalleNumeroO,ISNULL(O.DelegacionMunicipio,'')DelegacionMunicipioO"
        Query += "    ,ISNULL(B.CalleNumero,'')CalleNumeroB,ISNULL(B.DelegacionMunicipio,'')DelegacionMunicipioB"
        Query += "	,RT.IDRecepcionTransporte,CONVERT(nvarchar(30), FechaHora, 106)Fecha"
        ' The product label here is allowed 66 characters instead of the 46 used elsewhere.
        Query += "	,DI.IDDocumentoIngreso,DeI.IDDetalleIngreso,DeI.LoteProveedor,Cast(P.IDProducto+'  '+P.Nombre As Varchar(66))Producto,UP.IDUnidadMedidaIngreso,ISNULL(DeI.CantidadAduana,0)CantidadAduana"
        Query += "	,ISNULL(RT.Observacion,'')Observacion,ISNULL(RT.Nota1,'')Nota1,ISNULL(RT.Nota2,'')Nota2"
        Query += " FROM HistTransRecepcionTransporte RT(NOLOCK)"
        Query += "	INNER JOIN HistRecepcionDetIngreso RDI(NOLOCK)ON RT.IDRecepcionTransporte=RDI.IDRecepcionTransporte"
        Query += "	INNER JOIN DocumentoIngreso DI(NOLOCK)ON DI.IDDocumentoIngreso=RDI.IDDocumentoIngreso"
        Query += "	INNER JOIN DetalleIngreso DeI(NOLOCK)ON DI.IDDocumentoIngreso=DeI.IDDocumentoIngreso AND DeI.IDDetalleIngreso=RDI.IDDetalleIngreso"
        Query += "	INNER JOIN Producto P(NOLOCK)ON P.IDProducto=DeI.IDProducto and P.IDCompania=RT.IDCompania	"
        Query += "	INNER JOIN Origen O(NOLOCK)ON O.IDOrigen=DI.IDOrigen"
        Query += "	INNER JOIN Bodega B(NOLOCK)ON B.IDBodega=DI.IDBodega"
        Query += "	INNER JOIN UnidadProducto UP(NOLOCK)ON UP.IDUnidadProducto=P.IDUnidadProducto"
        Query += " WHERE RT.IDRecepcionTransporte='" & Replace(IDRecepcionIngreso, "'", "''") & "' AND RT.IDTipoTransaccion=40"
        Query += " GROUP BY B.RazonSocial,O.RazonSocial,O.CalleNumero,O.DelegacionMunicipio,RT.IDRecepcionTransporte,RT.TemperaturaIngreso,CONVERT(nvarchar(30), FechaHora, 106)"
        Query += "	,DI.IDDocumentoIngreso,DeI.IDDetalleIngreso,P.IDProducto,P.Nombre,UP.IDUnidadMedidaIngreso,ISNULL(DeI.CantidadAduana,0),RT.Observacion,RT.Nota1,RT.Nota2,DeI.LoteProveedor"
        Query += "    ,ISNULL(B.CalleNumero,''),ISNULL(B.DelegacionMunicipio,'')"
        ObtieneDatosAcuseReciboLote = OBJ.ObtienConsulta(Query)
        OBJ.Dispose()
    End Function

    ''' <summary>
    ''' Returns shipment lines for one shipment, totalled per document, product, unit, quantity and
    ''' source receipt document, ordered by unit, receipt document and product label. Detalle is the
    ''' sum of the pack factors from the matched receipt lines, each null taken as 1.
    ''' </summary>
    Private Function ObtieneDatosAcuseSalida(ByRef IDEmbarque As String) As DataSet
        Dim OBJ As New DBNew_Class
        Dim Query As String

        Query = "	 SELECT	C.RazonSocial Compania,"
        Query += "	    D.RazonSocial Destino,"
        Query += "	    ISNULL(D.CalleNumero,'')CalleNumeroD,"
        Query += "	    ISNULL(D.DelegacionMunicipio,'')DelegacionMunicipioD,"
        Query += "	    DetS.IDEmbarque,"
        Query += "	    'TE '+Cast(ISNULL(DS.Nota3,'0')As Varchar(8))+' F' Temperatura,"
        Query += "	    CONVERT(nvarchar(30), e.FechaSurtido, 106)Fecha,"
        Query += "	    DS.IDDocumentoSalida,"
        Query += "	    Cast(P.IDProducto+'  '+P.Nombre As Varchar(46)) 'Producto',"
        Query += "	    SUM(CAST(ISNULL(DI.Nota2,'1')AS Numeric(4)))Detalle,"
        Query += "	    UP.IDUnidadMedidaIngreso,"
        ' Divides the shipped total by the summed pack factors, with a zero sum replaced by 1.
        ' HTC.Cantidad is part of the GROUP BY, so each row holds lines of one quantity: two lines
        ' of 6 with factor 2 each give 12/4 = 3.
        Query += "	    SUM(HTC.Cantidad)/Case SUM(CAST(ISNULL(DI.Nota2,'1')AS Numeric(4))) When 0 Then 1 else SUM(CAST(ISNULL(DI.Nota2,'1')AS Numeric(4))) End CantidadSurtida,"
        Query += "	    SUM(HTC.Cantidad)Cantidad ,"
        Query += "	    ISNULL(DS.Observacion,'')Observacion,"
        Query += "	    ISNULL(DS.Nota1,'')Nota1,"
        Query += "	    ISNULL(DS.Nota2,'')Nota2,"
        Query += "	    HTC.IDDocumentoIngreso"
        Query += " FROM DetalleSalida DetS(NOLOCK)"
        Query += "    INNER JOIN DocumentoSalida DS(NOLOCK)ON DS.IDDocumentoSalida=DetS.IDDocumentoSalida  "
        Query += "    INNER JOIN Embarque E(NOLOCK)ON E.IDEmbarque=DetS.IDEmbarque  "
        Query += "    INNER JOIN Producto P(NOLOCK)ON P.IDProducto=DetS.IDProducto AND P.IDCompania=DetS.IDCompania "
        Query += "    INNER JOIN Destino D(NOLOCK)ON D.IDDestino=DS.IDDestino  "
        Query += "    INNER JOIN Compania C(NOLOCK)ON C.IDCompania=DS.IDCompania  "
        Query += "    INNER JOIN UnidadProducto UP(NOLOCK)ON UP.IDUnidadProducto=P.IDUnidadProducto "
        Query += "    LEFT JOIN HistTransConjunto HTC(NOLOCK)ON HTC.IDDocumentoSalida=DetS.IDDocumentoSalida AND HTC.IDDetalleSalida=DetS.IDDetalleSalida AND HTC.IDSubDetalleSalida=DetS.IDSubDetalleSalida"
        Query += "    LEFT JOIN DetalleIngreso DI(NOLOCK)ON HTC.IDDocumentoIngreso=DI.IDDocumentoIngreso AND HTC.IDDetalleIngreso=DI.IDDetalleIngreso"
        ' The transaction type test on HTC sits in the WHERE clause, so shipment lines with no
        ' matching HistTransConjunto row are dropped even though that table is LEFT JOINed.
        Query += " WHERE DetS.IDEmbarque='" & Replace(IDEmbarque, "'", "''") & "' AND HTC.IDTipoTransaccion=5"
        Query += " GROUP BY C.RazonSocial,D.RazonSocial,ISNULL(D.CalleNumero,''),ISNULL(D.DelegacionMunicipio,'')  "
        Query += "	    ,DetS.IDEmbarque,Cast(ISNULL(DS.Nota3,'0')As Varchar(8)),CONVERT(nvarchar(30), e.FechaSurtido, 106)  "
        Query += "	    ,DS.IDDocumentoSalida,Cast(P.IDProducto+'  '+P.Nombre As Varchar(46)),UP.IDUnidadMedidaIngreso,HTC.Cantidad  "
        Query += "	    ,ISNULL(DS.Observacion,''),ISNULL(DS.Nota1,''),ISNULL(DS.Nota2,''),HTC.IDDocumentoIngreso"
        Query += " ORDER BY  UP.IDUnidadMedidaingreso, HTC.IDDocumentoIngreso,Cast(P.IDProducto+'  '+P.Nombre As Varchar(46))"
        ObtieneDatosAcuseSalida = OBJ.ObtienConsulta(Query)
        OBJ.Dispose()
    End Function
    ''' <summary>
    ''' Variant of the shipment query that returns product code and name separately and multiplies
    ''' the shipped total by the pack factor. It keeps lines with no matching transaction rows,
    ''' provided DetS.CantidadSurtida is not null. The vbCrLf endings only break the SQL text into
    ''' lines and do not change its meaning.
    ''' </summary>
    Private Function ObtieneDatosAcuseSalidaSYVELIN(ByRef IDEmbarque As String) As DataSet
        Dim OBJ As New DBNew_Class
        Dim Query As String

        Query = "	 SELECT	C.RazonSocial Compania," & vbCrLf

        Query += "	    D.RazonSocial Destino," & vbCrLf


        Query += "	    ISNULL(D.CalleNumero,'')CalleNumeroD," & vbCrLf
        Query += "	    ISNULL(D.DelegacionMunicipio,'')DelegacionMunicipioD," & vbCrLf
        Query += "	    DetS.IDEmbarque," & vbCrLf
        Query += "	    'TE '+Cast(ISNULL(DS.Nota3,'0')As Varchar(8))+' F' Temperatura," & vbCrLf
        Query += "	    CONVERT(nvarchar(30), e.FechaSurtido, 106)Fecha," & vbCrLf
        Query += "	    DS.IDDocumentoSalida," & vbCrLf
        Query += "	    P.IDProducto," & vbCrLf
        Query += "	    P.Nombre NombreProducto," & vbCrLf
        ' The pack factor is grouped on as a value rather than summed, so each distinct factor
        ' yields its own row.
        Query += "	    CAST(ISNULL(DI.Nota2,'1')AS Numeric(8,2))Detalle," & vbCrLf

        Query += "	    UP.IDUnidadMedidaIngreso," & vbCrLf
        ' Example: a summed quantity of 12 with factor '0.5' gives 6.00, and a factor of 0 is
        ' treated as 1. When no HistTransConjunto row matched, SUM(HTC.Cantidad) is null, so both
        ' this column and Cantidad come back null.
        Query += "	    CAST(SUM(HTC.Cantidad)*Case CAST(ISNULL(DI.Nota2,'1')AS Numeric(8,2)) When 0 Then 1 else CAST(ISNULL(DI.Nota2,'1')AS Numeric(8,2)) End AS NUMERIC(8,2))CantidadSurtida," & vbCrLf
        Query += "	    CAST(SUM(HTC.Cantidad)AS NUMERIC(8))Cantidad ," & vbCrLf
        Query += "	    ISNULL(DS.Observacion,'')Observacion," & vbCrLf
        Query += "	    ISNULL(DS.Nota1,'')Nota1," & vbCrLf
        Query += "	    ISNULL(DS.Nota2,'')Nota2," & vbCrLf
        ' Lines without a matched transaction row show 'S/N' instead of a null receipt document.
        Query += "	    ISNULL(HTC.IDDocumentoIngreso,'S/N')IDDocumentoIngreso" & vbCrLf
        Query += " FROM DetalleSalida DetS(NOLOCK)" & vbCrLf
        Query += "    INNER JOIN DocumentoSalida DS(NOLOCK)ON DS.IDDocumentoSalida=DetS.IDDocumentoSalida  " & vbCrLf
        Query += "    INNER JOIN Embarque E(NOLOCK)ON E.IDEmbarque=DetS.IDEmbarque  " & vbCrLf
        Query += "    INNER JOIN Producto P(NOLOCK)ON P.IDProducto=DetS.IDProducto AND P.IDCompania=DetS.IDCompania  " & vbCrLf
        Query += "    INNER JOIN Destino D(NOLOCK)ON D.IDDestino=DS.IDDestino  " & vbCrLf
        Query += "    INNER JOIN Compania C(NOLOCK)ON C.IDCompania=DS.IDCompania  " & vbCrLf
        Query += "    INNER JOIN UnidadProducto UP(NOLOCK)ON UP.IDUnidadProducto=P.IDUnidadProducto " & vbCrLf
        ' The type 7 test is part of the LEFT JOIN condition, so it filters only the joined rows
        ' and never removes a shipment line.
        Query += "    LEFT JOIN HistTransConjunto HTC(NOLOCK)ON HTC.IDDocumentoSalida=DetS.IDDocumentoSalida AND HTC.IDDetalleSalida=DetS.IDDetalleSalida AND HTC.IDSubDetalleSalida=DetS.IDSubDetalleSalida AND HTC.IDTipoTransaccion=7" & vbCrLf
        Query += "    LEFT JOIN DetalleIngreso DI(NOLOCK)ON HTC.IDDocumentoIngreso=DI.IDDocumentoIngreso AND HTC.IDDetalleIngreso=DI.IDDetalleIngreso" & vbCrLf
        Query += " WHERE DetS.IDEmbarque='" & Replace(IDEmbarque, "'", "''") & "' AND DetS.CantidadSurtida IS NOT NULL" & vbCrLf
        Query += " GROUP BY C.RazonSocial,D.RazonSocial,ISNULL(D.CalleNumero,''),ISNULL(D.DelegacionMunicipio,'')," & vbCrLf
        Query += "	    DetS.IDEmbarque,Cast(ISNULL(DS.Nota3,'0')As Varchar(8)),CONVERT(nvarchar(30), e.FechaSurtido, 106)," & vbCrLf
        Query += "	    DS.IDDocumentoSalida,P.IDProducto,P.Nombre,UP.IDUnidadMedidaIngreso,CAST(ISNULL(DI.Nota2,'1')AS Numeric(8,2))," & vbCrLf
        Query += "	    ISNULL(DS.Observacion,''),ISNULL(DS.Nota1,''),ISNULL(DS.Nota2,''),ISNULL(HTC.IDDocumentoIngreso,'S/N'),P.IDProducto,P.Nombre,HTC.IDDocumentoIngreso" & vbCrLf
        Query += " ORDER BY  UP.IDUnidadMedidaingreso, HTC.IDDocumentoIngreso,P.IDProducto,P.Nombre" & vbCrLf
        ObtieneDatosAcuseSalidaSYVELIN = OBJ.ObtienConsulta(Query)
        OBJ.Dispose()
    End Function

    ''' <summary>
    ''' Returns one row per document and master label in the shipment, with the company, warehouse,
    ''' dock, exit type and destination of each document. Rows are ordered by document and then by
    ''' label.
    ''' </summary>
    Private Function ObtieneDatosAcuseSalidaEtiqueta(ByRef IDEmbarque As String) As DataSet
        Dim OBJ As New DBNew_Class
        Dim Query As String

        Query = "Select Cast(C.IDCompania As Varchar(46)) + ' ' + C.RazonSocial 'Compania',"
        Query += "   DetS.IDEmbarque,"
        Query += "   Cast(B.IDBODEGA As Varchar(46)) + ' ' + B.NOMBRE 'Bodega',"
        Query += "   DE.IDAnden,"
        Query += "         	DS.IDDocumentoSalida,"
        Query += "   TS.Nombre TipoSalida,"
        ' The destination code and name are separated by twelve spaces, which the report will
        ' carry as part of the text.
        Query += "   Cast(D.IDDestino  As Varchar(46)) + '            ' + D.RazonSocial Destino,"
        Query += "   hrs.EtiquetaMaestra Etiqueta "
        ' Uses the packing quantity and weight stored for the label when an EtiquetaEmpaque row
        ' exists, and otherwise the sums over the picking records. For example, three picking rows
        ' of 4 with no packing row give 12.
        Query += "   ,   isnull( EE.CantidadEmpaque,sum(hrs.CantidadSurtida)) Cantidad"
        Query += "   ,isnull( EE.Peso,SUM(hrs.Peso) ) peso"

        Query += "   FROM DocumentoSalida DS (NOLOCK)"
        Query += "   INNER JOIN TipoSalida TS(NOLOCK)ON TS.IDTipoSalida=DS.IDTipoSalida"
        Query += "   INNER JOIN DetalleSalida DetS(NOLOCK)ON DS.IDDocumentoSalida=DetS.IDDocumentoSalida"
        Query += "   INNER JOIN Destino D(NOLOCK)ON D.IDDestino=DS.IDDestino  "
        Query += "   INNER JOIN Compania C(NOLOCK)ON C.IDCompania=DS.IDCompania  "
        Query += "   INNER JOIN Bodega B(NOLOCK) ON DS.IDBODEGA=B.IDBODEGA"

        Query += "   inner JOIN histregistrosurtido HRS(NOLOCK) ON HRS.IDDocumentoSalida=DS.IDDocumentoSalida AND"
        Query += "   HRS.IDDetalleSalida = DetS.IDDetalleSalida And HRS.IDSubDetalleSalida = DetS.IDSubDetalleSalida"
        Query += "   and hrs.IDEmbarque=DetS.IDEmbarque AND hrs.IDDetalleEmbarque=DetS.IDDetalleEmbarque"
        Query += "   inner JOIN DetalleEmbarque DE(NOLOCK)ON DE.IDEmbarque=hrs.IDEmbarque AND DE.IDDetalleEmbarque=hrs.IDDetalleEmbarque"


        ' Matches on shipment and on the label text. Because EE.Peso and EE.CantidadEmpaque are
        ' also grouped on, a label with several matching packing rows that differ in those values
        ' appears once per distinct pair.
        Query += "          left JOIN EtiquetaEmpaque EE(NOLOCK) ON EE.IDEmbarque=hrs.IDEmbarque and ee.EtiquetaEmpaque =hrs.EtiquetaMaestra    "


        Query += "      WHERE DetS.IDEmbarque='" & Replace(IDEmbarque, "'", "''") & "'"
        Query += "   GROUP BY Cast(C.IDCompania As Varchar(46)) + ' ' + C.RazonSocial,"
        Query += "   DetS.IDEmbarque,"
        Query += "   Cast(B.IDBODEGA As Varchar(46)) + ' ' + B.NOMBRE,"
        Query += "         DE.IDAnden,"
        Query += "   DS.IDDocumentoSalida,"
        Query += "   TS.Nombre,"
        Query += "   Cast(D.IDDestino  As Varchar(46)) + '            ' + D.RazonSocial,"
        Query += "   hrs.EtiquetaMaestra "

        Query += "   ,          EE.Peso"
        Query += "   ,EE.CantidadEmpaque "

        Query += "   ORDER BY DS.IDDocumentoSalida,hrs.EtiquetaMaestra"
        ObtieneDatosAcuseSalidaEtiqueta = OBJ.ObtienConsulta(Query)
        ' Clearing the query string happens after the DataSet is already assigned, so it has no
        ' effect on the result.
        Query = Nothing
        OBJ.Dispose()
    End Function
    ''' <summary>
    ''' Returns one row per shipment detail line and supplier lot, counting only transactions of
    ''' type 7, with the warehouse and destination addresses. Rows are ordered by document and
    ''' detail line. A null lot is shown as 'S/L', so every lot-less transaction of a line is merged
    ''' into one row.
    ''' </summary>
    Private Function ObtieneDatosAcuseSalidaLote(ByRef IDEmbarque As String) As DataSet
        Dim OBJ As New DBNew_Class
        Dim Query As String

        Query = "	 SELECT B.RazonSocial Bodega,D.RazonSocial Destino,ISNULL(D.CalleNumero,'')CalleNumeroD,ISNULL(D.DelegacionMunicipio,'')DelegacionMunicipioD"
        Query += "    ,ISNULL(B.CalleNumero,'')CalleNumeroB,ISNULL(B.DelegacionMunicipio,'')DelegacionMunicipioB"
        Query += "	    ,DetS.IDEmbarque,'TE '+Cast(ISNULL(DS.Nota3,'0')As Varchar(8))+' F' Temperatura,CONVERT(nvarchar(30), e.FechaSurtido, 106)Fecha	"
        Query += "	    ,DS.IDDocumentoSalida,DetS.IDDetalleSalida,Cast(P.IDProducto+'  '+P.Nombre As Varchar(46)) Producto,UP.IDUnidadMedidaIngreso"
        Query += "	    ,SUM(HTC.Cantidad)Cantidad	,ISNULL(DS.Observacion,'')Observacion,ISNULL(HTC.LoteProveedor,'S/L')Lote,DetS.IDDocumentoSalida"
        Query += " FROM DetalleSalida DetS(NOLOCK)"
        Query += "	    INNER JOIN DocumentoSalida DS(NOLOCK)ON DS.IDDocumentoSalida=DetS.IDDocumentoSalida 	"
        Query += "	    INNER JOIN Embarque E(NOLOCK)ON E.IDEmbarque=DetS.IDEmbarque 	"
        Query += "	    INNER JOIN Producto P(NOLOCK)ON P.IDProducto=DetS.IDProducto  and P.IDCompania=DS.IDCompania "
        Query += "	    INNER JOIN Destino D(NOLOCK)ON D.IDDestino=DS.IDDestino 	"
        Query += "	    INNER JOIN Bodega B(NOLOCK)ON B.IDBodega=DS.IDBodega 	"
        Query += "	    INNER JOIN UnidadProducto UP(NOLOCK)ON UP.IDUnidadProducto=P.IDUnidadProducto "
        ' This is an INNER JOIN, so shipment lines without a matching transaction row are left out
        ' of the report.
        Query += "	    INNER JOIN HistTransConjunto HTC(NOLOCK)ON HTC.IDDocumentoSalida=DetS.IDDocumentoSalida AND HTC.IDDetalleSalida=DetS.IDDetalleSalida AND HTC.IDSubDetalleSalida=DetS.IDSubDetalleSalida "
        Query += " WHERE DetS.IDEmbarque='" & Replace(IDEmbarque, "'", "''") & "' AND HTC.IDTipoTransaccion=7"
        Query += " GROUP BY B.RazonSocial,D.RazonSocial,ISNULL(D.CalleNumero,''),ISNULL(D.DelegacionMunicipio,'') 	"
        Query += "	    ,DetS.IDEmbarque,Cast(ISNULL(DS.Nota3,'0')As Varchar(8)),CONVERT(nvarchar(30), e.FechaSurtido, 106) 	"
        Query += "	    ,DS.IDDocumentoSalida,DetS.IDDetalleSalida,Cast(P.IDProducto+'  '+P.Nombre As Varchar(46)),UP.IDUnidadMedidaIngreso  "
        Query += "	    ,ISNULL(DS.Observacion,''),ISNULL(HTC.LoteProveedor,'S/L'),DetS.IDDocumentoSalida"
        Query += "        ,ISNULL(B.CalleNumero,''),ISNULL(B.DelegacionMunicipio,'')"
        Query += " ORDER BY DetS.IDDocumentoSalida,DetS.IDDetalleSalida"
        ObtieneDatosAcuseSalidaLote = OBJ.ObtienConsulta(Query)
        OBJ.Dispose()
    End Function

    ''' <summary>
    ''' Same rows as the lot query above, plus the HTC columns UnidadXCaja and CajaXConjunto.
    ''' Because both are grouped on, one line and lot splits into several rows when those values
    ''' differ between its transactions.
    ''' </summary>
    Private Function ObtieneDatosAcuseSalidaLoteATA(ByRef IDEmbarque As String) As DataSet
        Dim OBJ As New DBNew_Class
        Dim Query As String

        Query = "	 SELECT B.RazonSocial Bodega,D.RazonSocial Destino,ISNULL(D.CalleNumero,'')CalleNumeroD,ISNULL(D.DelegacionMunicipio,'')DelegacionMunicipioD"
        Query += "    ,ISNULL(B.CalleNumero,'')CalleNumeroB,ISNULL(B.DelegacionMunicipio,'')DelegacionMunicipioB"
        Query += "	    ,DetS.IDEmbarque,'TE '+Cast(ISNULL(DS.Nota3,'0')As Varchar(8))+' F' Temperatura,CONVERT(nvarchar(30), e.FechaSurtido, 106)Fecha	"
        Query += "	    ,DS.IDDocumentoSalida,DetS.IDDetalleSalida,Cast(P.IDProducto+'  '+P.Nombre As Varchar(46)) Producto,UP.IDUnidadMedidaIngreso"
        Query += "	    ,SUM(HTC.Cantidad)Cantidad	,ISNULL(DS.Observacion,'')Observacion,ISNULL(HTC.LoteProveedor,'S/L')Lote,DetS.IDDocumentoSalida, HTC.UnidadXCaja, HTC.CajaXConjunto"
        Query += " FROM DetalleSalida DetS(NOLOCK)"
        Query += "	    INNER JOIN DocumentoSalida DS(NOLOCK)ON DS.IDDocumentoSalida=DetS.IDDocumentoSalida 	"
        Query += "	    INNER JOIN Embarque E(NOLOCK)ON E.IDEmbarque=DetS.IDEmbarque 	"
        Query += "	    INNER JOIN Producto P(NOLOCK)ON P.IDProducto=DetS.IDProducto  and P.IDCompania=DS.IDCompania	"
        Query += "	    INNER JOIN Destino D(NOLOCK)ON D.IDDestino=DS.IDDestino 	"
        Query += "	    INNER JOIN Bodega B(NOLOCK)ON B.IDBodega=DS.IDBodega 	"
        Query += "	    INNER JOIN UnidadProducto UP(NOLOCK)ON UP.IDUnidadProducto=P.IDUnidadProducto "
        Query += "	    INNER JOIN HistTransConjunto HTC(NOLOCK)ON HTC.IDDocumentoSalida=DetS.IDDocumentoSalida AND HTC.IDDetalleSalida=DetS.IDDetalleSalida AND HTC.IDSubDetalleSalida=DetS.IDSubDetalleSalida "
        Query += " WHERE DetS.IDEmbarque='" & Replace(IDEmbarque, "'", "''") & "' AND HTC.IDTipoTransaccion=7"
        Query += " GROUP BY B.RazonSocial,D.RazonSocial,ISNULL(D.CalleNumero,''),ISNULL(D.DelegacionMunicipio,'') 	"
        Query += "	    ,DetS.IDEmbarque,Cast(ISNULL(DS.Nota3,'0')As Varchar(8)),CONVERT(nvarchar(30), e.FechaSurtido, 106) 	"
        Query += "	    ,DS.IDDocumentoSalida,DetS.IDDetalleSalida,Cast(P.IDProducto+'  '+P.Nombre As Varchar(46)),UP.IDUnidadMedidaIngreso  "
        Query += "	    ,ISNULL(DS.Observacion,''),ISNULL(HTC.LoteProveedor,'S/L'),DetS.IDDocumentoSalida"
        Query += "        ,ISNULL(B.CalleNumero,''),ISNULL(B.DelegacionMunicipio,''), HTC.UnidadXCaja, HTC.CajaXConjunto"
        Query += " ORDER BY DetS.IDDocumentoSalida,DetS.IDDetalleSalida"
        ObtieneDatosAcuseSalidaLoteATA = OBJ.ObtienConsulta(Query)
        OBJ.Dispose()
    End Function
    ''' <summary>
    ''' Picks the reception report layout by TipoAcuse, which defaults to "General". The string
    ''' match is exact, and any value other than the three listed does nothing and produces no file.
    ''' IDRecepcionIngreso and ArchivoPDF are passed through unchanged to the chosen routine.
    ''' </summary>
    Public Sub AcuseReciboPDF(ByRef IDRecepcionIngreso As String, ByRef ArchivoPDF As String, Optional ByVal TipoAcuse As String = "General")
        Select Case TipoAcuse
            Case "LoteProveedor"
                AcuseReciboLote(IDRecepcionIngreso, ArchivoPDF)
            Case "General"
                AcuseReciboBC(IDRecepcionIngreso, ArchivoPDF)
            Case "SYVELIN"
                AcuseReciboSYVELIN(IDRecepcionIngreso, ArchivoPDF)
        End Select
    End Sub

End Class
