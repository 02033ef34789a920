' Builds the SQL behind packing-list reports for a shipment that goes to several destinations, and
' runs it through DBNew_Class.ObtienConsulta, which returns a DataSet. Destinos lists the
' destination IDs present in a shipment. The three private functions each return the detailed
' packing rows for one shipment and one of those destinations. The first returns every container
' type; the "Nacional" variant keeps only container type 1, and the "Importado" variant keeps only
' other container types. All four share the same join chain and grouping, so the same label,
' document and detail rows qualify in each. Only the filters and the extra per-product container
' total differ.
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web


Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class


    ''' <summary>
    ''' Returns one row per destination ID that has packed, grouped surtido rows for the given
    ''' shipment. A destination only appears if it survives the same inner joins that the detail
    ''' queries use. A destination without a zone, product, detail line or picking configuration is
    ''' therefore left out here and in the detail lists.
    ''' </summary>
    Public Function Destinos(ByVal IDEmbarque As String) As DataSet

        Dim db As New DBNew_Class

        Dim sSQL As String


        ' The outer query keeps only IDDestino from the grouped subquery, so DISTINCT gives each
        ' destination once. The other selected columns serve only to reproduce the detail query's
        ' grouping; they do not change which IDs come back.
        sSQL = " select distinct(IDDestino) from ("
        ' AgrupaEmpaque falls back to 1 when the configuration value is NULL. Weight falls back to
        ' 0 and box count to 1 when the label lacks them.
        sSQL += " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        sSQL += " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        sSQL += " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        sSQL += "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        sSQL += "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        sSQL += "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        sSQL += "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        sSQL += " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        sSQL += " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        sSQL += "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        sSQL += " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        ' Picks the latest transaction time of type 7 for the document and formats it with SQL
        ' Server style 105 (dd-mm-yyyy), which fills exactly VARCHAR(10). The result is NULL when
        ' the document has no such transaction.
        sSQL += "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        sSQL += " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        ' Combines current and historical surtido rows so that already-archived picks still print.
        ' UNION, not UNION ALL, drops rows that are identical across or within the two tables, so
        ' such a row is counted once in the sums.
        sSQL += " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        sSQL += " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        ' Every inner join here removes surtido rows whose document has no matching configuration,
        ' warehouse, company, destination or zone.
        sSQL += " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        sSQL += " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        sSQL += " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        ' The recipient table is left-joined, so a document without a recipient row still appears.
        ' The ISNULL'd address columns then read as empty text, while lada and fax stay NULL.
        sSQL += " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        sSQL += " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' "1=1" lets each filter start with "and". The shipment ID is embedded as a literal, with
        ' each single quote doubled so the value stays inside its quotes.
        sSQL += " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' "
        ' Grouping by label, document, detail line, product fields and container type makes
        ' sum(rs.CantidadSurtida) add up every surtido row of the same product in the same label.
        ' For example, two picks of 3 and 2 units on one detail line become one row with 5.
        sSQL += " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        sSQL += " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        sSQL += " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        sSQL += " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        sSQL += " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        sSQL += "        rs.etiquetamaestra, ds.observacion"
        sSQL += " ) x"

        ' The DataSet from ObtienConsulta is returned as is; an empty table means no qualifying
        ' rows for the shipment.
        Destinos = db.ObtienConsulta(sSQL)


    End Function

    ''' <summary>
    ''' Detail rows for one shipment (Variable) and one destination, across all container types.
    ''' Both arguments are ByRef, but the function only reads them; Replace returns new strings and
    ''' leaves the caller's variables unchanged.
    ''' </summary>
    Private Function ObtieneDatosListaEmpaqueDifDestinos(ByRef Variable As String, ByRef destino As String) As DataSet

        Dim db As New DBNew_Class
        Dim sSQL As String = ""

        ' The query text starts with a line break before the SELECT; the rest is appended piece by
        ' piece.
        sSQL = vbCrLf
        sSQL += " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',  "
        sSQL += " ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',"
        sSQL += " c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',"
        sSQL += " c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais',"
        sSQL += " c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',  "
        sSQL += " b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   b.callenumero 'BodegaCalleNumero',"
        sSQL += " b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',"
        sSQL += " b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',"
        ' Here the destination name comes from the destino table, defaulting to empty text. The
        ' street and other address parts still come from the left-joined recipient row.
        sSQL += " b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', ds.iddestino,  ISNULL(d.nombre,'') 'DestinoNombre',ISNULL(de.callenumero,'') 'DestinoCallenumero',"
        sSQL += " ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo',"
        sSQL += " ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',  "
        ' CantidadSurtida is the grouped sum of picks inside one label. CantidadSurtida2 is the
        ' detail line's own total and is repeated on every label row of that line. For example, a
        ' line of 10 split over labels as 6 and 4 yields rows 6/10 and 4/10.
        sSQL += " P.EAN13, ISNULL(P.Especie,'') 'Autor',ISNULL(P.Variedad,'') 'Titulo', isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida',dds.CantidadSurtida 'CantidadSurtida2',"
        sSQL += " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora',"
        sSQL += " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   from etiquetaempaque ee  "
        sSQL += " inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra  "
        sSQL += " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida  "
        sSQL += " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida"
        sSQL += " inner join bodega b on b.idbodega = ds.idbodega   inner join compania c on c.idcompania = ds.idcompania  "
        sSQL += " inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona  "
        sSQL += " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor  "
        sSQL += " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania "
        sSQL += " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida"
        ' Both filters apply together, so only this destination's documents within the shipment
        ' are returned. The destination value is compared as a quoted literal, with quotes doubled
        ' as for the shipment ID.
        sSQL += " where 1=1  and RS.IDEmbarque = '" & Replace(Variable, "'", "''") & "' and ds.iddestino='" & Replace(destino, "'", "''") & "'"
        sSQL += " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,z.nombre ,z.nmonico ,  "
        sSQL += " ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre,"
        sSQL += " c.nmonico,   c.callenumero,c.coloniapoblacion ,"
        sSQL += " c.delegacionmunicipio,c.estadofederativo,  c.pais ,"
        sSQL += " c.codigopostal,c.lada,c.telefono1,c.fax,  "
        sSQL += "  b.razonsocial,b.nombre,b.nmonico,   b.callenumero,"
        sSQL += " b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,"
        sSQL += " b.estadofederativo,  b.pais,b.codigopostal ,b.lada ,"
        sSQL += " b.telefono1,b.fax, ds.iddestino,  d.nombre,de.callenumero,"
        sSQL += " de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo,"
        sSQL += " de.pais,  de.codigopostal,de.lada,de.telefono1,de.fax,  "
        sSQL += " ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,rs.etiquetamaestra,ds.observacion "
        ' Rows come out label by label, then by product Especie, so every label's contents are
        ' printed together.
        sSQL += " order by ee.etiquetaempaque,ISNULL(P.Especie,''),isnull(rs.idtipocontenedor,1) asc"

        ObtieneDatosListaEmpaqueDifDestinos = db.ObtienConsulta(sSQL)


        db = Nothing
    End Function

    ''' <summary>
    ''' Same detail rows as the all-types query, restricted to container type 1, plus a per-product
    ''' total for that container type.
    ''' </summary>
    Private Function ObtieneDatosListaEmpaqueNacionalDifDestinos(ByRef Variable As String, ByRef destino As String) As DataSet

        Dim db As New DBNew_Class
        Dim sSQL As String = ""

        sSQL = vbCrLf
        sSQL += " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',  "
        sSQL += " ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',"
        sSQL += " c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',"
        sSQL += " c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais',"
        sSQL += " c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',  "
        sSQL += " b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   b.callenumero 'BodegaCalleNumero',"
        sSQL += " b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',"
        sSQL += " b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',"
        sSQL += " b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', ds.iddestino,  ISNULL(d.nombre,'') 'DestinoNombre',ISNULL(de.callenumero,'') 'DestinoCallenumero',"
        sSQL += " ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo',"
        sSQL += " ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',  "
        sSQL += " P.EAN13, ISNULL(P.Especie,'') 'Autor',ISNULL(P.Variedad,'') 'Titulo', isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida',dds.CantidadSurtida 'CantidadSurtida2',"
        ' Sums type-1 picks for the product over the whole shipment, not just this destination or
        ' document. For example, 4 units to destination A and 6 to B give CantidadContenedor 10 on
        ' each of the product's rows for A. The sum is NULL when no matching rows exist.
        sSQL += " (select sum(cantidadsurtida) from (select * from registrosurtido union select * from histregistrosurtido) rg where idembarque=rs.idembarque and idtipocontenedor=1 and rg.idproducto=rs.idproducto) CantidadContenedor,"
        sSQL += " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora',"
        sSQL += " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   from etiquetaempaque ee  "
        sSQL += " inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra  "
        sSQL += " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida  "
        sSQL += " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida"
        sSQL += " inner join bodega b on b.idbodega = ds.idbodega   inner join compania c on c.idcompania = ds.idcompania  "
        sSQL += " inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona  "
        sSQL += " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor  "
        sSQL += " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania "
        sSQL += " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida"
        ' Container type 1 is tested on the raw column, so surtido rows with a NULL container type
        ' drop out even though the select shows them as 1.
        sSQL += " where 1=1  and RS.IDEmbarque = '" & Replace(Variable, "'", "''") & "' and rs.idtipocontenedor=1 and ds.iddestino='" & Replace(destino, "'", "''") & "'"
        sSQL += " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,z.nombre ,z.nmonico ,  "
        sSQL += " ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre,"
        sSQL += " c.nmonico,   c.callenumero,c.coloniapoblacion ,"
        sSQL += " c.delegacionmunicipio,c.estadofederativo,  c.pais ,"
        sSQL += " c.codigopostal,c.lada,c.telefono1,c.fax,  "
        sSQL += "  b.razonsocial,b.nombre,b.nmonico,   b.callenumero,"
        sSQL += " b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,"
        sSQL += " b.estadofederativo,  b.pais,b.codigopostal ,b.lada ,"
        sSQL += " b.telefono1,b.fax, ds.iddestino,  d.nombre,de.callenumero,"
        sSQL += " de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo,"
        sSQL += " de.pais,  de.codigopostal,de.lada,de.telefono1,de.fax,  "
        ' rs.idproducto is added to the grouping because the CantidadContenedor subquery refers to
        ' it outside an aggregate. Without it, SQL Server rejects the query.
        sSQL += " ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,rs.etiquetamaestra,ds.observacion,rs.idproducto  "
        ' The sort uses the grouped ISNULL form. The where clause only admits container type 1.
        sSQL += " order by ee.EtiquetaEmpaque,ISNULL(P.Especie,''), isnull(rs.idtipocontenedor,1) asc"

        ObtieneDatosListaEmpaqueNacionalDifDestinos = db.ObtienConsulta(sSQL)


        db = Nothing

    End Function

    ''' <summary>
    ''' Same detail rows as the all-types query, restricted to container types other than 1, plus a
    ''' per-product total across those types.
    ''' </summary>
    Private Function ObtieneDatosListaEmpaqueImportadoDifDestinos(ByRef Variable As String, ByRef destino As String) As DataSet

        Dim db As New DBNew_Class
        Dim sSQL As String = ""

        sSQL = vbCrLf
        sSQL += " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',  "
        sSQL += " ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',"
        sSQL += " c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',"
        sSQL += " c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais',"
        sSQL += " c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',  "
        sSQL += " b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   b.callenumero 'BodegaCalleNumero',"
        sSQL += " b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',"
        sSQL += " b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',"
        sSQL += " b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', ds.iddestino,  ISNULL(d.nombre,'') 'DestinoNombre',ISNULL(de.callenumero,'') 'DestinoCallenumero',"
        sSQL += " ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo',"
        sSQL += " ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',  "
        sSQL += " P.EAN13, ISNULL(P.Especie,'') 'Autor',ISNULL(P.Variedad,'') 'Titulo', isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida',dds.CantidadSurtida 'CantidadSurtida2',"
        ' Adds up, over the whole shipment, the product's picks in every container type except 1.
        ' Rows whose container type is NULL are not counted, because "<>1" is not true for NULL.
        sSQL += " (select sum(cantidadsurtida) from (select * from registrosurtido union select * from histregistrosurtido) rg where idembarque=rs.idembarque and idtipocontenedor<>1 and rg.idproducto=rs.idproducto) CantidadContenedor,"
        sSQL += " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora',"
        sSQL += " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   from etiquetaempaque ee  "
        sSQL += " inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra  "
        sSQL += " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida  "
        sSQL += " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida"
        sSQL += " inner join bodega b on b.idbodega = ds.idbodega   inner join compania c on c.idcompania = ds.idcompania  "
        sSQL += " inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona  "
        sSQL += " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor  "
        sSQL += " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania "
        sSQL += " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida"
        ' The complement of the "Nacional" filter on non-NULL types. Together, the two functions
        ' cover each non-NULL container type exactly once for the destination.
        sSQL += " where 1=1  and RS.IDEmbarque = '" & Replace(Variable, "'", "''") & "' and rs.idtipocontenedor<>1 and ds.iddestino='" & Replace(destino, "'", "''") & "'"
        sSQL += " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,z.nombre ,z.nmonico ,  "
        sSQL += " ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre,"
        sSQL += " c.nmonico,   c.callenumero,c.coloniapoblacion ,"
        sSQL += " c.delegacionmunicipio,c.estadofederativo,  c.pais ,"
        sSQL += " c.codigopostal,c.lada,c.telefono1,c.fax,  "
        sSQL += "  b.razonsocial,b.nombre,b.nmonico,   b.callenumero,"
        sSQL += " b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,"
        sSQL += " b.estadofederativo,  b.pais,b.codigopostal ,b.lada ,"
        sSQL += " b.telefono1,b.fax, ds.iddestino,  d.nombre,de.callenumero,"
        sSQL += " de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo,"
        sSQL += " de.pais,  de.codigopostal,de.lada,de.telefono1,de.fax,  "
        sSQL += " ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,rs.etiquetamaestra,ds.observacion,rs.idproducto  "
        ' The sort uses the grouped ISNULL form. NULL container types never pass the "<> 1"
        ' filter.
        sSQL += " order by ee.EtiquetaEmpaque,ISNULL(P.Especie,''), isnull(rs.idtipocontenedor,1) asc"

        ObtieneDatosListaEmpaqueImportadoDifDestinos = db.ObtienConsulta(sSQL)


        db = Nothing
    End Function

End Class
