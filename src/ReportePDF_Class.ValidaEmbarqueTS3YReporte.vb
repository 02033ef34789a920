' Adds to the partial report class a query that lists the orders of one shipment sent to a given
' destination note. It also defines an entity class for the Reporte table with insert, delete,
' update and several select operations. Each data method builds its SQL text by concatenation,
' doubling single quotes in string values, and runs it through the late-bound object returned by
' TipoDB("strConnSQL"). Each then copies that object's Err and ErrorStr into the inherited error
' fields, which callers must check afterwards. Callers set the key properties IDReporte, IDBodega
' and IDCompania before calling; SeleccionaProceso then loads the matching row back into the
' properties.
Imports LORSANIX.General_Module
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Web

Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class


    ''' <summary>
    ''' The inner query gathers one row per packing label and order detail of the shipment, filtered
    ''' by shipment id and by ds.observacion equal to destino. The outer query keeps only
    ''' order-level columns. DISTINCT applies to the whole outer select list, not just the
    ''' parenthesised document id. So an order still appears more than once when, for example, its
    ''' details carry different FacturaCliente or Nota1 values.
    ''' </summary>
    Public Function ValidaEmbarqueDifDestinatarios_TS3(ByVal idembarque As String, ByVal destino As String) As DataSet
        Dim db As New DBNew_Class
        Dim strSQL As String
        strSQL = Nothing
        strSQL = "  select distinct(x.iddocumentosalida) OrdenNo,isnull(x.FacturaCliente,'') Factura,isnull(x.ZonaMonico,'') Ruta,isnull(x.DocNota3,'') PedidoNo,isnull(x.FechaHora,'') Fecha,"
        ' Direccion joins the recipient address parts with spaces. Each part is already ISNULL'd
        ' to '' in the inner query, so a missing part leaves an empty gap instead of turning the
        ' whole address into NULL.
        strSQL = strSQL & " isnull(x.ImporteFacturable,'') Importe,isnull(x.ImporteMoneda,'') Moneda,(DestinoCallenumero + ' ' + DestinoColoniaPoblacion + ' ' + DestinoDelegacionMunicipio + ' ' + DestinoEstadoFederativo + ' ' + DestinoPais + ' ' + DestinoCodigoPostal) Direccion from ("
        strSQL = strSQL & " Select rs.idembarque IDEmbarque, ee.EtiquetaEmpaque,ds.iddocumentosalida,ds.idtiposalida,isnull(confs.AgrupaEmpaque,'1') AgrupaEmpaque,ISNULL(ee.peso,'0') Peso,"
        strSQL = strSQL & " ISNULL(ee.cantidadempaque,'1') 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',   ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2',   "
        strSQL = strSQL & "   c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre', c.nmonico 'CompaniaNmonico',   c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion', "
        strSQL = strSQL & "  c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',  c.pais 'Companiagapais', c.codigopostal 'Companiacodigopostal',"
        strSQL = strSQL & "   c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',   b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',ISNULL(b.nmonico,'') 'BodegaNmonico',   "
        strSQL = strSQL & "   b.callenumero 'BodegaCalleNumero', b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio', "
        strSQL = strSQL & "   b.estadofederativo 'BodegaEstadoFederativo',  b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada', b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax', "
        strSQL = strSQL & " ds.iddestino, ISNULL(de.nombre,'') 'DestinoNombre', ISNULL(de.callenumero,'') 'DestinoCallenumero',  ISNULL(de.coloniapoblacion,'') 'DestinoColoniaPoblacion',"
        strSQL = strSQL & " ISNULL(de.delegacionmunicipio,'') 'DestinoDelegacionMunicipio',  ISNULL(de.estadofederativo,'') 'DestinoEstadoFederativo', ISNULL(de.pais,'') 'Destinopais', ISNULL(de.codigopostal,'') 'DestinoCodigoPostal',"
        strSQL = strSQL & "       de.lada 'DestinoLada',ISNULL(de.telefono1,'') 'DestinoTelefono1',de.fax 'DestinoFax',   P.EAN13, ISNULL(P.Especie,'') 'Autor', ISNULL(P.Variedad,'') 'Titulo', "
        strSQL = strSQL & " isnull(rs.idtipocontenedor,1) IDTipoContenedor,ISNULL(tcnt.nombre,'') 'NombreContenedor', sum(rs.CantidadSurtida) 'CantidadSurtida', dds.CantidadSurtida 'CantidadSurtida2', "
        ' FechaHora is the latest transaction of type 7 for the document, formatted with style 105
        ' (dd-mm-yyyy). When there is no such transaction the subquery yields NULL, which the
        ' outer ISNULL turns into ''.
        strSQL = strSQL & " (select  CONVERT(VARCHAR(10), MAX(t.FechaHora), 105) from histTransConjunto t where t.iddocumentosalida = ds.iddocumentosalida and t.idTipoTransaccion=7) 'FechaHora', "
        strSQL = strSQL & " ISNULL(dds.FacturaCliente,'') 'FacturaCliente',ISNULL(dds.Nota1,'') 'ImporteFacturable',ISNULL(dds.Nota2,'') 'ImporteMoneda',ds.observacion Observacion   "
        ' The UNION of current and historical fill records relies on both tables having the same
        ' column layout, because both sides use select *. UNION also drops rows that are exact
        ' duplicates across the two tables.
        strSQL = strSQL & " from etiquetaempaque ee   inner join (select * from registrosurtido union select * from histregistrosurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra   "
        strSQL = strSQL & " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida   "
        strSQL = strSQL & " inner join configuracionsurtido confs on ds.idtiposalida= confs.idtiposalida inner join bodega b on b.idbodega = ds.idbodega   "
        strSQL = strSQL & " inner join compania c on c.idcompania = ds.idcompania   inner join destino d on ds.iddestino = d.iddestino  inner join zona z on d.idzona = z.idzona   "
        strSQL = strSQL & " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto  left join tipocontenedor tcnt on tcnt.idtipocontenedor=rs.idtipocontenedor   "
        ' The recipient table is left-joined, so orders without a recipient row are still listed,
        ' with empty address fields.
        strSQL = strSQL & " left join DestinatarioEmpaque de on ds.iddocumentosalida=de.iddocumentosalida and ds.idcompania=de.idcompania  "
        strSQL = strSQL & " inner join DetalleSalida dds on ds.IDDocumentoSalida = dds.IDDocumentoSalida and dds.IDDetalleSalida=rs.IDDetalleSalida "
        ' Both values go inside string literals with their single quotes doubled. For example,
        ' O'Hara becomes 'O''Hara'.
        strSQL = strSQL & " where 1=1  and RS.IDEmbarque = '" & Replace(idembarque, "'", "''") & "' and ds.observacion='" & Replace(destino, "'", "''") & "'"
        strSQL = strSQL & " group by rs.idembarque, dds.FacturaCliente,dds.Nota1,dds.Nota2,P.EAN13,ee.etiquetaempaque,ds.iddocumentosalida,ds.idtiposalida,confs.AgrupaEmpaque,ee.peso,ee.cantidadempaque ,"
        strSQL = strSQL & " z.nombre ,z.nmonico ,   ds.Nota3 ,c.Nota1 ,c.Nota2 ,   c.razonsocial ,c.nombre, c.nmonico,   c.callenumero,c.coloniapoblacion , c.delegacionmunicipio,c.estadofederativo,  "
        strSQL = strSQL & " c.pais , c.codigopostal,c.lada,c.telefono1,c.fax,    b.razonsocial,b.nombre,b.nmonico,   b.callenumero, b.Contacto,b.coloniapoblacion,b.delegacionmunicipio, b.estadofederativo,  "
        strSQL = strSQL & " b.pais,b.codigopostal ,b.lada , b.telefono1,b.fax, ds.iddestino,  de.nombre,de.callenumero, de.coloniapoblacion,de.delegacionmunicipio,  de.estadofederativo, de.pais,  "
        strSQL = strSQL & " de.codigopostal,de.lada,de.telefono1,de.fax,   ISNULL(P.Especie,''),ISNULL(P.Variedad,''), isnull(rs.idtipocontenedor,1),ISNULL(tcnt.nombre,''),dds.CantidadSurtida ,"
        strSQL = strSQL & "       rs.etiquetamaestra, ds.observacion"
        strSQL = strSQL & " ) x"

        ' The DataSet produced by the shared database helper is returned unchanged to the caller.
        Return db.ObtienConsulta(strSQL)

    End Function

End Class


''' <summary>
''' Entity for one row of the Reporte table, identified by the combination of IDReporte, IDBodega
''' and IDCompania.
''' </summary>
Public Class Reporte_Class
    Inherits EntidadGenerica_Class

    Private _IDReporte As String
    ''' <summary>
    ''' The backing fields are Integer while the IDBodega and IDCompania properties are Long.
    ''' Assigning a value outside the Integer range through the setter raises an OverflowException.
    ''' </summary>
    Private _IDBodega As Integer 'Llave primaria y foranea
    Private _IDCompania As Integer 'Llave primaria y foranea
    Private _IDTipoReporte As Integer
    Private _Nombre As String
    Private _Descripcion As String
    Private _SQL As String

#Region "PROPIEDADES PUBLICAS"

    Public Sub New()
    End Sub

    Public Property IDReporte() As String
        Get
            Return _IDReporte
        End Get
        Set(ByVal Value As String)
            _IDReporte = Value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDTipoReporte() As Integer
        Get
            Return _IDTipoReporte
        End Get
        Set(ByVal Value As Integer)
            _IDTipoReporte = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property

    Public Property SQL() As String
        Get
            Return _SQL
        End Get
        Set(ByVal Value As String)
            _SQL = Value
        End Set
    End Property

#End Region

#Region "METODOS PRIVADOS"
    Private Sub _Agrega()
        ' TipoDB returns Object, so EjecutaDB, Err and ErrorStr are resolved at run time. A
        ' misspelt member would only fail when the line executes.
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim sSql As String
        ' Construyendo la sentencia SQL
        sSql = "INSERT INTO Reporte (IDReporte,IDBodega,IDCompania,IDTipoReporte,"
        sSql = sSql & " Nombre, Descripcion ,SQL) "
        sSql = sSql & " VALUES ('"
        sSql = sSql & Replace(IDReporte, "'", "''") & "',"
        ' Numeric values are written unquoted through ToString. Only the string columns are quoted
        ' and escaped.
        sSql = sSql & IDBodega.ToString & ","
        sSql = sSql & IDCompania.ToString & ","
        sSql = sSql & IDTipoReporte.ToString & ","
        sSql = sSql & "'" & Replace(Nombre, "'", "''") & "',"
        sSql = sSql & "'" & Replace(Descripcion, "'", "''") & "',"
        sSql = sSql & "'" & Replace(SQL, "'", "''") & "' )"
        ' Ejecuta instruccion SQL
        objDB.EjecutaDB(sSql)
        ' Validando que no existan errores
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim sSql As String
        ' Construyendo la sentencia SQL
        sSql = "DELETE FROM Reporte"
        ' Deletes by the full key. If no row matches, nothing is removed, and the outcome is seen
        ' only through the error fields copied below.
        sSql = sSql & " WHERE IDReporte = '" & Replace(IDReporte, "'", "''") & "' and IDBodega = " & IDBodega & " and IDCompania = " & IDCompania

        ' Ejecuta instruccion SQL
        objDB.EjecutaDB(sSql)
        ' Validando que no existan errores
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim sSql As String
        ' Construyendo la sentencia SQL
        sSql = "UPDATE Reporte SET "
        ' IDBodega and IDCompania are written with the same values used in the WHERE clause. In
        ' practice only IDTipoReporte, Nombre, Descripcion and SQL change; moving a report to
        ' another warehouse or company is not possible through this method.
        sSql = sSql & " IDBodega = " & IDBodega.ToString & ","
        sSql = sSql & " IDCompania = " & IDCompania.ToString & ","
        sSql = sSql & " IDTipoReporte = " & IDTipoReporte.ToString & ","
        sSql = sSql & " Nombre = '" & Replace(Nombre, "'", "''") & "',"
        sSql = sSql & " Descripcion = '" & Replace(Descripcion, "'", "''") & "',"
        sSql = sSql & " Sql = '" & Replace(SQL, "'", "''") & "' "

        ' The update is limited to the full key of report, warehouse and company.
        sSql = sSql & " WHERE IDReporte = '" & Replace(IDReporte, "'", "''") & "' and IDBodega = " & IDBodega.ToString & " and IDCompania = " & IDCompania.ToString
        ' Ejecuta instruccion SQL
        objDB.EjecutaDB(sSql)
        ' Validando que no existan errores
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every report of the current warehouse and company in a table named "Reportes",
    ''' sorted by the inherited CampoBusca column.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objDataSet As DataSet
        Dim sSql As String
        ' Construyendo la sentencia SQL
        sSql = "SELECT IDReporte, IDBodega, IDCompania, IDTipoReporte,"
        sSql = sSql & " Nombre , Descripcion ,SQL "
        sSql = sSql & " FROM Reporte"
        sSql = sSql & " WHERE IDBodega = " & IDBodega.ToString
        sSql = sSql & " AND IDCompania = " & IDCompania.ToString
        sSql = sSql & _ClausulaOrden(CampoBusca)
        ' Ejecuta instruccion SQL
        objDataSet = objDB.SeleccionaDB(sSql, "Reportes")
        ' Validando que no existan errores
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDataSet
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from a column name and the inherited TipoOrdena. The direction is
    ''' trimmed and upper-cased, and anything other than ASC or DESC becomes empty, so SQL Server's
    ''' default ascending order applies. The column name is wrapped in brackets with any ] doubled.
    ''' For example, Campo "Nombre" with TipoOrdena " desc " gives " ORDER BY [Nombre] DESC".
    ''' </summary>
    Private Function _ClausulaOrden(ByVal Campo As String) As String
        Dim sentido As String = UCase(Trim(CStr(TipoOrdena)))
        If sentido <> "ASC" AndAlso sentido <> "DESC" Then sentido = ""
        Return " ORDER BY [" & Replace(Trim(Campo), "]", "]]") & "] " & sentido
    End Function

    ''' <summary>
    ''' Lists a company's reports across all its warehouses. Unlike the other selects, it sorts by
    ''' CampoOrdena rather than CampoBusca.
    ''' </summary>
    Private Function _SeleccionaCia() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objDataSet As DataSet
        Dim sSql As String
        ' Construyendo la sentencia SQL
        sSql = "SELECT IDReporte, IDBodega, IDCompania, IDTipoReporte, "
        sSql = sSql & " Nombre , Descripcion ,SQL "
        sSql = sSql & " FROM Reporte "
        sSql = sSql & " WHERE "
        sSql = sSql & " IDCompania = " & IDCompania.ToString
        sSql = sSql & _ClausulaOrden(CampoOrdena)
        ' Ejecuta instruccion SQL
        objDataSet = objDB.SeleccionaDB(sSql, "Reportes")
        ' Validando que no existan errores
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDataSet
    End Function

    ''' <summary>
    ''' Reads the rows matching the full key. _SeleccionaProceso uses this method to fill the
    ''' properties.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objDataSet As DataSet
        Dim sSql As String
        ' Construyendo la sentencia SQL
        sSql = "SELECT IDReporte, IDBodega, IDCompania, IDTipoReporte,"
        sSql = sSql & " Nombre , Descripcion ,SQL "
        sSql = sSql & " FROM Reporte"
        sSql = sSql & " WHERE IDBodega = " & IDBodega.ToString
        sSql = sSql & " AND IDCompania = " & IDCompania.ToString
        sSql = sSql & " AND IDReporte = '" & Replace(IDReporte, "'", "''") & "'"
        sSql = sSql & _ClausulaOrden(CampoBusca)
        ' Ejecuta instruccion SQL
        objDataSet = objDB.SeleccionaDB(sSql, "Reportes")
        ' Validando que no existan errores
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDataSet
    End Function

    ''' <summary>
    ''' Runs the same query as _SeleccionaLlave, but the result table is named "DocumentoIngreso"
    ''' instead of "Reportes". Code that reads the table by name must use that name.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objDataSet As DataSet
        Dim sSql As String
        ' Construyendo la sentencia SQL
        sSql = "SELECT IDReporte, IDBodega, IDCompania, IDTipoReporte,"
        sSql = sSql & " Nombre , Descripcion ,SQL "
        sSql = sSql & " FROM Reporte"
        sSql = sSql & " WHERE IDBodega = " & IDBodega.ToString
        sSql = sSql & " AND IDCompania = " & IDCompania.ToString
        sSql = sSql & " AND IDReporte = '" & Replace(IDReporte, "'", "''") & "'"
        sSql = sSql & _ClausulaOrden(CampoBusca)
        ' Ejecuta instruccion SQL
        objDataSet = objDB.SeleccionaDB(sSql, "DocumentoIngreso")

        ' Validando que no existan errores
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDataSet
    End Function

    ''' <summary>
    ''' Loads the first row returned for the current key into the properties. If the query fails,
    ''' the properties stay as they were and the database error is kept. If it returns no rows, _Err
    ''' is set and _ErrorStr names the IDReporte that was looked up.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        ' Leer informacion en DataSet
        Dim objDataSet As DataSet = _SeleccionaLlave()
        ' Tomando datos del DataSet
        Dim objDataTable As DataTable
        ' Validando que los datos existan
        If _Err = False Then
            objDataTable = objDataSet.Tables(0)
            ' Validando que el SELECT no regrese "cero renglones" > 0 
            If objDataTable.Rows.Count > 0 Then
                IDReporte = CStr(objDataTable.Rows(0).Item("IDReporte"))
                IDBodega = CLng(objDataTable.Rows(0).Item("IDBodega"))
                IDCompania = CLng(objDataTable.Rows(0).Item("IDCompania"))
                IDTipoReporte = CInt(objDataTable.Rows(0).Item("IDTipoReporte"))
                ' CStr on a NULL column value (DBNull) raises an InvalidCastException. A report
                ' stored with NULL Nombre, Descripcion or SQL therefore makes this method throw
                ' instead of setting the error fields.
                Nombre = CStr(objDataTable.Rows(0).Item("Nombre"))
                Descripcion = CStr(objDataTable.Rows(0).Item("Descripcion"))
                ' The column is read as "Sql" although the query selects SQL. DataTable falls back
                ' to a case-insensitive match when no exact name exists.
                SQL = CStr(objDataTable.Rows(0).Item("Sql"))

            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Reporte para el IDReporte " & IDReporte
            End If
        End If
        ' Liberando objetos
        If Not objDataSet Is Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
        ' objDataTable is assigned only when the query succeeded, so this check avoids disposing
        ' Nothing after an error.
        If Not objDataTable Is Nothing Then
            objDataTable.Dispose()
            objDataTable = Nothing
        End If
    End Sub
#End Region

#Region "METODOS PUBLICOS"
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
    End Function
    ''' <summary>
    ''' The public methods below each delegate to their private counterpart. Failures of the
    ''' database call are reported through the inherited _Err and _ErrorStr fields, so callers
    ''' should inspect them after each call.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function SeleccionaCia() As DataSet
        Return _SeleccionaCia()
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' IDReporte, IDBodega and IDCompania must be set before this call, because they form the WHERE
    ''' clause of the lookup.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes the table name "Reporte" and the caller's list control to the inherited
    ''' _ComboBusqueda. The control is passed ByRef, so the helper may replace the caller's
    ''' reference.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("Reporte", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region

End Class
