' Reads and writes rows of the ConfiguracionSecuencia table. Each row is keyed by IDBodega,
' IDCompania and IDTipoSecuencia together, and also holds year, month and day texts plus two
' mnemonic texts. Each public method calls a private one, which builds a SQL string from the
' current property values, gets a data object from TipoDB("strConnSQL"), and runs the string
' through that object's EjecutaDB or SeleccionaDB. Afterwards it copies the object's Err and
' ErrorStr into _Err and _ErrorStr. The reads join Bodega, Compania and TipoSecuencia to add their
' names, and SeleccionaProceso loads one joined row back into the properties. Assigning Comando
' switches every later call to the overloads that also receive Comando.
Imports System.Data.OleDb
Imports System.Text
Imports System.Data.SqlClient

''' <summary>
''' The sort settings CampoOrdena and TipoOrdena, the search settings CampoBusca and ValorBusca, and
''' the error state _Err and _ErrorStr are used here but declared outside this class. Set the sort
''' or search values before calling a select, and read the error values after any call.
''' </summary>
Public Class ConfiguracionSecuencia_Class
    Inherits EntidadGenerica_Class
#Region "Declaracion de Variables"
    'Campos de la tabla
    Private _Comando As Object
    ''' <summary>
    ''' Starts as False and becomes True once Comando is assigned. Nothing in this class sets it
    ''' back, so every later insert, update, delete, select and count on the same instance passes
    ''' Comando along.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' First of the three key parts. Deletes, updates, key lookups and key counts all filter on
    ''' IDBodega, IDCompania and IDTipoSecuencia together.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoSecuencia As Integer
    ''' <summary>
    ''' Year, month and day are kept as text and always written as quoted literals, never as numbers
    ''' or dates.
    ''' </summary>
    Private _Anio As String
    Private _Mes As String
    Private _Dia As String
    ''' <summary>
    ''' The mnemonics are stored as given, with no length or format check in this class.
    ''' </summary>
    Private _NmonicoBodega As String
    Private _NmonicoCompania As String

    'Campos adicionales
    Private _NombreBodega As String
    ''' <summary>
    ''' The three name fields are filled only by SeleccionaProceso from the joined rows. Setting the
    ''' ID properties does not refresh them.
    ''' </summary>
    Private _NombreCompania As String
    Private _NombreTipoSecuencia As String
    'Tipo de Busqueda
    Private Enum TipoBusqueda As Integer
        ''' <summary>
        ''' Ordinals run from 0 for IDBodega to 8 for NmonicoCompania. _ComboSeleccion turns one of
        ''' these numbers into the CampoBusca text that _SeleccionaBusca matches.
        ''' </summary>
        IDBodega
        Bodega
        IDTipoSecuencia
        TipoSecuencia
        Anio
        Mes
        Dia
        NmonicoBodega
        NmonicoCompania
    End Enum
    'Tipo de Cuenta
    Public Enum OpcionCuenta As Integer
        ''' <summary>
        ''' The only counting option. _CreaCuentaCondicion returns Nothing for any other value.
        ''' </summary>
        CuentaPorLlave
    End Enum
