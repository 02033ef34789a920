' Builds the data for a shipment's packing list from T-SQL queries over current and historical
' picking records, joined to labels, output documents, company, warehouse, destination, recipient
' and product tables. Three list queries share one select, join and grouping skeleton: one keeps
' every container type, one keeps only type 1, and one keeps every type other than 1. The last two
' also add a per-product total for the whole shipment. ValidaDestinatarios wraps the same row set
' in a derived table to count distinct recipient addresses. Each method opens its own DBNew_Class,
' runs one statement and disposes it, so the methods share no state and need no call order.
Imports System.Data.SqlClient
Imports System.Web.Services
Imports System.Web
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class


    'Lista de empaque
    Public Function ObtieneDatosListaEmpaque(ByRef Variable As String) As DataSet
        ' Returns one row per label, document, product, container type and detail line of the
        ' shipment in Variable. Company, warehouse, destination and recipient columns are repeated
        ' on every row. Variable is ByRef but is never reassigned here, so the caller's value is
        ' left unchanged.
        Dim db As New DBNew_Class()
        Dim sql As String = vbCrLf
        ' Missing values get fallbacks: weight reads as '0', box count as '1' and the grouping
        ' setting as '1'. The quoted aliases are the column names the DataSet carries.
        sql &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',  "
        sql &= " ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',"
        sql &= " c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',"
        sql &= " c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais',"
        sql &= " c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',  "
        sql &= " b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   b.callenumero 'BodegaCalleNumero',"
        sql &= " b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',"
        sql &= " b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',"
        ' DestinoNombre comes from the destination table d, while the street and postal fields
        ' come from the recipient table de. de.lada and de.fax are not wrapped in ISNULL, so they
        ' can be NULL where the other recipient fields become ''.
        sql &= " b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', ds.iddestino,  ISNULL(d.nombre,'') 'DestinoNombre',ISNULL(de.callenumero,'') 'DestinoCallenumero',"
        sql &= " ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo',"
        sql &= " ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',  "
        ' sum(rs.CantidadSurtida) totals the picked quantity within one group, while
        ' CantidadSurtida2 is the detail line's own stored quantity, which is part of the GROUP
        ' BY. For example, picking records of 4 and 6 for the same label, product and detail line
        ' give CantidadSurtida 10 beside the DetalleSalida value. A NULL container type is
        ' reported as 1.
        sql &= " P.EAN13, ISNULL(P.Especie,'') 'Autor',ISNULL(P.Variedad,'') 'Titulo', isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida',dds.CantidadSurtida 'CantidadSurtida2',"
        ' Takes the latest transaction of type 7 for the document and formats it with style 105 as
        ' dd-mm-yyyy, which fills VARCHAR(10) exactly. The value is NULL when the document has no
        ' such transaction. The subquery may reference ds.iddocumentosalida because that column is
        ' in the GROUP BY.
        sql &= " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora',"
        sql &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   from etiquetaempaque ee  "
        ' UNION, unlike UNION ALL, drops rows that are identical in every column, so a record
        ' present in both the current and the historical table is summed only once. select *
        ' requires both tables to share the same column count and order.
        sql &= " inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra  "
        sql &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida  "
        sql &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida"
        ' Every inner join drops picking rows that lack a matching configuration, warehouse,
        ' company, destination, zone, product or detail line, so those rows never appear on the
        ' list. Only the container type and recipient joins are optional.
        sql &= " inner join bodega b on b.idbodega = ds.idbodega   inner join compania c on c.idcompania = ds.idcompania  "
        sql &= " inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona  "
        sql &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor  "
        ' Recipient rows are matched by document and company only. If a document has several
        ' DestinatarioEmpaque rows, each group is repeated once per recipient, and the summed
        ' quantity is multiplied along with it.
        sql &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania "
        sql &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida"
        ' Doubling single quotes keeps the shipment id inside the T-SQL string literal; for
        ' example, O'12 is sent as 'O''12'. The 1=1 term lets each condition be appended with a
        ' leading " and".
        sql &= " where 1=1  and RS.IDEmbarque = '" & Replace(Variable, "'", "''") & "'"
        ' Every select expression that is not aggregated must appear here, in the same ISNULL form
        ' it has in the select list, so a column added above must be added here too.
        ' rs.etiquetamaestra equals ee.etiquetaempaque through the join, so listing both does not
        ' split any group.
        sql &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,z.nombre ,z.nmonico ,  "
        sql &= " ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre,"
        sql &= " c.nmonico,   c.callenumero,c.coloniapoblacion ,"
        sql &= " c.delegacionmunicipio,c.estadofederativo,  c.pais ,"
        sql &= " c.codigopostal,c.lada,c.telefono1,c.fax,  "
        sql &= "  b.razonsocial,b.nombre,b.nmonico,   b.callenumero,"
        sql &= " b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,"
        sql &= " b.estadofederativo,  b.pais,b.codigopostal ,b.lada ,"
        sql &= " b.telefono1,b.fax, ds.iddestino,  d.nombre,de.callenumero,"
        sql &= " de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo,"
        sql &= " de.pais,  de.codigopostal,de.lada,de.telefono1,de.fax,  "
        sql &= " ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,rs.etiquetamaestra,ds.observacion "
        ' Rows come out by label, then by Especie (the Autor column), then by container type, and
        ' the DataSet keeps that order.
        sql &= " order by ee.etiquetaempaque,ISNULL(P.Especie,''),isnull(rs.idtipocontenedor,1) asc"
        ObtieneDatosListaEmpaque = db.ObtienConsulta(sql)
        db.Dispose()
    End Function
    ''' <summary>
    ''' Gives the same row set as ObtieneDatosListaEmpaque, limited to picking records of container
    ''' type 1 and with an added shipment-wide quantity per product. A NULL container type never
    ''' equals 1, so records without a type are left out here, although the general query reports
    ''' them as type 1.
    ''' </summary>
    Private Function ObtieneDatosListaEmpaqueNacional(ByRef Variable As String) As DataSet
        Dim db As New DBNew_Class()
        Dim sql As String = vbCrLf
        sql &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',  "
        sql &= " ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',"
        sql &= " c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',"
        sql &= " c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais',"
        sql &= " c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',  "
        sql &= " b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   b.callenumero 'BodegaCalleNumero',"
        sql &= " b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',"
        sql &= " b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',"
        sql &= " b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', ds.iddestino,  ISNULL(d.nombre,'') 'DestinoNombre',ISNULL(de.callenumero,'') 'DestinoCallenumero',"
        sql &= " ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo',"
        sql &= " ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',  "
        sql &= " P.EAN13, ISNULL(P.Especie,'') 'Autor',ISNULL(P.Variedad,'') 'Titulo', isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida',dds.CantidadSurtida 'CantidadSurtida2',"
        ' CantidadContenedor sums the type-1 quantity of the product across the whole shipment,
        ' not just the current label. For example, product X picked 3 into label A and 5 into
        ' label B, both type 1, shows 8 on both label rows. The unqualified idembarque and
        ' idtipocontenedor resolve to the columns of rg.
        sql &= " (select sum(cantidadsurtida) from (select * from registrosurtido union select * from histregistrosurtido) rg where idembarque=rs.idembarque and idtipocontenedor=1 and rg.idproducto=rs.idproducto) CantidadContenedor,"
        sql &= " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora',"
        sql &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   from etiquetaempaque ee  "
        sql &= " inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra  "
        sql &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida  "
        sql &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida"
        sql &= " inner join bodega b on b.idbodega = ds.idbodega   inner join compania c on c.idcompania = ds.idcompania  "
        sql &= " inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona  "
        sql &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor  "
        sql &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania "
        sql &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida"
        ' The container filter is applied to each picking record before grouping, so the sums and
        ' the box rows cover only type-1 records.
        sql &= " where 1=1  and RS.IDEmbarque = '" & Replace(Variable, "'", "''") & "' and rs.idtipocontenedor=1"
        sql &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,z.nombre ,z.nmonico ,  "
        sql &= " ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre,"
        sql &= " c.nmonico,   c.callenumero,c.coloniapoblacion ,"
        sql &= " c.delegacionmunicipio,c.estadofederativo,  c.pais ,"
        sql &= " c.codigopostal,c.lada,c.telefono1,c.fax,  "
        sql &= "  b.razonsocial,b.nombre,b.nmonico,   b.callenumero,"
        sql &= " b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,"
        sql &= " b.estadofederativo,  b.pais,b.codigopostal ,b.lada ,"
        sql &= " b.telefono1,b.fax, ds.iddestino,  d.nombre,de.callenumero,"
        sql &= " de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo,"
        sql &= " de.pais,  de.codigopostal,de.lada,de.telefono1,de.fax,  "
        ' rs.idproducto is grouped here but not in the general query, because the correlated
        ' CantidadContenedor subquery references it.
        sql &= " ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,rs.etiquetamaestra,ds.observacion,rs.idproducto  "
        ' The container type is sorted in the ISNULL form that the GROUP BY holds.
        sql &= " order by ee.EtiquetaEmpaque,ISNULL(P.Especie,''), isnull(rs.idtipocontenedor,1) asc"
        ObtieneDatosListaEmpaqueNacional = db.ObtienConsulta(sql)
        db.Dispose()
    End Function
    ''' <summary>
    ''' Mirrors the type-1 query for every container type other than 1, and its shipment-wide total
    ''' covers all of those types together.
    ''' </summary>
    Private Function ObtieneDatosListaEmpaqueImportado(ByRef Variable As String) As DataSet
        Dim db As New DBNew_Class()
        Dim sql As String = vbCrLf
        sql &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',  "
        sql &= " ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',"
        sql &= " c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',"
        sql &= " c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais',"
        sql &= " c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',  "
        sql &= " b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   b.callenumero 'BodegaCalleNumero',"
        sql &= " b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',"
        sql &= " b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',"
        sql &= " b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', ds.iddestino,  ISNULL(d.nombre,'') 'DestinoNombre',ISNULL(de.callenumero,'') 'DestinoCallenumero',"
        sql &= " ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo',"
        sql &= " ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',  "
        sql &= " P.EAN13, ISNULL(P.Especie,'') 'Autor',ISNULL(P.Variedad,'') 'Titulo', isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida',dds.CantidadSurtida 'CantidadSurtida2',"
        ' Different non-1 container types of the same product are added into one figure. For
        ' example, 2 units in type 2 plus 7 in type 3 give 9 on every row of that product. Records
        ' whose type is NULL pass neither "=1" nor "<>1", so they are counted by neither variant.
        sql &= " (select sum(cantidadsurtida) from (select * from registrosurtido union select * from histregistrosurtido) rg where idembarque=rs.idembarque and idtipocontenedor<>1 and rg.idproducto=rs.idproducto) CantidadContenedor,"
        sql &= " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora',"
        sql &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   from etiquetaempaque ee  "
        sql &= " inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra  "
        sql &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida  "
        sql &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida"
        sql &= " inner join bodega b on b.idbodega = ds.idbodega   inner join compania c on c.idcompania = ds.idcompania  "
        sql &= " inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona  "
        sql &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor  "
        sql &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania "
        sql &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida"
        ' Only records whose container type is set and differs from 1 reach the grouping, so the
        ' label rows and CantidadSurtida cover those records alone.
        sql &= " where 1=1  and RS.IDEmbarque = '" & Replace(Variable, "'", "''") & "' and rs.idtipocontenedor<>1"
        sql &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,z.nombre ,z.nmonico ,  "
        sql &= " ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre,"
        sql &= " c.nmonico,   c.callenumero,c.coloniapoblacion ,"
        sql &= " c.delegacionmunicipio,c.estadofederativo,  c.pais ,"
        sql &= " c.codigopostal,c.lada,c.telefono1,c.fax,  "
        sql &= "  b.razonsocial,b.nombre,b.nmonico,   b.callenumero,"
        sql &= " b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,"
        sql &= " b.estadofederativo,  b.pais,b.codigopostal ,b.lada ,"
        sql &= " b.telefono1,b.fax, ds.iddestino,  d.nombre,de.callenumero,"
        sql &= " de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo,"
        sql &= " de.pais,  de.codigopostal,de.lada,de.telefono1,de.fax,  "
        sql &= " ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,rs.etiquetamaestra,ds.observacion,rs.idproducto  "
        ' The WHERE clause has already removed NULL container types, so sorting on the ISNULL form
        ' orders the same as sorting on the raw column.
        sql &= " order by ee.EtiquetaEmpaque,ISNULL(P.Especie,''), isnull(rs.idtipocontenedor,1) asc"
        ObtieneDatosListaEmpaqueImportado = db.ObtienConsulta(sql)
        db.Dispose()
    End Function
    ''' <summary>
    ''' Counts how many distinct recipient addresses the rows of a shipment carry. The inner rows
    ''' are built from the same joins, filter and grouping as ObtieneDatosListaEmpaque.
    ''' </summary>
    Public Function ValidaDestinatarios(ByVal IDEmbarque As String) As Integer
        Dim db As New DBNew_Class
        Dim strSQL As String = Nothing

        ' Each address is the street and postal code joined with a space. Missing recipient data
        ' becomes '' through ISNULL, so every such row gives the single value ' ' and counts as
        ' one address. For example, rows with 'Calle 1'/'01000', 'Calle 1'/'01000' and 'Calle
        ' 2'/'01000' give 2.
        strSQL = " select count (distinct(DestinoCallenumero + ' ' + DestinoCodigoPostal)) from ("
        strSQL &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        strSQL &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        strSQL &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        strSQL &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        strSQL &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        strSQL &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        strSQL &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        ' Unlike the list queries, DestinoNombre here is the recipient's own name from de, and
        ' de.nombre takes the place of d.nombre in the GROUP BY.
        strSQL &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        strSQL &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        strSQL &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        strSQL &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        strSQL &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        strSQL &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        ' Picking records come through the same UNION of current and historical tables as the
        ' list, so the count covers the same rows the packing list shows.
        strSQL &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        strSQL &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        strSQL &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        strSQL &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        strSQL &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        ' Because recipients are joined by document and company, several recipient rows for one
        ' document each add their own address to the distinct count.
        strSQL &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        strSQL &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' Quotes in the shipment id are doubled as in the list queries, so the value stays one
        ' string literal.
        strSQL &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' "
        strSQL &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        strSQL &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        strSQL &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        strSQL &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        strSQL &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        strSQL &= "        rs.etiquetamaestra, ds.observacion"
        ' The inner query must be named to serve as a derived table. Each computed column inside
        ' has an alias, which SQL Server requires for a derived table's columns.
        strSQL &= " ) x"

        ' COUNT without a GROUP BY returns exactly one row, so a shipment with no matching records
        ' yields 0. CInt turns that first value into the Integer result.
        Dim resultado As Integer = CInt(db.ObtienePrimerDato(strSQL))
        db.Dispose()
        Return resultado
    End Function

End Class
