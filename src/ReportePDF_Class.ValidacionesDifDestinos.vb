' Each function builds the same grouped inner query and filters it to one shipment and one
' destination. The query joins packing labels to picking records from the live and historical
' tables, then to the output document, warehouse, company, destination zone, product, container
' type, package recipient and output detail line. An outer select then reduces the result in one
' of four ways: a count of distinct recipient addresses, a count of distinct output documents, one
' row per document with invoice and address data, or the list of distinct addresses. No state is
' shared; each call creates its own DBNew_Class and runs one statement. The inner query text is
' repeated in every function, so a change to joins, filters or grouping must be made in all four
' to keep their results consistent.
Imports Microsoft.VisualBasic
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Web
Imports LORSANIX.usuariowuc
Imports System.Object
Imports System.Data.SqlClient
Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Returns how many different recipient addresses (street plus postal code) the picked packages
    ''' of this shipment and destination go to. For example, two documents whose recipients share
    ''' street and postal code give 1, and different values give 2. It gives 0 when nothing matches.
    ''' The destination argument is ByRef but is only read here.
    ''' </summary>
    Public Function ValidaDestinatariosDifDestinos(ByVal IDEmbarque As String, ByRef destino As String) As Integer
        ' A new helper is created per call, so this method keeps no connection or result between
        ' calls.
        Dim DBNew As New DBNew_Class

        Dim sql As String

        sql = Nothing

        ' The address parts come from ISNULL(...,'') aliases, so the concatenation is never NULL
        ' and no row is skipped by COUNT. A document with no recipient row gives ' ', which is
        ' counted as one distinct address of its own.
        sql = " select count (distinct(DestinoCallenumero + ' ' + DestinoCodigoPostal)) from ("
        ' Most of these columns are unused by the outer count. They stay so the inner query
        ' matches the other three functions and groups rows the same way.
        sql &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        sql &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        sql &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        sql &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        sql &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        sql &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        sql &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        sql &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        sql &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        sql &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        ' SUM over the picked quantity is the only aggregate, and it is the reason every other
        ' selected expression must appear in the GROUP BY below.
        sql &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        ' This correlated subquery takes the latest FechaHora among type-7 transactions of the
        ' document and formats it with SQL Server style 105 (dd-mm-yyyy). It yields NULL when the
        ' document has no such transaction.
        sql &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        sql &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        ' UNION, not UNION ALL, drops rows that appear identically in both the live and the
        ' historical picking tables. SELECT * needs both tables to have the same column count and
        ' compatible column order.
        sql &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        sql &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        sql &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        sql &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        sql &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        ' This is a left join, so documents without a recipient record still appear, with empty
        ' destination text. A document with several recipient rows multiplies its picking rows
        ' once per recipient.
        sql &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        ' Each picking record is matched to its own detail line by IDDetalleSalida, so records
        ' without a detail line are excluded.
        sql &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' Single quotes in both arguments are doubled so the values stay inside their SQL string
        ' literals. The 1=1 term lets the other conditions all begin with "and".
        sql &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' and ds.iddestino='" & Replace(destino, "'", "''") & "'"
        ' Grouping on every non-aggregated column gives one row per label, document, detail line
        ' and recipient combination. CantidadSurtida is then summed within that row.
        ' rs.etiquetamaestra is listed as well even though the join makes it equal to
        ' ee.etiquetaempaque.
        sql &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        sql &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        sql &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        sql &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        sql &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        sql &= "        rs.etiquetamaestra, ds.observacion"
        ' SQL Server requires an alias on a derived table, so the inner query is named x.
        sql &= " ) x"

        ' The first value of the result is the single COUNT, converted with CInt.
        Return CInt(DBNew.ObtienePrimerDato(sql))

    End Function
    ''' <summary>
    ''' Returns how many distinct output documents have picked packages in this shipment for this
    ''' destination. For example, labels from documents 10, 10 and 11 give 2. It gives 0 when
    ''' nothing matches. The destination is ByRef but is only read.
    ''' </summary>
    Public Function ValidaDocumentosSalidaDifDestinos(ByVal IDEmbarque As String, ByRef destino As String) As Integer
        Dim DBNew As New DBNew_Class

        Dim sql As String

        sql = Nothing

        ' Many grouped rows can belong to one document (one per label, detail line or recipient).
        ' COUNT DISTINCT collapses them to one per document.
        sql = " select count (distinct(iddocumentosalida)) from ("
        sql &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        sql &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        sql &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        sql &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        sql &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        sql &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        sql &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        sql &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        sql &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        sql &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        ' The summed quantity does not affect this count but is part of the shared grouping shape.
        sql &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        sql &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        sql &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        ' The same live-plus-historical union is used, so documents whose picking records were
        ' already moved to history are still counted.
        sql &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        sql &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        sql &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        sql &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        sql &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        sql &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        sql &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' The filter matches the other functions, so for the same arguments this count describes
        ' the same set of rows they read.
        sql &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' and ds.iddestino='" & Replace(destino, "'", "''") & "'"
        sql &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        sql &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        sql &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        sql &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        sql &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        sql &= "        rs.etiquetamaestra, ds.observacion"
        sql &= " ) x"

        ' CInt turns the single COUNT value from the first column of the first row into the
        ' integer result.
        Return CInt(DBNew.ObtienePrimerDato(sql))

    End Function
    ''' <summary>
    ''' Returns a DataSet with order number, invoice, route, order note, date, amount, currency and
    ''' full recipient address for the documents of one shipment and destination. Both arguments are
    ''' ByVal here. The quote escaping is the same as in the other functions.
    ''' </summary>
    Public Function ValidaEmbarqueDifDestinos(ByVal idembarque As String, ByVal destino As String) As DataSet
        Dim DBNew As New DBNew_Class

        Dim sql As String

        sql = Nothing


        ' DISTINCT applies to the whole select list, not only to the parenthesised document id. A
        ' document with two invoice values or two recipients therefore yields two rows. The outer
        ' ISNULL calls mainly matter for FechaHora and ZonaMonico/DocNota3, which can be NULL from
        ' the inner query.
        sql = "  select distinct(x.iddocumentosalida) OrdenNo,isnull(x.FacturaCliente,'') Factura,isnull(x.ZonaMonico,'') Ruta,isnull(x.DocNota3,'') PedidoNo,isnull(x.FechaHora,'') Fecha,"
        ' Every address part is ISNULL'd in the inner query, so the concatenation is never NULL.
        ' Missing parts leave extra spaces; for example, a recipient with only a postal code gives
        ' five spaces followed by the code.
        sql &= " isnull(x.ImporteFacturable,'') Importe,isnull(x.ImporteMoneda,'') Moneda,(DestinoCallenumero + ' ' + DestinoColoniaPoblacion + ' ' + DestinoDelegacionMunicipio + ' ' + DestinoEstadoFederativo + ' ' + DestinoPais + ' ' + DestinoCodigoPostal) Direccion from ("
        sql &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        ' The inner query from here to its closing alias must stay identical to the one in the
        ' sibling functions, or the counts and this listing will disagree.
        sql &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "

        sql &= "   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        sql &= "  c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        sql &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        sql &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        sql &= "   b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        sql &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        sql &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        sql &= "       de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        ' The summed quantity and the detail-line quantity are not in the outer select. Their
        ' grouping still decides how many inner rows exist before DISTINCT is applied.
        sql &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        ' The date is NULL for documents without a type-7 transaction, and the outer select turns
        ' it into an empty string.
        sql &= " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        sql &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        sql &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        sql &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        sql &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        sql &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        sql &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        ' With no recipient row, every destination column is empty text, so such documents still
        ' appear with an address made only of spaces.
        sql &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        sql &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' These values feed the shipment and destination filter. They are the only parts of the
        ' statement that come from the caller.
        sql &= " where 1=1  and RS.IDEmbarque = '" & Replace(idembarque, "'", "''") & "' and ds.iddestino='" & Replace(destino, "'", "''") & "'"
        sql &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        sql &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        sql &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        sql &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        sql &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        sql &= "       rs.etiquetamaestra, ds.observacion"
        sql &= " ) x"

        ' ObtienConsulta returns the result as a DataSet, and this method passes it on unchanged.
        Return DBNew.ObtienConsulta(sql)

    End Function
    ''' <summary>
    ''' Lists the distinct street plus postal code values for one shipment and destination. It uses
    ''' the same expression as ValidaDestinatariosDifDestinos, so for the same arguments its row
    ''' count equals that method's count. The destination argument is ByRef and only read.
    ''' </summary>
    Public Function SeleccionaDestinatariosDifDestinos(ByVal IDEmbarque As String, ByRef destino As String) As DataSet
        Dim DBNew As New DBNew_Class

        Dim ds As DataSet

        Dim sql As String
        sql = Nothing

        ' The column has no alias, so callers must read it by position rather than by name. A
        ' recipient-less document contributes a single ' ' row.
        sql = " select distinct(DestinoCallenumero + ' ' + DestinoCodigoPostal) from ("
        sql &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        sql &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        sql &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        sql &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        sql &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        sql &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        sql &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        sql &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        sql &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        sql &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        ' The summed quantity is unused here but keeps the grouping identical to the sibling
        ' queries.
        sql &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        sql &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        sql &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        sql &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        sql &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        sql &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        sql &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        sql &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        sql &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        sql &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' The filter matches the count method, which lets a caller compare this list against that
        ' count.
        sql &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' and ds.iddestino='" & Replace(destino, "'", "''") & "'"
        sql &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        sql &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        sql &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        sql &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        sql &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        sql &= "        rs.etiquetamaestra, ds.observacion"
        sql &= " ) x"
        ' The DataSet from ObtienConsulta is stored and then returned as is.
        ds = DBNew.ObtienConsulta(sql)

        Return ds
    End Function
End Class