#End Region
#Region "Propiedades"
    ''' <summary>
    '''  Indica la Transaccion que se utiliza para guardar en la Base de Datos
    ''' </summary>
    ''' <value>Transaccion</value>
    ''' <returns>Transaccion</returns>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment marks the instance as transactional, including an assignment of
            ' Nothing.
            _EsTransaccion = True
        End Set
    End Property
    ''' <summary>
    '''  Llave Primaria: Indica el Identificador de la Bodega
    ''' </summary>
    ''' <value>Long</value>
    ''' <returns>Long</returns>
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    ''' <summary>
    '''  Llave Primaria: Indica el Identificador de la Compania
    ''' </summary>
    ''' <value>Long</value>
    ''' <returns>Long</returns>
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    ''' <summary>
    '''  Llave Primaria: Indica el Identificador del Tipo de Secuencia
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property IDTipoSecuencia() As Integer
        Get
            Return _IDTipoSecuencia
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSecuencia = Value
        End Set
    End Property
    ''' <summary>
    '''  Indica el Valor del Año
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Anio() As String
        Get
            Return _Anio
        End Get
        Set(ByVal Value As String)
            _Anio = Value
        End Set
    End Property
    ''' <summary>
    '''  Indica el Valor del Mes
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal Value As String)
            _Mes = Value
        End Set
    End Property
    ''' <summary>
    '''  Indica el Valor del Dia
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property Dia() As String
        Get
            Return _Dia
        End Get
        Set(ByVal Value As String)
            _Dia = Value
        End Set
    End Property
    ''' <summary>
    '''  Indica el Nmonico que identifica la Bodega
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property NmonicoBodega() As String
        Get
            Return _NmonicoBodega
        End Get
        Set(ByVal Value As String)
            _NmonicoBodega = Value
        End Set
    End Property
    ''' <summary>
    '''  Indica el Nmonico que Identifica la Compania
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property NmonicoCompania() As String
        Get
            Return _NmonicoCompania
        End Get
        Set(ByVal Value As String)
            _NmonicoCompania = Value
        End Set
    End Property
    ''' <summary>
    '''  Indica el Nombre de la Bodega
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    ''' <summary>
    '''  Indica el Nombre de la Compania
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    ''' <summary>
    '''  Indica el Nombre del Tipo de Secuencia
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public ReadOnly Property NombreTipoSecuencia() As String
        Get
            Return _NombreTipoSecuencia
        End Get
    End Property
#End Region

    ''' <summary>
    '''  Duplica las comillas simples de un valor de texto para la consulta
    ''' </summary>
    Private Function _Texto(ByVal Valor As String) As String
        ' Doubling single quotes keeps a value inside its SQL string literal: O'Neil becomes
        ' O''Neil. The result is only meant to be placed between quotes.
        Return Replace(Valor, "'", "''")
    End Function
    ''' <summary>
    '''  Indica si el campo y el tipo de ordenamiento son validos
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' The direction is trimmed and upper-cased only for this check. So " desc " passes, but
        ' the untrimmed text is what the ORDER BY appends later.
        Dim strTipo As String = UCase(Trim(TipoOrdena))
        ' The field may contain only letters, digits, underscores, dots and square brackets.
        ' "CS.Anio" and "[NombreBodega]" pass, but a list such as "CS.Anio,CS.Mes" or any text
        ' with a space fails, and the selects then fall back to their default key order.
        Return System.Text.RegularExpressions.Regex.IsMatch(CampoOrdena, "^[\w\.\[\]]+$") AndAlso (strTipo = "ASC" OrElse strTipo = "DESC")
    End Function
    ''' <summary>
    '''  Inserta Registros en la tabla
    ''' </summary>
    Private Sub _Agrega()
        'Variables de trabajo
        Dim objData As Object
        Dim strSQL As String
        'Iniciar variables
        objData = TipoDB("strConnSQL")
        ' Key values go in as bare numbers and the five text columns as quoted literals passed
        ' through _Texto. With IDBodega 3, IDCompania 1, IDTipoSecuencia 2 and Anio "24", the
        ' values part begins VALUES (3,1,2,'24',.
        strSQL = "INSERT INTO ConfiguracionSecuencia (IDBodega,IDCompania,IDTipoSecuencia,"
        strSQL &= " Anio,Mes,Dia,NmonicoBodega,NmonicoCompania)"
        strSQL &= " VALUES ("
        strSQL &= IDBodega.ToString() & ","
        strSQL &= IDCompania.ToString() & ","
        strSQL &= IDTipoSecuencia.ToString() & ",'"
        strSQL &= _Texto(Anio) & "','"
        strSQL &= _Texto(Mes) & "','"
        strSQL &= _Texto(Dia) & "','"
        strSQL &= _Texto(NmonicoBodega) & "','"
        strSQL &= _Texto(NmonicoCompania) & "')"
        'Consulta
        If _EsTransaccion Then
            Call objData.EjecutaDB(strSQL, Comando)
        Else
            Call objData.EjecutaDB(strSQL)
        End If
        ' The outcome is copied after every call. A successful statement therefore clears an error
        ' left on this instance by an earlier operation.
        _Err = objData.Err
        _ErrorStr = objData.ErrorStr
    End Sub
    ''' <summary>
    '''  Elimina Registros de la tabla
    ''' </summary>
    Private Sub _Elimina()
        'Variables de trabajo
        Dim objData As Object
        Dim strSQL As String
        'Iniciar variables
        objData = TipoDB("strConnSQL")
        ' Removes the rows matching all three key parts. The non-key properties play no part in
        ' choosing them.
        strSQL = "DELETE FROM ConfiguracionSecuencia"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString()
        strSQL &= " AND IDCompania = " & IDCompania.ToString()
        strSQL &= " AND IDTipoSecuencia = " & IDTipoSecuencia.ToString()
        'Consulta
        If _EsTransaccion Then
            Call objData.EjecutaDB(strSQL, Comando)
        Else
            Call objData.EjecutaDB(strSQL)
        End If
        _Err = objData.Err
        _ErrorStr = objData.ErrorStr
    End Sub
    ''' <summary>
    '''  Modifica Registros en la tabla
    ''' </summary>
    Private Sub _Modifica()
        'Variables de trabajo
        Dim objData As Object
        Dim strSQL As String
        'Iniciar variables
        objData = TipoDB("strConnSQL")
        ' Only the five non-key columns are rewritten. The key properties choose the row, so
        ' changing IDBodega, IDCompania or IDTipoSecuencia before calling this updates a different
        ' row instead of changing this row's key.
        strSQL = "UPDATE ConfiguracionSecuencia SET "
        strSQL &= " Anio = '" & _Texto(Anio) & "',"
        strSQL &= " Mes = '" & _Texto(Mes) & "',"
        ' A Dia of Nothing is stored as an empty value, as in Agrega.
        strSQL &= " Dia = '" & _Texto(Dia) & "',"
        strSQL &= " NmonicoBodega = '" & _Texto(NmonicoBodega) & "',"
        strSQL &= " NmonicoCompania = '" & _Texto(NmonicoCompania) & "'"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString()
        strSQL &= " AND IDCompania = " & IDCompania.ToString()
        strSQL &= " AND IDTipoSecuencia = " & IDTipoSecuencia.ToString()
        'Consulta
        If _EsTransaccion Then
            Call objData.EjecutaDB(strSQL, Comando)
        Else
            Call objData.EjecutaDB(strSQL)
        End If
        _Err = objData.Err
        _ErrorStr = objData.ErrorStr
    End Sub
    ''' <summary>
    '''  Obtiene Registros de la tabla
    ''' </summary>
    Private Function _Selecciona() As DataSet
        'Variables de trabajo
        Dim objData As Object
        Dim strSQL As String
        Dim objDatos As DataSet
        'Iniciar variables
        objData = TipoDB("strConnSQL")
        ' The inner joins drop any configuration row whose bodega, company or sequence type has no
        ' matching row in its own table. Such rows appear in none of the selects.
        strSQL = "SELECT CS.IDBodega, B.Nombre AS NombreBodega, CS.IDTipoSecuencia, TS.Nombre AS NombreTipoSecuencia, CS.IDCompania, C.Nombre AS NombreCompania, CS.Anio, "
        strSQL &= " CS.Mes, CS.Dia, CS.NmonicoBodega, CS.NmonicoCompania"
        strSQL &= " FROM ConfiguracionSecuencia AS CS INNER JOIN"
        strSQL &= " Bodega AS B ON CS.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON CS.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoSecuencia AS TS ON CS.IDTipoSecuencia = TS.IDTipoSecuencia"
        ' In Visual Basic, comparing a string with Nothing also matches the empty string. So a
        ' missing or empty field or direction, or one rejected by _OrdenValido, gives the default
        ' order by the three key columns.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL &= " ORDER BY CS.IDBodega,CS.IDCompania,CS.IDTipoSecuencia"
        Else
            ' The caller's field is appended as given, so it must be a column the query can
            ' resolve. For example, "CS.Anio" with "DESC" sorts by year, newest text first.
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        'Consulta
        If _EsTransaccion Then
            objDatos = objData.SeleccionaDB(strSQL, "ConfiguracionSecuencia", Comando)
        Else
            objDatos = objData.SeleccionaDB(strSQL, "ConfiguracionSecuencia")
        End If
        _Err = objData.Err
        _ErrorStr = objData.ErrorStr
        Return objDatos
    End Function
    ''' <summary>
    '''  Obtiene un Registro de la Tabla
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        'Variables de trabajo
        Dim objData As Object
        Dim strSQL As String
        Dim objDatos As DataSet
        'Iniciar variables
        objData = TipoDB("strConnSQL")
        strSQL = "SELECT CS.IDBodega, B.Nombre AS NombreBodega, CS.IDTipoSecuencia, TS.Nombre AS NombreTipoSecuencia, CS.IDCompania, C.Nombre AS NombreCompania, CS.Anio, "
        strSQL &= " CS.Mes, CS.Dia, CS.NmonicoBodega, CS.NmonicoCompania"
        strSQL &= " FROM ConfiguracionSecuencia AS CS INNER JOIN"
        strSQL &= " Bodega AS B ON CS.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON CS.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoSecuencia AS TS ON CS.IDTipoSecuencia = TS.IDTipoSecuencia"
        ' Uses the same select list and joins as _Selecciona, limited to the current key and with
        ' no ORDER BY.
        strSQL &= " WHERE CS.IDBodega = " & IDBodega.ToString()
        strSQL &= " AND CS.IDCompania = " & IDCompania.ToString()
        strSQL &= " AND CS.IDTipoSecuencia = " & IDTipoSecuencia.ToString()
        'Consulta
        If _EsTransaccion Then
            objDatos = objData.SeleccionaDB(strSQL, "ConfiguracionSecuencia", Comando)
        Else
            objDatos = objData.SeleccionaDB(strSQL, "ConfiguracionSecuencia")
        End If
        _Err = objData.Err
        _ErrorStr = objData.ErrorStr
        Return objDatos
    End Function
    ''' <summary>
    '''  Obtiene Registros de la tabla con Condición
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        'Variables de trabajo
        Dim objData As Object
        Dim strSQL As String
        Dim datRetorno As DataSet
        'Iniciar variables
        objData = TipoDB("strConnSQL")
        strSQL = "SELECT CS.IDBodega, B.Nombre AS NombreBodega, CS.IDTipoSecuencia, TS.Nombre AS NombreTipoSecuencia, CS.IDCompania, C.Nombre AS NombreCompania, CS.Anio, "
        strSQL &= " CS.Mes, CS.Dia, CS.NmonicoBodega, CS.NmonicoCompania"
        strSQL &= " FROM ConfiguracionSecuencia AS CS INNER JOIN"
        strSQL &= " Bodega AS B ON CS.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON CS.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoSecuencia AS TS ON CS.IDTipoSecuencia = TS.IDTipoSecuencia"
        ' The always-true condition lets every search branch begin with AND. When CampoBusca
        ' matches none of the cases, no filter is added and every joined row is returned.
        strSQL &= " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads only the leading number of ValorBusca. "12abc" filters on 12, and text
                ' with no leading digits filters on 0.
                strSQL &= " AND CS.IDBodega = " & Val(ValorBusca)
            Case "Bodega"
                ' Name and text searches are prefix matches: ValorBusca "Cen" becomes LIKE 'Cen%'.
                ' A % or _ inside the value still acts as a LIKE wildcard.
                strSQL &= " AND B.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDCompania"
                strSQL &= " AND CS.IDCompania = " & Val(ValorBusca)
            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "IDTipoSecuencia"
                strSQL &= " AND CS.IDTipoSecuencia = " & Val(ValorBusca)
            Case "TipoSecuencia"
                strSQL &= " AND TS.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "Anio"
                strSQL &= " AND CS.Anio LIKE '" & _Texto(ValorBusca) & "%'"
            Case "Mes"
                strSQL &= " AND CS.Mes LIKE '" & _Texto(ValorBusca) & "%'"
            Case "Dia"
                strSQL &= " AND CS.Dia LIKE '" & _Texto(ValorBusca) & "%'"
            Case "NmonicoBodega"
                strSQL &= " AND CS.NmonicoBodega LIKE '" & _Texto(ValorBusca) & "%'"
            Case "NmonicoCompania"
                strSQL &= " AND CS.NmonicoCompania LIKE '" & _Texto(ValorBusca) & "%'"
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL &= " ORDER BY CS.IDBodega,CS.IDCompania,CS.IDTipoSecuencia"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        'Consulta
        If _EsTransaccion Then
            datRetorno = objData.SeleccionaDB(strSQL, "ConfiguracionSecuencia", Comando)
        Else
            datRetorno = objData.SeleccionaDB(strSQL, "ConfiguracionSecuencia")
        End If
        _Err = objData.Err
        _ErrorStr = objData.ErrorStr
        Return datRetorno
    End Function
    Private Sub _SeleccionaProceso()
        'Variables de trabajo
        Dim objDatos As DataSet
        Dim datRegistro As DataTable
        'Iniciar Variables
        objDatos = _SeleccionaLlave()
        If Not _Err Then
            datRegistro = objDatos.Tables(0)
            If datRegistro.Rows.Count > 0 Then
                ' Copies the first row back through the properties, key columns included. It also
                ' fills the three name fields, which have no setter.
                IDBodega = datRegistro.Rows(0)("IDBodega")
                _NombreBodega = datRegistro.Rows(0)("NombreBodega")
                IDCompania = datRegistro.Rows(0)("IDCompania")
                _NombreCompania = datRegistro.Rows(0)("NombreCompania")
                IDTipoSecuencia = datRegistro.Rows(0)("IDTipoSecuencia")
                _NombreTipoSecuencia = datRegistro.Rows(0)("NombreTipoSecuencia")
                Anio = datRegistro.Rows(0)("Anio")
                Mes = datRegistro.Rows(0)("Mes")
                Dia = datRegistro.Rows(0)("Dia")
                NmonicoBodega = datRegistro.Rows(0)("NmonicoBodega")
                NmonicoCompania = datRegistro.Rows(0)("NmonicoCompania")
            Else
                ' An empty result is reported as an error whose message ends with the three key
                ' values, such as "3,1,2". The properties keep whatever values they had before.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionSecuencia para el IDBodega,IDCompania,IDTipoSecuencia "
                _ErrorStr &= IDBodega.ToString & "," & IDCompania.ToString & "," & IDTipoSecuencia.ToString
            End If
        End If
        ' The DataSet and its table are released whether or not a row was found.
        If Not objDatos Is Nothing Then
            objDatos.Dispose()
            objDatos = Nothing
        End If
        If Not datRegistro Is Nothing Then
            datRegistro.Dispose()
            datRegistro = Nothing
        End If
    End Sub
    Private Function _SeleccionaBuscaGeneral() As DataSet
        'Variables de trabajo
        Dim objData As Object
        Dim strSQL As String
        Dim datRetorno As DataSet
        'Iniciar variables
        objData = TipoDB("strConnSQL")
        strSQL = "SELECT CS.IDBodega, B.Nombre AS NombreBodega, CS.IDTipoSecuencia, TS.Nombre AS NombreTipoSecuencia, CS.IDCompania, C.Nombre AS NombreCompania, CS.Anio, "
        strSQL &= " CS.Mes, CS.Dia, CS.NmonicoBodega, CS.NmonicoCompania"
        strSQL &= " FROM ConfiguracionSecuencia AS CS INNER JOIN"
        strSQL &= " Bodega AS B ON CS.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON CS.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoSecuencia AS TS ON CS.IDTipoSecuencia = TS.IDTipoSecuencia"
        strSQL &= " WHERE 1 = 1"
        ' A zero IDBodega adds no filter, so every joined row is returned. Any other value limits
        ' the result to that bodega. IDCompania and IDTipoSecuencia are not used here.
        If Not IDBodega = 0 Then strSQL &= " AND CS.IDBodega = " & IDBodega.ToString
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL &= " ORDER BY CS.IDBodega,CS.IDCompania,CS.IDTipoSecuencia"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        'Consulta
        If _EsTransaccion Then
            datRetorno = objData.SeleccionaDB(strSQL, "ConfiguracionSecuencia", Comando)
        Else
            datRetorno = objData.SeleccionaDB(strSQL, "ConfiguracionSecuencia")
        End If
        _Err = objData.Err
        _ErrorStr = objData.ErrorStr
        Return datRetorno
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        ' Numbers outside 0 to 8 return Nothing. No case in _SeleccionaBusca matches Nothing, so a
        ' search using that result returns every row.
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Return "IDBodega"
            Case TipoBusqueda.Bodega
                Return "Bodega"
            Case TipoBusqueda.IDTipoSecuencia
                Return "IDTipoSecuencia"
            Case TipoBusqueda.TipoSecuencia
                Return "TipoSecuencia"
            Case TipoBusqueda.Anio
                Return "Anio"
            Case TipoBusqueda.Mes
                Return "Mes"
            Case TipoBusqueda.Dia
                Return "Dia"
            Case TipoBusqueda.NmonicoBodega
                Return "NmonicoBodega"
            Case TipoBusqueda.NmonicoCompania
                Return "NmonicoCompania"
        End Select
        Return Nothing
    End Function
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim strSeleccion As String
        ' The count reads the base table without joins. It therefore also sees rows that the
        ' joined selects leave out.
        strSeleccion = "SELECT Count(*) AS nRegistros"
        strSeleccion &= " FROM ConfiguracionSecuencia"
        strSeleccion &= " WHERE IDBodega = " & IDBodega.ToString
        strSeleccion &= " AND IDCompania = " & IDCompania.ToString
        strSeleccion &= " AND IDTipoSecuencia = " & IDTipoSecuencia.ToString
        Return strSeleccion
    End Function
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta
            Case ConfiguracionSecuencia_Class.OpcionCuenta.CuentaPorLlave : Return _CreaCadenaCuentaPorLlave()
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns how many rows match the chosen option: 1 when a row with the current key exists, and
    ''' 0 when none does or the query reports an error.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        'Variables de trabajo
        Dim nRegistros As Integer = 0
        Dim objData As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        Dim strSeleccion As String = _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        Dim objDatos As DataSet
        Dim datRegistro As DataTable
        If _EsTransaccion Then
            objDatos = objData.SeleccionaDB(strSeleccion, "ConfiguracionSecuencia", Me.Comando)
        Else
            objDatos = objData.SeleccionaDB(strSeleccion, "ConfiguracionSecuencia")
        End If
        ' The error values are copied on both branches. The table is only read when the query
        ' succeeded.
        If Not objData.err Then
            _Err = objData.Err
            _ErrorStr = objData.ErrorStr
            datRegistro = objDatos.Tables(0)
            If datRegistro.Rows.Count > 0 Then
                ' A null count becomes Nothing, which converts to 0 when stored in the Integer
                ' variable.
                nRegistros = IIf(datRegistro.Rows(0).IsNull("nRegistros"), Nothing, datRegistro.Rows(0)("nRegistros"))
            End If
        Else
            _Err = objData.Err
            _ErrorStr = objData.ErrorStr
        End If
        If Not objDatos Is Nothing Then
            objDatos.Dispose()
            objDatos = Nothing
        End If
        If Not datRegistro Is Nothing Then
            datRegistro.Dispose()
            datRegistro = Nothing
        End If
        ' The Integer count is widened to Double on return.
        Return nRegistros
    End Function

    ''' <summary>
    '''  Inserta Registros en la tabla
    ''' </summary>
    Public Sub Agrega()
        ' The public methods only forward to their private versions. Any change in behaviour
        ' belongs in the private method.
        _Agrega()
    End Sub
    ''' <summary>
    '''  Elimina Registros de la tabla
    ''' </summary>
    Public Sub Elimina()
        _Elimina()
    End Sub
    ''' <summary>
    '''  Modifica Registros en la tabla
    ''' </summary>
    Public Sub Modifica()
        _Modifica()
    End Sub
    ''' <summary>
    '''  Obtiene Registros de la tabla
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    ''' <summary>
    '''  Obtiene un Registro de la Tabla
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    ''' <summary>
    '''  Obtiene Registros de la tabla con Condición
    ''' </summary>
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Combo de Campos
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The field names are listed in the same order as TipoBusqueda. Position n in this list
        ' and ComboSeleccion(n) therefore name the same field.
        Call _ComboBusqueda("IDBodega,Bodega,IDTipoSecuencia,TipoSecuencia,Anio,Mes,Dia,NmonicoBodega,NmonicoCompania", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
