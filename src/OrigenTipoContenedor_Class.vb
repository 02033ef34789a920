''' <summary>Clase que controla los accesos a la entidad OrigenTipoContenedor</summary>
''' <remarks>Hereda de clase genérica de aplicaciones Web</remarks>
Public Class OrigenTipoContenedor_Class
    Inherits EntidadGenerica_Class

    Private _Comando
    Private _EsTransaccion As Boolean = False
    Private _IDOrigen As String
    Private _IDTipoContenedor As Integer
    Private _NombreOrigen As String
    Private _NombreTipoContenedor As String

#Region "Propiedades, Enumeraciones, Constantes"

    ''' <summary>Propiedad que permite saber si el componente de acceso a datos se ha asignado en el ámbito de una transacción</summary>
    ''' <value>Comando de acceso a datos que se usa dentro de la transacción</value>
    ''' <remarks></remarks>
    Public Property Comando()
        Get
            Return _Comando
        End Get
        Set(ByVal value)
            _Comando = value
            ' Assigning a command switches this instance into transaction mode for good. Nothing
            ' here sets _EsTransaccion back to False, so every later statement runs through
            ' Comando.
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>Enumera los distintos criterios de cuenta</summary>
    Public Enum OpcionCuenta
        ''' <summary>
        ''' Selects which WHERE clause _CreaCuentaCondicion builds for the count.
        ''' </summary>
        CuentaPorLlave
        CuentaPorOrigen
        CuentaPorTipoContenedor
    End Enum

    ''' <summary>Enumera los distintos criterios de la selección principal</summary>
    Public Enum TipoConsulta
        ''' <summary>
        ''' PorOrigen lists the container types of one origin. PorTipoContenedor lists the origins
        ''' of one container type.
        ''' </summary>
        PorOrigen
        PorTipoContenedor
    End Enum

    '''<summary>Propiedad que proporciona acceso al atributo IDTipoContenedor de la entidad OrigenTipoContenedor</summary>
    '''<value>Tipo: integer.  </value>
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property

    '''<summary>Propiedad que proporciona acceso al atributo IDOrigen de la entidad OrigenTipoContenedor</summary>
    '''<value>Tipo: string. Longitud = 8. Clave principal. Valor... IDOrigen configurado en el sistema.</value>
    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property

    '''<summary>Propiedad que proporciona acceso al atributo NombreOrigen de la entidad OrigenTipoContenedor</summary>
    '''<value>Tipo: String. Longitud = 50.  </value>
    Public ReadOnly Property NombreOrigen() As String
        Get
            Return _NombreOrigen
        End Get
    End Property

    '''<summary>Propiedad que proporciona acceso al atributo NombreTipoContenedor de la entidad OrigenTipoContenedor</summary>
    '''<value>Tipo: String. Longitud = 25.  </value>
    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property

#End Region

#Region "Metodos Privados Públicos"

    '''<summary>Método que agrega una ocurrencia en la entidad OrigenTipoContenedor</summary>
    '''<remarks>
    ''' La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Private Sub _Agrega()

        ' The returned object is late-bound, so EjecutaDB, SeleccionaDB, Err and ErrorStr are
        ' resolved only at run time.
        Dim db As Object = TipoDB("strConnSQL")
        Dim Sql As String = ""

        ' Single quotes in IDOrigen are doubled so the value stays inside its SQL literal, for
        ' example O'X becomes 'O''X'. IDTipoContenedor is an Integer and goes in unquoted.
        Sql = "INSERT INTO OrigenTipoContenedor(IDOrigen, IDTipoContenedor)" & _
                " VALUES ('" & Replace(IDOrigen, "'", "''") & "'," & _
                           IDTipoContenedor.ToString & ")"

        ' With a transaction command, the statement runs on that command so it commits or rolls
        ' back with the caller's other work. Otherwise EjecutaDB runs it on its own.
        If _EsTransaccion = True Then
            db.EjecutaDB(Sql, Comando)
        Else
            db.EjecutaDB(Sql)
        End If

        ' Err and ErrorStr are overwritten after every call, so they reflect only the latest
        ' operation.
        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub  'Agrega

    '''<summary>Método que elimina una ocurrencia de la entidad OrigenTipoContenedor</summary>
    '''<remarks>
    ''' La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Private Sub _Elimina()

        Dim db As Object = TipoDB("strConnSQL")
        Dim Sql As String = ""

        ' Deletes by the full key, so at most the one pairing that matches both values is removed.
        Sql = "DELETE FROM OrigenTipoContenedor"
        Sql &= " WHERE IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        Sql &= " AND IDTipoContenedor = " & IDTipoContenedor.ToString

        If _EsTransaccion = True Then
            db.EjecutaDB(Sql, Comando)
        Else
            db.EjecutaDB(Sql)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub  'Elimina

    '''<summary>Método que selecciona todas las ocurrencias en la entidad OrigenTipoContenedor</summary>
    '''<remarks>
    ''' Parámetro de salida:
    '''    DataSet = Args(2)
    '''
    '''La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Private Function _Selecciona() As DataSet

        Dim db As Object = TipoDB("strConnSQL")
        Dim Sql As String = ""

        ' The comma joins act as inner joins. A pairing whose origin or container type is missing
        ' from Origen or TipoContenedor does not appear in the results.
        Sql = "SELECT OT.IDOrigen, D.Nombre NombreOrigen, OT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
        Sql &= " FROM OrigenTipoContenedor OT, Origen D, TipoContenedor T"
        Sql &= " WHERE OT.IDOrigen = D.IDOrigen"
        Sql &= " AND OT.IDTipoContenedor = T.IDTipoContenedor"

        ' The sort check runs before any database call. On failure the method returns Nothing with
        ' Err set, so callers must test Err before touching the DataSet.
        If Not _OrdenValido() Then
            _Err = True
            _ErrorStr = "Criterio de ordenación no válido"
            Return Nothing
        End If

        ' The sort field can name the select-list aliases, such as NombreOrigen or
        ' NombreTipoContenedor, as well as prefixed columns like OT.IDOrigen.
        Sql &= " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion = True Then
            _Selecciona = db.SeleccionaDB(Sql, "OrigenTipoContenedor", Comando)
        Else
            _Selecciona = db.SeleccionaDB(Sql, "OrigenTipoContenedor")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Function  'Selecciona

    '''<summary>Método que genera la cadena Sql de la selección principal de la entidad OrigenTipoContenedor</summary>
    '''<remarks>OpcionConsulta: criterio de la selección (por origen o por tipo de contenedor)
    ''' </remarks>
    Private Function _CreaCadenaConsulta(OpcionConsulta As TipoConsulta) As String

        ' There is no Case Else, so a value outside TipoConsulta leaves the result Nothing.
        Select Case OpcionConsulta
            Case TipoConsulta.PorOrigen
                _CreaCadenaConsulta = "SELECT OT.IDOrigen, D.Nombre NombreOrigen, OT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
                _CreaCadenaConsulta &= " FROM OrigenTipoContenedor OT, Origen D, TipoContenedor T"
                _CreaCadenaConsulta &= " WHERE OT.IDOrigen = D.IDOrigen"
                _CreaCadenaConsulta &= " AND OT.IDTipoContenedor = T.IDTipoContenedor"
                ' Filters on the current IDOrigen property, which must be set before the call.
                _CreaCadenaConsulta &= " AND OT.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"

            Case TipoConsulta.PorTipoContenedor
                _CreaCadenaConsulta = "SELECT OT.IDOrigen, D.Nombre NombreOrigen, OT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
                _CreaCadenaConsulta &= " FROM OrigenTipoContenedor OT, Origen D, TipoContenedor T"
                _CreaCadenaConsulta &= " WHERE OT.IDOrigen = D.IDOrigen"
                _CreaCadenaConsulta &= " AND OT.IDTipoContenedor = T.IDTipoContenedor"
                ' After Reinicia, IDTipoContenedor is 0, so this branch then filters on type 0.
                _CreaCadenaConsulta &= " AND OT.IDTipoContenedor = " & IDTipoContenedor.ToString

        End Select

    End Function   'CreaCadenaConsulta

    '''<summary> Función de la capa de acceso a datos de la entidad OrigenTipoContenedor.  Selecciona ocurrencias -registros de la entidad-
    ''' bajo distintos criterios.</summary>
    ''' <remarks>
    ''' <para>1. Selección de todos los tipos de contenedor de un origen determinado.</para>
    ''' <para>2. Selección de todos los orígenes de un tipo de contenedor determinado.</para>
    ''' </remarks>
    Private Function _Selecciona(OpcionConsulta As TipoConsulta) As DataSet

        ' Unlike the parameterless overload, this query adds no ORDER BY, so row order is left to
        ' the database.
        Dim db As Object = TipoDB("strConnSQL")
        Dim Sql As String = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion = True Then
            _Selecciona = db.SeleccionaDB(Sql, "OrigenTipoContenedor", Comando)
        Else
            _Selecciona = db.SeleccionaDB(Sql, "OrigenTipoContenedor")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Function  'Selecciona

    '''<summary>Método que selecciona una ocurrencia de la entidad OrigenTipoContenedor, en m_DB, dada la llave primaria por los atributos: IDOrigen, IDTipoContenedor.</summary>
    '''<remarks>
    ''' Parámetro de salida:
    '''    DataSet = Args(2)
    '''
    '''La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Private Function _SeleccionaLlave() As DataSet

        Dim db As Object = TipoDB("strConnSQL")
        Dim Sql As String = ""

        Sql = "SELECT OT.IDOrigen, D.Nombre NombreOrigen, OT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
        Sql &= " FROM OrigenTipoContenedor OT, Origen D, TipoContenedor T"
        Sql &= " WHERE OT.IDOrigen = D.IDOrigen"
        Sql &= " AND OT.IDTipoContenedor = T.IDTipoContenedor"
        Sql &= " AND OT.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        Sql &= " AND OT.IDTipoContenedor = " & IDTipoContenedor.ToString

        If _EsTransaccion = True Then
            _SeleccionaLlave = db.SeleccionaDB(Sql, "OrigenTipoContenedor", Comando)
        Else
            _SeleccionaLlave = db.SeleccionaDB(Sql, "OrigenTipoContenedor")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Function  'SeleccionaLlave

    '''<summary>Método que selecciona ocurrencias de la entidad OrigenTipoContenedor, para una búsqueda específica, según se haya configurado.</summary>
    '''<remarks>
    ''' Parámetro de salida:
    '''    DataSet = Args(2)
    ''' La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Private Function _SeleccionaBusca() As DataSet

        Dim db As Object = TipoDB("strConnSQL")
        Dim Sql As String = ""

        Sql = "SELECT OT.IDOrigen, D.Nombre NombreOrigen, OT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
        Sql &= " FROM OrigenTipoContenedor OT, Origen D, TipoContenedor T"
        Sql &= " WHERE OT.IDOrigen = D.IDOrigen"
        Sql &= " AND OT.IDTipoContenedor = T.IDTipoContenedor"

        ' An unrecognised CampoBusca adds no filter, so every pairing is returned, still sorted.
        ' The name fields use a prefix match, so ValorBusca "AB" becomes LIKE 'AB%'. A % or _
        ' inside ValorBusca also acts as a wildcard.
        Select Case CampoBusca
            Case "IDOrigen"
                Sql = Sql & " AND OT.IDOrigen LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Origen"
                Sql = Sql & " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoContenedor"
                Dim nIDTipoContenedor As Integer
                ' The type id goes into the SQL unquoted, so it must parse as an Integer. It
                ' matches exactly, not by prefix. A value such as "12a" returns Nothing with Err
                ' set.
                If Not Integer.TryParse(CStr(ValorBusca), nIDTipoContenedor) Then
                    _Err = True
                    _ErrorStr = "Valor de búsqueda no válido para IDTipoContenedor"
                    Return Nothing
                End If
                Sql = Sql & " AND OT.IDTipoContenedor = " & nIDTipoContenedor.ToString
            Case "TipoContenedor"
                Sql = Sql & " AND T.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        If Not _OrdenValido() Then
            _Err = True
            _ErrorStr = "Criterio de ordenación no válido"
            Return Nothing
        End If

        ' Appended after the search filter so the ORDER BY clause comes last in the statement.
        Sql = Sql & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion = True Then
            _SeleccionaBusca = db.SeleccionaDB(Sql, "OrigenTipoContenedor", Comando)
        Else
            _SeleccionaBusca = db.SeleccionaDB(Sql, "OrigenTipoContenedor")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Function  'SeleccionaBusca

    '''<summary>Método que selecciona una ocurrencia de la entidad OrigenTipoContenedor y puebla las variables con los valores encontrados.
    ''' por los atributos: IDOrigen, IDTipoContenedor.</summary>
    '''<remarks>
    ''' La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Private Sub _SeleccionaProceso()

        Dim DatosEntidad As DataSet
        Dim DatosTabla As DataTable

        ' Loads by the full key (IDOrigen plus IDTipoContenedor). The fields are filled only when
        ' the query succeeds and returns a row.
        DatosEntidad = _SeleccionaLlave()

        If (_Err = False) Then

            DatosTabla = DatosEntidad.Tables(0)

            If (DatosTabla.Rows.Count > 0) Then
                'Puebla variables de la clase
                IDOrigen = DatosTabla.Rows(0).Item("IDOrigen")
                ' The name properties are read-only, so this method is the only place they get
                ' values.
                _NombreOrigen = DatosTabla.Rows(0).Item("NombreOrigen")
                ' The row value is converted to Integer on assignment, as the property's type
                ' requires.
                IDTipoContenedor = DatosTabla.Rows(0).Item("IDTipoContenedor")
                _NombreTipoContenedor = DatosTabla.Rows(0).Item("NombreTipoContenedor")
            Else
                ' Zero rows counts as an error. The message carries both key values, for example
                ' "... IDOrigen ABC IDTipoContenedor 3".
                _Err = True
                _ErrorStr = "Falta información en la entidad OrigenTipoContenedor para el IDOrigen " & IDOrigen & " IDTipoContenedor " & IDTipoContenedor.ToString
            End If

        End If

        ' Both locals start as Nothing, so these checks cover the paths where the query failed or
        ' the table was never read.
        If Not IsNothing(DatosEntidad) Then
            DatosEntidad.Dispose()
            DatosEntidad = Nothing
        End If
        If Not IsNothing(DatosTabla) Then
            DatosTabla.Dispose()
            DatosTabla = Nothing
        End If

    End Sub 'SeleccionaProceso

    ''' <summary>
    ''' Checks CampoOrdena and TipoOrdena before they are pasted into ORDER BY. The field may hold
    ''' only letters, digits, underscore, dot, comma, square brackets and spaces, so "OT.IDOrigen,
    ''' [NombreOrigen]" passes and anything with a quote, parenthesis, semicolon or hyphen fails.
    ''' The direction, once trimmed, must be empty, ASC or DESC, in any letter case.
    ''' </summary>
    Private Function _OrdenValido() As Boolean

        Dim Campo As String = CStr(CampoOrdena)
        Dim Tipo As String = Trim(CStr(TipoOrdena))

        For Each c As Char In Campo
            If Not (Char.IsLetterOrDigit(c) OrElse "_.,[] ".IndexOf(c) >= 0) Then Return False
        Next

        Return Tipo = "" OrElse _
               String.Equals(Tipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse _
               String.Equals(Tipo, "DESC", StringComparison.OrdinalIgnoreCase)

    End Function

    ''' <summary>
    ''' Maps a TipoBusqueda position to the field name that _SeleccionaBusca expects in CampoBusca.
    ''' A number outside 0 to 3 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(Seleccion As Integer) As String

        Select Case Seleccion
            Case TipoBusqueda.IDOrigen
                _ComboSeleccion = "IDOrigen"
            Case TipoBusqueda.Origen
                _ComboSeleccion = "Origen"
            Case TipoBusqueda.IDTipoContenedor
                _ComboSeleccion = "IDTipoContenedor"
            Case TipoBusqueda.TipoContenedor
                _ComboSeleccion = "TipoContenedor"
        End Select

    End Function

    '''<summary>Procedimiento que deja vacías las variables de la clase</summary>
    '''<remarks>
    ''' La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Private Sub _Reinicia()

        ' Assigning Nothing to an Integer stores 0. NombreOrigen and NombreTipoContenedor keep
        ' their last loaded values.
        IDOrigen = Nothing
        IDTipoContenedor = Nothing
        _Err = False
        _ErrorStr = Nothing

    End Sub  'Reinicia

    '''<summary>Método que genera la cadena Sql que se usará en la función de cuenta de la entidad OrigenTipoContenedor </summary>
    '''<remarks>OpcionCuenta: Entero que indica la opción de selección
    ''' </remarks>
    Private Function _CreaCuentaCondicion(OpcionCuenta As OpcionCuenta) As String

        ' CuentaPorLlave needs both keys, CuentaPorOrigen only IDOrigen, and
        ' CuentaPorTipoContenedor only IDTipoContenedor. Any other value leaves the result
        ' Nothing.
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM OrigenTipoContenedor"
                _CreaCuentaCondicion &= " WHERE IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
                _CreaCuentaCondicion &= " AND IDTipoContenedor = " & IDTipoContenedor.ToString

            Case OpcionCuenta.CuentaPorOrigen
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM OrigenTipoContenedor"
                _CreaCuentaCondicion &= " WHERE IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"

            Case OpcionCuenta.CuentaPorTipoContenedor
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM OrigenTipoContenedor"
                _CreaCuentaCondicion &= " WHERE IDTipoContenedor = " & IDTipoContenedor.ToString

        End Select

    End Function   'CreaCuentaCondicion

    '''<summary>Función que cuenta las ocurrencias de la entidad OrigenTipoContenedor - registros en la entidad-
    ''' </summary>
    ''' <remarks>La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Private Function _CuentaPorCondicion(OpcionCuenta As OpcionCuenta) As Double

        Dim DatosCuenta As DataSet
        Dim DatosTabla As DataTable
        ' The count is held as an Integer and widened to Double on return. If the query fails, the
        ' result stays 0 with Err set, so only Err separates a failure from an empty count.
        Dim nResultado As Integer = 0

        Dim db As Object = TipoDB("strConnSQL")
        Dim Root As String = CadenaOuter()
        Dim Sql As String = _CreaCuentaCondicion(OpcionCuenta)

        If _EsTransaccion = True Then
            DatosCuenta = db.SeleccionaDB(Sql, "OrigenTipoContenedor", Comando)
        Else
            DatosCuenta = db.SeleccionaDB(Sql, "OrigenTipoContenedor")
        End If


        'Procesamiento del DataSet devuelto para obtener un valor numérico y quitarle el overhead 
        'producido por el uso de los datasets para recuperar información.
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        If Not (db.err) Then

            DatosTabla = DatosCuenta.Tables(0)

            If (DatosTabla.Rows.Count > 0) Then
                ' IIf evaluates both branches. A null count becomes Nothing, which stores 0 in the
                ' Integer.
                nResultado = IIf(DatosTabla.Rows(0).IsNull("nRegistros"), Nothing, DatosTabla.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = db.Err
            _ErrorStr = db.ErrorStr
        End If

        If Not (DatosCuenta Is Nothing) Then
            DatosCuenta.Dispose()
            DatosCuenta = Nothing
        End If
        If Not (DatosTabla Is Nothing) Then
            DatosTabla.Dispose()
            DatosTabla = Nothing
        End If

        Return nResultado

    End Function  ' Cuenta

#End Region

#Region "Enumeraciones Privadas"

    ''' <summary>
    ''' The implicit values are 0 IDOrigen, 1 Origen, 2 IDTipoContenedor, 3 TipoContenedor, in the
    ''' same order as the list in ComboBusqueda. Reordering members changes which field a selection
    ''' maps to.
    ''' </summary>
    Private Enum TipoBusqueda
        IDOrigen
        Origen
        IDTipoContenedor
        TipoContenedor
    End Enum

    Private Enum TipoBusquedaAlias
        IDTipoContenedor
    End Enum

