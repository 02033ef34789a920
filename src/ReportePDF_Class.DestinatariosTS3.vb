' Builds shipment packing-list data split by the text in each output document's observacion
' column, which serves as the recipient key. All four functions run the same grouped query over
' packing labels joined to picking records, output documents, warehouse, company, destination,
' zone, product and detail lines, filtered by shipment ID. They differ only in the outer step:
' counting recipients, listing recipient keys, fetching one recipient's rows, or counting that
' recipient's documents. No state is shared; each call opens its own DBNew_Class. The keys
' returned by SeleccionaDestinatarios_TS3 are the values the destino parameter of the
' per-recipient functions filters on.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Drawing.Printing

Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class

#Region "Reporte de Destinatarios"

    ''' <summary>
    ''' Cuenta el numero de destinatarios dentro de un embarque
    ''' </summary>
    ''' <param name="IDEmbarque">ID del Embarque</param>
    ''' <returns>Numero de Destinatarios</returns>
    ''' <remarks></remarks>
    Public Function CuentaDestinatarios_TS3(ByVal IDEmbarque As String) As Integer
        ' A new DBNew_Class is created on each call, so nothing carries over between this and the
        ' other functions.
        Dim DBConexion As New DBNew_Class
        Dim Consulta As String = Nothing
        ' The outer query counts distinct observacion values over the grouped rows.
        ' COUNT(DISTINCT) ignores NULL, so documents with no observacion add nothing, and a
        ' shipment with no matching rows gives 0.
        Consulta = " select count (distinct(observacion)) from ("
        ' The outer count reads only Observacion, yet the inner select keeps the full column list
        ' of the packing-list query. Because of this, the recipients counted come from the same
        ' joins and filter as the rows later fetched per recipient.
        Consulta &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        Consulta &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        Consulta &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        Consulta &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        Consulta &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        Consulta &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        Consulta &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        Consulta &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        Consulta &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        ' DestinoLada and DestinoFax are not wrapped in ISNULL, so they come back NULL when the
        ' document has no DestinatarioEmpaque row, while the other destination fields fall back to
        ' ''.
        Consulta &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        ' CantidadSurtida adds up every picking row in the group, while CantidadSurtida2 is the
        ' detail line's own quantity, which is grouped on. For example, two picking rows of 3 and
        ' 2 for the same label and detail line give CantidadSurtida 5, next to whatever single
        ' value the detail line holds.
        Consulta &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        ' Correlated subquery: it takes the latest FechaHora among the document's
        ' histTransConjunto rows of transaction type 7 and formats it with CONVERT style 105
        ' (dd-mm-yyyy). It yields NULL when there is no such row.
        Consulta &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        Consulta &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        ' Current and historical picking records are merged so that shipments already moved to
        ' history are still found. UNION drops rows that are identical in both tables, and select
        ' * requires the two tables to have matching column layouts.
        Consulta &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        ' The picking row must match the document on warehouse, company and document ID all
        ' together.
        Consulta &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        Consulta &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        ' These are inner joins, so a picking row is dropped entirely if its document has no
        ' configuracionsurtido, warehouse, company, destino or zona row.
        Consulta &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        Consulta &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        ' DestinatarioEmpaque is matched by document and company through a left join. If it is
        ' missing, the row survives with empty destination fields. If several rows match one
        ' document, each one forms its own group.
        Consulta &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        Consulta &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' Single quotes in the shipment ID are doubled, so a value like A'1 becomes 'A''1' and the
        ' literal stays closed. The 1=1 lets every condition be written with a leading "and".
        Consulta &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' "
        ' Every non-aggregated column of the select must appear here. The ISNULL expressions are
        ' repeated exactly as selected, so the result is one row per label, product, document,
        ' detail line and recipient combination.
        Consulta &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        Consulta &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        Consulta &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        Consulta &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        Consulta &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        ' rs.etiquetamaestra equals ee.etiquetaempaque through the join, so grouping on it does
        ' not split groups any further.
        Consulta &= "        rs.etiquetamaestra, ds.observacion"
        Consulta &= " ) x"

        ' ObtienePrimerDato returns the single count cell, and CInt turns it into the Integer
        ' result.
        Return CInt(DBConexion.ObtienePrimerDato(Consulta))
    End Function

    ''' <summary>
    ''' Obtiene los destinatarios del Embarque
    ''' </summary>
    ''' <param name="IDEmbarque">ID del Embarque</param>
    ''' <returns>DataSet de Datos</returns>
    ''' <remarks></remarks>
    Public Function SeleccionaDestinatarios_TS3(ByVal IDEmbarque As String) As DataSet
        Dim DBConexion As New DBNew_Class
        Dim Consulta As String = Nothing

        ' The distinct observacion text is returned under the column name iddestino. It does not
        ' hold ds.iddestino. Unlike the count, DISTINCT keeps NULL as one row, so this list can be
        ' one row longer than CuentaDestinatarios_TS3 returns for the same shipment.
        Consulta = " select distinct(observacion) as iddestino from ("
        Consulta &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        Consulta &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        Consulta &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        Consulta &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        Consulta &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        Consulta &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        Consulta &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        Consulta &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        Consulta &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        Consulta &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        Consulta &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        Consulta &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        Consulta &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        Consulta &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        Consulta &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        Consulta &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        Consulta &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        Consulta &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        Consulta &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        Consulta &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' Only the shipment filter applies here, so every recipient key in the shipment is listed.
        Consulta &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' "
        Consulta &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        Consulta &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        Consulta &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        Consulta &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        Consulta &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        Consulta &= "        rs.etiquetamaestra, ds.observacion"
        Consulta &= " ) x"

        ' ObtienConsulta returns the DataSet, with one row per distinct recipient key.
        Return DBConexion.ObtienConsulta(Consulta)
    End Function

