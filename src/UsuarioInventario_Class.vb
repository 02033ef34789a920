Option Strict Off
Option Explicit On


Imports System.Data.SqlClient

''' <summary>
''' Data entity for the UsuarioInventario table, whose rows link a user to a location inside a
''' warehouse. Every query filters or deletes on the three columns IDBodega, IDUbicacion and
''' IDUsuario together, except the general search and the count.
''' </summary>
Public Class UsuarioInventario_Class
    Inherits EntidadGenerica_Class

    ' Lista de campos - alias que usa este componente
    '   IDUbicacion AS [IDUbicacion]
    '   IDUsuario AS [IDUsuario]
    '   NombreUsuario  AS [NombreUsuario]
    '   IDBodega AS [IDBodega]
    '   NombreBodega  AS [NombreBodega]

    ' Base de Datos
    Private _Comando As Object

    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Assigning any value, even Nothing, switches every later call to run through that command.
    ''' Nothing in this class switches it back, so one instance stays in transaction mode for the
    ''' rest of its life.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Comando = _Comando
        End Get

        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    ' Declara constantes para los nombres de los objetos
    Public Enum TipoModificacion As Integer
        x
    End Enum
    Private Enum TipoBusqueda As Integer
        IDBodega
        IDUbicacion
        NombreBodega
        NombreUsuario
    End Enum

    ' Declara constantes para las opciones de consulta
    Public Enum OpcionConsulta As Integer
        UsuariosEnUbicacion
    End Enum
    ' Declara constantes para las opciones de las cuentas
    Public Enum OpcionCuenta As Integer
        CuentaUsuariosEnUbicacion
    End Enum

    ' Declaración de las variables miembro de la tabla
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDUsuario As String
    Private _NombreBodega As String
    Private _NombreUsuario

    ' Variables para las llaves foráneas
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer

    Public Property IDUbicacion() As Long
        Get
            IDUbicacion = _IDUbicacion
        End Get

        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get

        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get

        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get

    End Property

    Public ReadOnly Property NombreUsuario() As String
        Get
            Return Nothing

        End Get

    End Property

    ' Métodos para las LLAVES FORANEAS
    Public Property IDNave() As Integer
        Get
            IDNave = _IDNave
        End Get

        Set(ByVal Value As Integer)
            _IDNave = Value
        End Set
    End Property

    Public Property IDArea() As Integer
        Get
            IDArea = _IDArea
        End Get

        Set(ByVal Value As Integer)
            _IDArea = Value
        End Set
    End Property

    Public Property IDSector() As Integer
        Get
            IDSector = _IDSector
        End Get

        Set(ByVal Value As Integer)
            _IDSector = Value
        End Set
    End Property

    Public Property IDPasillo() As String
        Get
            IDPasillo = _IDPasillo
        End Get

        Set(ByVal Value As String)
            _IDPasillo = Value
        End Set
    End Property

    Public Property IDLado() As Integer
        Get
            IDLado = _IDLado
        End Get

        Set(ByVal Value As Integer)
            _IDLado = Value
        End Set
    End Property

    ' Métodos utilizados en la tabla
    Private Function _OrdenValido() As Boolean
        ' Verifica que el campo y el tipo de orden correspondan a la tabla
        Dim strTipo As String = Trim(CStr(TipoOrdena))
        ' Sort field and direction are pasted straight into ORDER BY, so only the listed column
        ' names and ASC or DESC get through. Any other text makes the caller fall back to the
        ' default order.
        Dim strCampo As String

        If Not (String.Equals(strTipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strTipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return False
        End If
        ' A comma list is accepted, but the direction is appended only once at the end. For
        ' example "IDBodega,IDUsuario" with "DESC" gives ORDER BY IDBodega,IDUsuario DESC, so only
        ' IDUsuario is descending.
        For Each strCampo In CStr(CampoOrdena).Split(","c)
            Select Case Trim(strCampo).ToUpperInvariant()
                Case "IDBODEGA", "IDUBICACION", "IDUSUARIO"
                Case Else
                    Return False
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' Inserts one assignment from the current IDBodega, IDUbicacion and IDUsuario. Failures are
    ''' not raised here; they come back only through _Err and _ErrorStr, which callers must check.
    ''' </summary>
    Private Sub _Agrega()
        ' Rutina para agregar un elemento
        ' en la tabla

        ' Declara las variables
        Dim objDatos
        Dim strSQL As String

        ' Obtiene el objeto para la conexión a los datos
        objDatos = TipoDB("strConnSQL")

        ' Crea la cadena SQL para agregar el elemento
        strSQL = "INSERT INTO UsuarioInventario(IDBodega, IDUbicacion, IDUsuario)"
        ' Numeric keys go in unquoted. In the user id, single quotes are doubled so the literal
        ' stays closed, so O'Neil is written as 'O''Neil'.
        strSQL = strSQL & " VALUES (" & IDBodega.ToString & "," & IDUbicacion.ToString & ",'" & Replace(IDUsuario, "'", "''") & "')"

        ' Ejecuta la sentencia SQL
        If _EsTransaccion Then
            ' Inside a transaction the shared command is reused, so this statement commits or
            ' rolls back with the rest of that transaction.
            objDatos.EjecutaDB(strSQL, Comando)
        Else
            objDatos.EjecutaDB(strSQL)
        End If

        ' Obtiene el valor de las propiedades de error
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes only the row that matches all three key values exactly. A zero or empty key does not
    ''' widen the match.
    ''' </summary>
    Private Sub _Elimina()
        ' Rutina para eliminar un elemento
        ' en la tabla

        ' Declara las variables
        Dim objDatos
        Dim strSQL As String

        ' Obtiene el objeto para la conexión a los datos
        objDatos = TipoDB("strConnSQL")

        ' Crea la cadena SQL para eliminar el elemento
        strSQL = "DELETE FROM UsuarioInventario"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        strSQL = strSQL & " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"

        ' Ejecuta la sentencia SQL
        If _EsTransaccion Then
            objDatos.EjecutaDB(strSQL, Comando)
        Else
            objDatos.EjecutaDB(strSQL)
        End If

        ' Obtiene el valor de las propiedades de error
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns every row in the table. Only the order depends on CampoOrdena and TipoOrdena.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        ' Selecciona todos los campos de la tabla

        ' Declara las variables
        Dim objDatos
        Dim strSQL As String
        Dim dsDatos As DataSet

        ' Obtiene la cadena exterior
        CadenaOuter()

        ' Obtiene el objeto para la conexión a los datos
        objDatos = TipoDB("strConnSQL")

        ' Crea la cadena SQL para seleccionar los elementos
        strSQL = "SELECT IDBodega,IDUbicacion,IDUsuario "
        strSQL = strSQL & " FROM UsuarioInventario"
        ' When either sort value is empty, the check is skipped. Then, and also when the check
        ' fails, rows come back in key order with no error.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL = strSQL & " ORDER BY IDBodega,IDUbicacion,IDUsuario"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' Ejecuta la sentencia SQL
        If _EsTransaccion Then
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario", Comando)
        Else
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario")
        End If

        ' Obtiene el valor de las propiedades de error
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dsDatos

    End Function

    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As OpcionConsulta) As String
        ' Crea la cadena para las diferentes consultas a la tabla
        Return Nothing
    End Function

    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        ' Rutina para seleccionar varios
        ' registros de la tabla

        ' Declara las variables
        Dim objDatos
        Dim strSQL As String
        Dim dsDatos As DataSet

        ' Obtiene el objeto para la conexión a los datos
        objDatos = TipoDB("strConnSQL")

        ' Crea la cadena SQL para seleccionar los registros
        strSQL += _CreaCadenaConsulta(OpcionConsulta)

        ' Ejecuta la sentencia SQL
        If _EsTransaccion Then
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario", Comando)
        Else
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario")
        End If

        ' Obtiene el valor de las propiedades de error
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dsDatos

    End Function

    ''' <summary>
    ''' Looks up one row by the full key. An empty result is not flagged as an error here;
    ''' _SeleccionaProceso does that.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        ' Rutina para sleccionar un registro
        ' de la tabla en la llave primaria

        ' Declara las variables
        Dim objDatos
        Dim strSQL As String
        Dim dsDatos As DataSet

        ' Obtiene la cadena exterior
        CadenaOuter()

        ' Obtiene el objeto para la conexión a los datos
        objDatos = TipoDB("strConnSQL")

        ' Crea la cadena SQL para seleccionar el registro
        strSQL = "SELECT IDBodega, IDUbicacion, IDUsuario"
        strSQL = strSQL & " FROM UsuarioInventario"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        strSQL = strSQL & " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"

        ' Ejecuta la sentencia SQL
        If _EsTransaccion Then
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario", Comando)
        Else
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario")
        End If

        ' Obtiene el valor de las propiedades de error
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dsDatos

    End Function

    ''' <summary>
    ''' Uses the same exact-key filter as _SeleccionaLlave, so at most the one matching row is
    ''' returned. It adds the sort options.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        ' Rutina para seleccionar multiples registros

        ' Declara las variables
        Dim objDatos
        Dim strSQL As String
        Dim dsDatos As DataSet

        ' Obtiene la cadena exterior
        CadenaOuter()

        ' Obtiene el objeto para la conexión a los datos
        objDatos = TipoDB("strConnSQL")

        ' Crea la cadena SQL para seleccionar los registros
        strSQL = "SELECT IDBodega, IDUbicacion, IDUsuario"
        strSQL = strSQL & " FROM UsuarioInventario"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        strSQL = strSQL & " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL = strSQL & " ORDER BY IDBodega, IDUbicacion, IDUsuario"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' Ejecuta la sentencia SQL
        If _EsTransaccion Then
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario", Comando)
        Else
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario")
        End If

        ' Obtiene el valor de las propiedades de error
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dsDatos

    End Function

    ''' <summary>
    ''' Reloads the properties from the row that matches the current key. When nothing matches, the
    ''' properties keep the values the caller set, and _Err is raised with a message that names
    ''' those keys.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        ' Rutina para seleccionar un registro
        ' de la tabla y pasar los datos a las
        ' propiedades de la clase

        ' Declara las variables
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable

        ' Selecciona el registro
        dsDatos = _SeleccionaLlave()
        ' The table is read only when the query succeeded. On failure dsDatos may hold no table.
        If Not _Err Then
            dtDatos = dsDatos.Tables(0)
            ' Si hay renglones regresados pasa los datos a las propiedades
            If dtDatos.Rows.Count > 0 Then
                ' Asigna los datos a las propiedades de la clase
                IDBodega = dtDatos.Rows(0).Item("IDBodega")
                IDUbicacion = dtDatos.Rows(0).Item("IDUbicacion")
                ' A NULL user id becomes Nothing, not an empty string.
                IDUsuario = IIf(dtDatos.Rows(0).IsNull("IDUsuario") = True, Nothing, dtDatos.Rows(0).Item("IDUsuario"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad UsuarioInventario para el IDBodega " & IDBodega.ToString & " IDUbicacion " & IDUbicacion.ToString & " IDUsuario " & IDUsuario
            End If
        End If

        ' Destruye los objetos creados
        If Not dsDatos Is Nothing Then
            ' The table belongs to the data set, so disposing both in this order only releases
            ' what this routine created.
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Each filter applies only when it has a value. A zero ID or an empty user id drops that
    ''' condition. For example, IDBodega 3 with the rest unset gives WHERE 1=1 AND IDBodega = 3.
    ''' With nothing set it returns the whole table.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        ' Rutina para seleccionar multiples registros

        ' Declara las variables
        Dim objDatos
        Dim strSQL As String
        Dim dsDatos As DataSet

        ' Obtiene la cadena exterior
        CadenaOuter()

        ' Obtiene el objeto para la conexión a los datos
        objDatos = TipoDB("strConnSQL")

        ' Crea la cadena SQL para seleccionar los registros
        strSQL = "SELECT IDBodega,IDUbicacion, IDUsuario"
        strSQL = strSQL & " FROM UsuarioInventario "
        ' 1=1 lets every optional condition start with AND, whichever ones are present.
        strSQL = strSQL & " WHERE 1=1"
        If Not IDBodega = Nothing Then
            strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        End If
        If Not IDUbicacion = Nothing Then
            strSQL = strSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        End If
        ' In Visual Basic an empty string compares equal to Nothing, so "" also skips the user
        ' filter.
        If IDUsuario <> Nothing Then
            strSQL = strSQL & " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            ' The default order here leaves out IDUsuario, so users within one location come back
            ' in no guaranteed order.
            strSQL = strSQL & " ORDER BY IDBodega, IDUbicacion"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' Ejecuta la sentencia SQL
        If _EsTransaccion Then
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario", Comando)
        Else
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario")
        End If

        ' Obtiene el valor de las propiedades de error
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dsDatos

    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Return Nothing

    End Function

    ''' <summary>
    ''' Only the location is counted on, and IDUsuario is ignored. The result is the number of users
    ''' assigned to IDBodega plus IDUbicacion. Any other option returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta
            Case UsuarioInventario_Class.OpcionCuenta.CuentaUsuariosEnUbicacion
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion += " FROM UsuarioInventario"
                _CreaCuentaCondicion += " WHERE IDBodega = " & IDBodega.ToString
                _CreaCuentaCondicion += " AND IDUbicacion = " & IDUbicacion.ToString
        End Select
    End Function

    ''' <summary>
    ''' Returns 0 when the query fails, when it returns no row, or when the count is NULL. Only a
    ''' failed query sets _Err and _ErrorStr.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        ' Rutina para cuntas los registros de
        ' la tabla por condición

        ' Declara las variables
        Dim cadOuter As String
        Dim objDatos
        Dim strSQL As String
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable
        Dim nCuenta As Integer = 0

        ' Obtiene el objeto para la conexión a los datos
        objDatos = TipoDB("strConnSQL")

        ' Obtiene la cadena exterior
        cadOuter = CadenaOuter()

        ' Crea la cadena SQL para hacer la cuenta
        strSQL += _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        ' Hace la cuenta de los elementos
        If _EsTransaccion Then
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario", Comando)
        Else
            dsDatos = objDatos.SeleccionaDB(strSQL, "UsuarioInventario")
        End If

        ' Obtiene el valor de las propiedades de error
        If Not objDatos.err Then
            ' Obtiene los datos recibidos
            dtDatos = dsDatos.Tables(0)

            ' Pasa los datos a las propiedades
            If dtDatos.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which turns into 0 when it is stored in the
                ' Integer.
                nCuenta = IIf(dtDatos.Rows(0).IsNull("nRegistros") = True, Nothing, dtDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = objDatos.Err
            _ErrorStr = objDatos.ErrorStr
        End If

        ' Destruye los objetos creados
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

        ' Devuelve la cuenta
        _CuentaPorCondicion = nCuenta

    End Function

    Public Sub Agrega()
        ' Rutina para agregar un elemento
        ' en la tabla. Llama al método privado

        _Agrega()

    End Sub

    Public Sub Elimina()
        ' Rutina para eliminar un elemento
        ' de la tabla. Llama al método privado

        _Elimina()

    End Sub

    Public Function Selecciona() As DataSet
        ' Rutina para seleccionar varios
        ' registros de la tabla. Llama al método privado

        Selecciona = _Selecciona()

    End Function

    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        ' Rutina para seleccionar varios
        ' registros de la tabla. Llama al método privado

        Selecciona = _Selecciona(OpcionConsulta)

    End Function

    Public Function SeleccionaLlave() As DataSet
        ' Rutina para seleccionar varios
        ' registros de la tabla. Llama al método privado

        SeleccionaLlave = _SeleccionaLlave()

    End Function

    Public Function SeleccionaBusca() As DataSet
        ' Rutina para seleccionar un registro
        ' de la llave primaria en la tabla
        ' Llama al método privado

        SeleccionaBusca = _SeleccionaBusca()

    End Function

    ''' <summary>
    ''' Fills this instance's properties instead of returning data. Check _Err afterwards to know
    ''' whether a row was found.
    ''' </summary>
    Public Sub SeleccionaProceso()
        ' Rutina para seleccionar un registro
        ' de la llave primaria en la tabla
        ' Llama al método privado

        _SeleccionaProceso()

    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        ' Rutina para seleccionar multiples registros
        ' en la ubicacion
        ' Llama al método privado

        Return _SeleccionaBuscaGeneral()

    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' Rutina para llenar un combo de acuerdo con la
        ' selección
        _ComboBusqueda("IDBodega, IDUbicacion, IDUsuario", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' Count of users in the location given by IDBodega and IDUbicacion. Set both before calling.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        ' Rutina para hacer una cuenta de
        ' acuerdo con las condiciones

        ' Llama al método privado
        Return _CuentaPorCondicion(OpcionCuenta)

    End Function

End Class
