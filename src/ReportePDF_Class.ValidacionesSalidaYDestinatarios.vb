' Counts, lists and groups the outgoing documents and recipient addresses of one shipment for the
' PDF report class. Each of the four methods builds the same derived table x. It joins packing
' labels to picking records from both the current and historical tables, then to the outgoing
' document, its configuration, warehouse, company, destination, zone, product, container type,
' package recipient and detail line, filtered to one IDEmbarque. Only the outer query differs: a
' count of documents, a list of document rows, a list of recipient addresses, or a count of
' destinations. Each call creates its own DBNew_Class and keeps nothing between calls, so the
' methods may be called in any order.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.SqlClient
Imports LORSANIX.StringControl_Class

Imports System.Web.HttpServerUtility


Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class


''' <summary>
''' Returns how many distinct outgoing documents the shipment touches. The count runs over the
''' grouped derived table, so a document counts once however many labels or detail lines it has.
''' Example: labels picked for documents 101, 101 and 102 give 2, and a shipment with no matching
''' rows gives 0.
''' </summary>
Public Function ValidaDocumentosSalida(ByVal IDEmbarque As String) As Integer
    Dim ObjDB As New DBNew_Class

    Dim sCadena As String = Nothing

    ' The column list of x is identical in all four methods and this outer count reads only
    ' iddocumentosalida from it. A change to the joins, filter or grouping must be repeated in
    ' every method so this count agrees with the rows ValidaEmbarque lists.
    sCadena = " select count (distinct(iddocumentosalida)) from ("
    sCadena &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
    sCadena &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
    sCadena &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
    sCadena &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
    sCadena &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
    sCadena &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
    sCadena &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
    sCadena &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
    sCadena &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
    sCadena &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
    ' isnull(rs.idtipocontenedor,1) puts picking rows without a container type into container 1,
    ' and the left join leaves NombreContenedor empty when tipocontenedor has no match.
    ' sum(rs.CantidadSurtida) totals picked quantity per group, while CantidadSurtida2 is the
    ' detail line's own quantity, allowed because dds.CantidadSurtida is in the GROUP BY.
    sCadena &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
    ' Correlated subquery: it takes the latest histTransConjunto time for the document among
    ' transactions of type 7, formatted with style 105 as dd-mm-yyyy text in VARCHAR(10). It is
    ' NULL when the document has no such transaction.
    sCadena &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
    sCadena &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
    ' UNION merges current and historical picking records and drops rows that are exact duplicates
    ' across both tables, so a record present unchanged in both is seen once. Its select *
    ' requires both tables to have the same column layout. Only records whose EtiquetaMaestra
    ' matches an existing packing label survive the inner join.
    sCadena &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
    ' The document must match on warehouse, company and document id together. This join, like
    ' those to configuracionsurtido, bodega, compania, destino, zona, producto and DetalleSalida,
    ' is inner, so a picking record whose related row is missing never reaches the counts or
    ' lists.
    sCadena &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
    sCadena &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
    sCadena &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
    sCadena &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
    ' Left join: a document without a DestinatarioEmpaque row still appears, with its Destino
    ' columns turned into empty strings by ISNULL. A document with several such rows yields one
    ' row per recipient.
    sCadena &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
    sCadena &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
    ' The shipment id goes inside a quoted literal with each single quote doubled, so A'1 becomes
    ' 'A''1' and is compared as text. 1=1 is always true, so the filter reduces to the shipment
    ' match.
    sCadena &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' "
    ' The grouping lists every non-aggregated column, which SQL Server requires alongside the sum.
    ' ee.etiquetaempaque and rs.etiquetamaestra are equal by the join, so each group is one label
    ' on one detail line with one product, recipient and container.
    sCadena &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
    sCadena &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
    sCadena &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
    sCadena &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
    sCadena &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
    sCadena &= "        rs.etiquetamaestra, ds.observacion"

    ' SQL Server only accepts the outer SELECT over a derived table that carries an alias, here x.
    sCadena &= " ) x"

    ' COUNT without GROUP BY always returns a single integer row, 0 for a shipment with no
    ' matching records. CInt converts the value ObtienePrimerDato hands back.
    Return CInt(ObjDB.ObtienePrimerDato(sCadena))