#End Region

#Region "Metodos Públicos"

    '''<summary>Método que agrega una ocurrencia en la entidad OrigenTipoContenedor</summary>
    '''<remarks>
    '''La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Public Sub Agrega()

        _Agrega()

    End Sub  'Agrega

    '''<summary>Método que elimina una ocurrencia de la entidad OrigenTipoContenedor</summary>
    '''<remarks>
    '''La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Public Sub Elimina()

        _Elimina()

    End Sub  'Elimina

    '''<summary>Método que selecciona todas las ocurrencias en la entidad OrigenTipoContenedor</summary>
    '''<remarks>
    ''' Parámetro de salida:
    '''    DataSet = Args(2)
    '''
    '''La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Public Function Selecciona() As DataSet

        Return _Selecciona()

    End Function  'Selecciona

    ''' <summary>
    ''' Returns the rows for one origin or one container type, depending on OpcionConsulta, with Err
    ''' and ErrorStr set as in the other selections.
    ''' </summary>
    Public Function Selecciona(OpcionConsulta As TipoConsulta) As DataSet

        Return _Selecciona(OpcionConsulta)

    End Function

    '''<summary>Método que selecciona una ocurrencia de la entidad OrigenTipoContenedor, en m_DB, dada la llave primaria por los atributos: IDOrigen, IDTipoContenedor.</summary>
    '''<remarks>
    ''' Parámetro de salida:
    '''    DataSet = Args(2)
    '''
    '''La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Public Function SeleccionaLlave() As DataSet

        Return _SeleccionaLlave()

    End Function  'SeleccionaLlave

    '''<summary>Método que selecciona todas las ocurrencias en la entidad OrigenTipoContenedor dada una búsqueda específica</summary>
    '''<remarks>
    ''' Parámetro de salida:
    '''    DataSet = Args(2)
    '''
    '''La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Public Function SeleccionaBusca() As DataSet

        Return _SeleccionaBusca()

    End Function  'SeleccionaBusca

    '''<summary>Método que selecciona una ocurrencia de la entidad OrigenTipoContenedor y puebla las variables con los valores encontrados.
    ''' por los atributos: IDOrigen, IDTipoContenedor.</summary>
    '''<remarks>
    '''La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub  'SeleccionaProceso

    ''' <summary>
    ''' Fills the given search list with the four fields that SeleccionaBusca understands.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        ' These names must match the Case labels in _SeleccionaBusca and the strings in
        ' _ComboSeleccion. A name that is added here but not there filters nothing.
        _ComboBusqueda("IDOrigen, Origen, IDTipoContenedor, TipoContenedor", ddlBusqueda)

    End Sub

    ''' <summary>
    ''' Returns the CampoBusca name for a position in the search list.
    ''' </summary>
    Public Function ComboSeleccion(Seleccion As Integer, Optional bAlias As Boolean = False) As String

        Return _ComboSeleccion(Seleccion)

    End Function

    '''<summary>Procedimiento que deja vacías las variables de la clase</summary>
    '''<remarks>
    ''' La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Public Sub Reinicia()

        _Reinicia()

    End Sub  'Reinicia

    '''<summary>Función que cuenta las ocurrencias de la entidad OrigenTipoContenedor - registros en la entidad-
    ''' </summary>
    ''' <remarks>La propiedad Err indica al llamador de una ejecución correcta o incorrecta del método:
    ''' Err = 0 ==> Ejecución correcta
    ''' Err = 1 ==> Ejecución Incorrecta
    ''' En el caso de ejecución incorrecta ErrorStr proporciona el texto significativo del error.
    ''' </remarks>
    Public Function CuentaPorCondicion(OpcionCuenta As OpcionCuenta) As Double

        Return _CuentaPorCondicion(OpcionCuenta)

    End Function  'Cuenta

#End Region

End Class 'OrigenTipoContenedor_Class