#Region "Datos de la Lista de Empaque con Diferentes Destinatarios inf. embarque"

    ''' <summary>
    ''' Obtiene los datos del Embarque
    ''' </summary>
    ''' <param name="Variable">Variable a usar para la busqueda (IDEmbarque)</param>
    ''' <param name="destino">destino</param>
    ''' <returns>DataSet de Datos</returns>
    ''' <remarks></remarks>
    Private Function ObtieneDatosListaEmpaqueDifDestinatarios_TS3(ByRef Variable As String, ByRef destino As String) As DataSet
        Dim DBConexion As New DBNew_Class
        Dim Consulta As String = Nothing

        ' The leading line break is only whitespace to SQL and does not change the query.
        Consulta = vbCrLf
        Consulta &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        Consulta &= "ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',  "
        Consulta &= " ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',"
        Consulta &= " c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',"
        Consulta &= " c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais',"
        Consulta &= " c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',  "
        Consulta &= " b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   b.callenumero 'BodegaCalleNumero',"
        Consulta &= " b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',"
        Consulta &= " b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',"
        ' Here DestinoNombre comes from the destino table (d.nombre), whereas the counting and
        ' listing queries take it from DestinatarioEmpaque. The street and other address fields
        ' still come from DestinatarioEmpaque.
        Consulta &= " b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', ds.iddestino,  ISNULL(d.nombre,'') 'DestinoNombre',ISNULL(de.callenumero,'') 'DestinoCallenumero',"
        Consulta &= " ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo',"
        Consulta &= " ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',  "
        Consulta &= " P.EAN13, ISNULL(P.Especie,'') 'Autor',ISNULL(P.Variedad,'') 'Titulo', isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida',dds.CantidadSurtida 'CantidadSurtida2',"
        Consulta &= " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora',"
        Consulta &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   from etiquetaempaque ee  "
        Consulta &= " inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra  "
        Consulta &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida  "
        Consulta &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida"
        Consulta &= " inner join bodega b on b.idbodega = ds.idbodega   inner join compania c on c.idcompania = ds.idcompania  "
        Consulta &= " inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona  "
        Consulta &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor  "
        Consulta &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania "
        Consulta &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida"
        ' Both shipment and recipient values have their quotes doubled. Because observacion is
        ' compared with =, documents whose observacion is NULL never match, so their rows are
        ' never returned by this function.
        Consulta &= " where 1=1  and RS.IDEmbarque = '" & Replace(Variable, "'", "''") & "' and ds.observacion='" & Replace(destino, "'", "''") & "'"
        ' This grouping matches the other queries except that d.nombre replaces de.nombre, keeping
        ' the group list in line with the DestinoNombre source used above.
        Consulta &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,z.nombre ,z.nmonico ,  "
        Consulta &= " ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre,"
        Consulta &= " c.nmonico,   c.callenumero,c.coloniapoblacion ,"
        Consulta &= " c.delegacionmunicipio,c.estadofederativo,  c.pais ,"
        Consulta &= " c.codigopostal,c.lada,c.telefono1,c.fax,  "
        Consulta &= "  b.razonsocial,b.nombre,b.nmonico,   b.callenumero,"
        Consulta &= " b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,"
        Consulta &= " b.estadofederativo,  b.pais,b.codigopostal ,b.lada ,"
        Consulta &= " b.telefono1,b.fax, ds.iddestino,  d.nombre,de.callenumero,"
        Consulta &= " de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo,"
        Consulta &= " de.pais,  de.codigopostal,de.lada,de.telefono1,de.fax,  "
        Consulta &= " ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,rs.etiquetamaestra,ds.observacion "
        ' Rows are sorted by label, then by Autor, then by container type, so all rows for one
        ' label come out together and in a stable order for printing.
        Consulta &= " order by ee.etiquetaempaque,ISNULL(P.Especie,''),isnull(rs.idtipocontenedor,1) asc"

        ' The result is returned by assigning to the function name. The connection reference is
        ' dropped afterwards.
        ObtieneDatosListaEmpaqueDifDestinatarios_TS3 = DBConexion.ObtienConsulta(Consulta)
        DBConexion = Nothing
    End Function

    ''' <summary>
    ''' Cuenta el numero de DocumentosSalidas dentro de un embarque con varios destinatarios
    ''' </summary>
    ''' <param name="IDEmbarque">ID del Embarque</param>
    ''' <returns>Numero de Contador de Documentos de Salida</returns>
    ''' <remarks></remarks>
    Public Function ValidaDocumentosSalidaDifDestinatarios_TS3(ByVal IDEmbarque As String, ByRef destino As String) As Integer
        ' Each call uses a fresh connection object, like the other functions.
        Dim DBConexion As New DBNew_Class
        Dim Consulta As String = Nothing
        ' The outer query counts distinct output documents among the grouped rows of one shipment
        ' and one recipient key. The result is 0 when nothing matches.
        Consulta = " select count (distinct(iddocumentosalida)) from ("
        Consulta &= " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        Consulta &= " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        Consulta &= " c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        Consulta &= "   c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        Consulta &= "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        Consulta &= "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        Consulta &= "    b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        Consulta &= " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        Consulta &= " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        Consulta &= "      de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        Consulta &= " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        Consulta &= "(select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        Consulta &= " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        Consulta &= " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        Consulta &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        Consulta &= " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        Consulta &= " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        Consulta &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        Consulta &= " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        Consulta &= " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' This is the same pair of filters as the per-recipient list query, so the count covers
        ' the documents that appear in that function's rows for the same shipment and destino. A
        ' NULL observacion never matches.
        Consulta &= " where 1=1  and RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "' and ds.observacion='" & Replace(destino, "'", "''") & "'"
        Consulta &= " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        Consulta &= " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        Consulta &= " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        Consulta &= " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        Consulta &= " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        Consulta &= "        rs.etiquetamaestra, ds.observacion"
        Consulta &= " ) x"

        ' CInt converts the single count cell returned by ObtienePrimerDato.
        Return CInt(DBConexion.ObtienePrimerDato(Consulta))
    End Function

#End Region

#End Region

End Class