End Function

    ''' <summary>
    ''' Returns the document-level rows of the shipment: order number, invoice, route, order
    ''' reference, date, amount, currency and a one-line destination address. Callers read them by
    ''' the aliases OrdenNo, Factura, Ruta, PedidoNo, Fecha, Importe, Moneda and Direccion.
    ''' </summary>
    Public Function ValidaEmbarque(ByVal idembarque As Object) As DataSet
    Dim ObjDB As New DBNew_Class

    Dim sCadena As String = Nothing

        ' DISTINCT applies to the whole select list, not just the parenthesised iddocumentosalida.
        ' A document appears once per distinct combination, so differing FacturaCliente, Nota1 or
        ' Nota2 on its detail lines, or several recipients, give several rows. Of the outer isnull
        ' calls, only those on ZonaMonico, DocNota3 and FechaHora can take effect, because the
        ' inner query already wraps the invoice and amount columns.
        sCadena = "  select distinct(x.iddocumentosalida) OrdenNo,isnull(x.FacturaCliente,'') Factura,isnull(x.ZonaMonico,'') Ruta,isnull(x.DocNota3,'') PedidoNo,isnull(x.FechaHora,'') Fecha,"
        ' Every address part is ISNULL'd to '' inside x, so the concatenation is never NULL. With
        ' no recipient row it becomes five spaces. A recipient with parts Calle 5, Centro, Norte,
        ' Estado, Pais and 01000 gives 'Calle 5 Centro Norte Estado Pais 01000'.
        sCadena &= " isnull(x.ImporteFacturable,'') Importe,isnull(x.ImporteMoneda,'') Moneda,(DestinoCallenumero + ' ' + DestinoColoniaPoblacion + ' ' + DestinoDelegacionMunicipio + ' ' + DestinoEstadoFederativo + ' ' + DestinoPais + ' ' + DestinoCodigoPostal) Direccion from ("

        sCadena &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        sCadena &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        sCadena &= "   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        sCadena &= "  c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        sCadena &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        sCadena &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        sCadena &= "   b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        sCadena &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        sCadena &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        sCadena &= "       de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        sCadena &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        sCadena &= " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        sCadena &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        sCadena &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        sCadena &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        sCadena &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        sCadena &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        sCadena &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        sCadena &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        sCadena &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' idembarque & "" turns the Object into a string, so Nothing becomes an empty string
        ' before the quotes are doubled. The filter then matches only picking records whose
        ' IDEmbarque is empty.
        sCadena += " where 1=1  and RS.IDEmbarque = '" & Replace(idembarque & "", "'", "''") & "' "
        sCadena &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
    sCadena &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        sCadena &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        sCadena &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        sCadena &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        sCadena &= "       rs.etiquetamaestra, ds.observacion"
    sCadena &= " ) x"

        Return ObjDB.ObtienConsulta(sCadena)
End Function


    ''' <summary>
    ''' Lists the shipment's recipient addresses as street plus postal code, with one row per
    ''' distinct text.
    ''' </summary>
    Public Function SeleccionaDestinatarios(ByVal IDEmbarque As String) As DataSet
        Dim ObjDB As New DBNew_Class

        ' The outer column has no alias, so callers must read it by position. Documents without a
        ' DestinatarioEmpaque row contribute a single space. Two recipients with the same street
        ' and postal code collapse into one row even if their other address parts differ.
        Dim sCadena As String = Nothing

        ' SELECCIONA los destinatarios
        sCadena = " select distinct(DestinoCallenumero + ' ' + DestinoCodigoPostal) from ("
        sCadena &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        sCadena &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        sCadena &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        sCadena &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        sCadena &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        sCadena &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        sCadena &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        sCadena &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        sCadena &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        sCadena &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        sCadena &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        sCadena &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        sCadena &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        sCadena &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        sCadena &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        sCadena &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        sCadena &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        sCadena &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        sCadena &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        sCadena &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' Same quote doubling as the other methods, applied here to a String parameter without the
        ' & "" conversion used in ValidaEmbarque.
        sCadena &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' "
        sCadena &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        sCadena &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        sCadena &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        sCadena &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        sCadena &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        sCadena &= "        rs.etiquetamaestra, ds.observacion"

        sCadena &= " ) x"

        Return ObjDB.ObtienConsulta(sCadena)
    End Function

''' <summary>
''' Counts the distinct destination ids of the shipment's documents, taken from DocumentoSalida
''' rather than from DestinatarioEmpaque, so the result can differ from the number of rows
''' SeleccionaDestinatarios returns. Example: documents 101 and 102 both sent to destination 5 give
''' 1 here, but 2 from ValidaDocumentosSalida.
''' </summary>
Public Function CuentaDestinos(ByVal IDEmbarque As String) As Integer
    Dim ObjDB As New DBNew_Class

    Dim sCadena As String = Nothing

    ' Only destinations reached through a labelled picking record, and having a zone, are counted,
    ' because destino and zona are inner joins inside x.
    sCadena = " select count (distinct(IDDestino)) from ("
    sCadena &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
    sCadena &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
    sCadena &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
    sCadena &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
    sCadena &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
    sCadena &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
    sCadena &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
    sCadena &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
    sCadena &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
    sCadena &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
    sCadena &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
    sCadena &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
    sCadena &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
    sCadena &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
    sCadena &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
    sCadena &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
    sCadena &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
    sCadena &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
    ' This left join can multiply rows when a document has several recipients, but the distinct
    ' count of IDDestino stays the same.
    sCadena &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
    sCadena &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
    sCadena &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' "
    sCadena &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
    sCadena &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
    sCadena &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
    sCadena &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
    sCadena &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
    sCadena &= "        rs.etiquetamaestra, ds.observacion"

    sCadena &= " ) x"

    ' As in ValidaDocumentosSalida, the count yields one integer row, 0 when the shipment has no
    ' matching records, and CInt converts it.
    Return CInt(ObjDB.ObtienePrimerDato(sCadena))
End Function

End Class
