''' <summary>
''' Maps one destination record onto the Destino table: callers fill the properties, then call
''' Agrega, Modifica or Elimina, which each build one SQL statement by string concatenation and run
''' it through DBNew_ClassWS. Each private worker writes its outcome into the shared _Err and
''' _ErrorStr fields, and the public wrappers read them back through Err and ErrorStr to choose a
''' coded result string. Agrega and Modifica also run a lookup on IDDestino, after a failed insert
''' or before an update, to tell "already exists" from "does not exist" from other failures. Empty
''' strings and zero ids become NULL or substituted values when the SQL text is built.
''' </summary>
Public Class DestinoImportacion_ClassWS
    Private _IDDestino As String
    Private _IDTipoDestino As Integer
    Private _IDPrioridad As Integer
    Private _IDZona As Integer

    Private _Nombre As String
    Private _RazonSocial As String
    Private _RFC As String
    Private _CalleNumero As String
    Private _ColoniaPoblacion As String
    Private _DelegacionMunicipio As String
    Private _EstadoFederativo As String
    Private _Pais As String
    Private _CodigoPostal As String
    Private _Lada As String
    Private _Telefono1 As String
    Private _Telefono2 As String
    Private _Fax As String
    Private _CorreoElectronico As String
    Private _Contacto As String
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String

    ''' <summary>
    ''' Together with _IDEstadoInterfaz and _FechaHora, this is held on the object, but none of the
    ''' INSERT, UPDATE or DELETE statements built below reads it.
    ''' </summary>
    Private _IDTipoAfectacion As String
    Private _IDEstadoInterfaz As Integer
    Private _FechaHora As Date

    ''' <summary>
    ''' When set, this also narrows the WHERE clause of the UPDATE and DELETE statements, and it is
    ''' the last value of the INSERT.
    ''' </summary>
    Private _IDCompania As String

    ''' <summary>
    ''' Both fields are overwritten by each _Agrega, _Modifica and _Elimina call, so they describe
    ''' only the latest database operation.
    ''' </summary>
    Protected _Err As Boolean
    Protected _ErrorStr As String

    Public Property IDCompania() As String
       Get
          Return _IDCompania
       End Get
       Set(ByVal Value As String)
          _IDCompania = Value
       End Set
    End Property

    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property

    Public Property IDTipoDestino() As Integer
        Get
            Return _IDTipoDestino
        End Get
        Set(ByVal Value As Integer)
            _IDTipoDestino = Value
        End Set
    End Property

    Public Property IDPrioridad() As Integer
        Get
            Return _IDPrioridad
        End Get
        Set(ByVal Value As Integer)
            _IDPrioridad = Value
        End Set
    End Property

    Public Property IDZona() As Integer
        Get
            Return _IDZona
        End Get
        Set(ByVal Value As Integer)
            _IDZona = Value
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

    Public Property RazonSocial() As String
        Get
            Return _RazonSocial
        End Get
        Set(ByVal Value As String)
            _RazonSocial = Value
        End Set
    End Property

    Public Property RFC() As String
        Get
            Return _RFC
        End Get
        Set(ByVal Value As String)
            _RFC = Value
        End Set
    End Property

    Public Property CalleNumero() As String
        Get
            Return _CalleNumero
        End Get
        Set(ByVal Value As String)
            _CalleNumero = Value
        End Set
    End Property

    Public Property ColoniaPoblacion() As String
        Get
            Return _ColoniaPoblacion
        End Get
        Set(ByVal Value As String)
            _ColoniaPoblacion = Value
        End Set
    End Property

    Public Property DelegacionMunicipio() As String
        Get
            Return _DelegacionMunicipio
        End Get
        Set(ByVal Value As String)
            _DelegacionMunicipio = Value
        End Set
    End Property

    Public Property EstadoFederativo() As String
        Get
            Return _EstadoFederativo
        End Get
        Set(ByVal Value As String)
            _EstadoFederativo = Value
        End Set
    End Property

    Public Property Pais() As String
       Get
          Pais = _Pais
       End Get
       Set(ByVal Value As String)
            _Pais = Value
        End Set
    End Property

    Public Property CodigoPostal() As String
        Get
            Return _CodigoPostal
        End Get
        Set(ByVal Value As String)
            _CodigoPostal = Value
        End Set
    End Property

    Public Property Lada() As String
        Get
            Return _Lada
        End Get
        Set(ByVal Value As String)
            _Lada = Value
        End Set
    End Property

    Public Property Telefono1() As String
        Get
            Return _Telefono1
        End Get
        Set(ByVal Value As String)
            _Telefono1 = Value
        End Set
    End Property

    Public Property Telefono2() As String
        Get
            Return _Telefono2
        End Get
        Set(ByVal Value As String)
            _Telefono2 = Value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal Value As String)
            _Fax = Value
        End Set
    End Property

    Public Property CorreoElectronico() As String
        Get
            Return _CorreoElectronico
        End Get
        Set(ByVal Value As String)
            _CorreoElectronico = Value
        End Set
    End Property

    Public Property Contacto() As String
        Get
            Return _Contacto
        End Get
        Set(ByVal Value As String)
            _Contacto = Value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    Public Property IDTipoAfectacion() As String
        Get
            Return _IDTipoAfectacion
        End Get
        Set(ByVal Value As String)
            _IDTipoAfectacion = Value
        End Set
    End Property

    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so that a value stays inside its quoted SQL literal. For example,
    ''' O'Brien becomes O''Brien, which the database reads back as O'Brien. Every string placed
    ''' between quotes in the statements below goes through this function.
    ''' </summary>
    Private Shared Function TextoSQL(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    Private Sub _Agrega()
        Dim DB As New DBNew_ClassWS
        Try
           Dim Query As String = "INSERT INTO Destino(IDDestino, IDTipoDestino, IDPrioridad, IDZona,"
           Query &= " Nombre, RazonSocial, RFC, CalleNumero, ColoniaPoblacion, DelegacionMunicipio,"
           Query &= " EstadoFederativo, Pais, CodigoPostal, Lada, Telefono1, Telefono2, Fax,"
           Query &= " CorreoElectronico, Contacto, Observacion, Nota1, Nota2, IDCompania)"
           Query &= " VALUES ('" & TextoSQL(IDDestino) & "',"

           ' A zero id is replaced with the value of modIDTipoDestino. For example, IDTipoDestino
           ' = 0 writes that value, while IDTipoDestino = 5 writes 5 unquoted. The next two lines
           ' use the same rule for priority and zone.
           Query &= IIf(IDTipoDestino = 0, modIDTipoDestino.ToString, IDTipoDestino.ToString) + ","
           Query &= IIf(IDPrioridad = 0, modIDPrioridadDestino.ToString, IDPrioridad.ToString) + ","
           Query &= IIf(IDZona = 0, modIDZonaDestino.ToString, IDZona.ToString) + ","

           ' Nombre and RazonSocial are always written as quoted literals and never as NULL,
           ' unlike the optional columns that follow.
           Query &= "'" & TextoSQL(Nombre) & "','" & TextoSQL(RazonSocial) & "',"

           ' In VB, a string compared with Nothing is also equal to "", so both a null value and
           ' an empty string write SQL NULL rather than ''. IIf evaluates both branches before it
           ' picks one.
           Query &= IIf(RFC = Nothing, "NULL", "'" & TextoSQL(RFC) & "'") + ","
           Query &= IIf(CalleNumero = Nothing, "NULL", "'" & TextoSQL(CalleNumero) & "'") + ","
           Query &= IIf(ColoniaPoblacion = Nothing, "NULL", "'" & TextoSQL(ColoniaPoblacion) & "'") + ","
           Query &= IIf(DelegacionMunicipio = Nothing, "NULL", "'" & TextoSQL(DelegacionMunicipio) & "'") + ","
           Query &= IIf(EstadoFederativo = Nothing, "NULL", "'" & TextoSQL(EstadoFederativo) & "'") + ","
           Query &= IIf(Pais = Nothing, "NULL", "'" & TextoSQL(Pais) & "'") + ","

           Query &= IIf(CodigoPostal = Nothing, "NULL", "'" & TextoSQL(CodigoPostal) & "'") + ","
           Query &= IIf(Lada = Nothing, "NULL", "'" & TextoSQL(Lada) & "'") + ","
           Query &= IIf(Telefono1 = Nothing, "NULL", "'" & TextoSQL(Telefono1) & "'") + ","
           Query &= IIf(Telefono2 = Nothing, "NULL", "'" & TextoSQL(Telefono2) & "'") + ","
           Query &= IIf(Fax = Nothing, "NULL", "'" & TextoSQL(Fax) & "'") + ","
           Query &= IIf(CorreoElectronico = Nothing, "NULL", "'" & TextoSQL(CorreoElectronico) & "'") + ","
           Query &= IIf(Contacto = Nothing, "NULL", "'" & TextoSQL(Contacto) & "'") + ","
           Query &= IIf(Observacion = Nothing, "NULL", "'" & TextoSQL(Observacion) & "'") + ","
           Query &= IIf(Nota1 = Nothing, "NULL", "'" & TextoSQL(Nota1) & "'") + ","
           Query &= IIf(Nota2 = Nothing, "NULL", "'" & TextoSQL(Nota2) & "'") + ","

           ' The closing parenthesis is added here, so this value has to stay last in the VALUES
           ' list to match the column order given above.
           Query &= If(IDCompania = Nothing, "NULL", "'" & TextoSQL(IDCompania.ToString) & "'") + ")"

           ' A failure that DBNew_ClassWS reports through its Err and ErrorStr is copied just
           ' below. An exception raised while building or running the query goes to the Catch
           ' block instead.
           DB.EjecutaQuery(Query)

           _Err = DB.Err
           _ErrorStr = DB.ErrorStr
        Catch ex As Exception
           _Err = True
           _ErrorStr = ex.Message
        End Try
        DB = Nothing
    End Sub

    ''' <summary>
    ''' Unlike _Agrega and _Modifica, this method has no Try block, so an exception from
    ''' DBNew_ClassWS reaches the caller of Elimina.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As New DBNew_ClassWS

        Dim Query As String = "DELETE FROM Destino WHERE IDDestino = '" & TextoSQL(IDDestino) & "'"
        ' The company filter is added only when IDCompania is neither Nothing nor "". Otherwise
        ' every row with this IDDestino matches.
        If IDCompania <> Nothing Then Query &= " AND IDCompania='" & TextoSQL(IDCompania.ToString) & "'"

        DB.EjecutaQuery(Query)

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        DB = Nothing
    End Sub

    Private Sub _Modifica()
        Dim DB As New DBNew_ClassWS
        Try
           Dim Query As String = "UPDATE Destino SET "
           ' The statement does not set IDDestino or IDCompania, because those only identify the
           ' row in the WHERE clause. The zero-to-default rule for ids and the empty-to-NULL rule
           ' match _Agrega, so an update can clear optional columns.
           Query &= " IDTipoDestino       = " & IIf(IDTipoDestino = 0, modIDTipoDestino.ToString, IDTipoDestino.ToString) + ","
           Query &= " IDPrioridad         = " & IIf(IDPrioridad = 0, modIDPrioridadDestino.ToString, IDPrioridad.ToString) + ","
           Query &= " IDZona              = " & IIf(IDZona = 0, modIDZonaDestino.ToString, IDZona.ToString) + ","
           Query &= " Nombre              = '" & TextoSQL(Nombre) & "',"
           Query &= " RazonSocial         = '" & TextoSQL(RazonSocial) & "',"
           Query &= " RFC                 = " & IIf(RFC = Nothing, "NULL", "'" & TextoSQL(RFC) & "'") + ","
           Query &= " CalleNumero         = " & IIf(CalleNumero = Nothing, "NULL", "'" & TextoSQL(CalleNumero) & "'") + ","
           Query &= " ColoniaPoblacion    = " & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & TextoSQL(ColoniaPoblacion) & "'") + ","
           Query &= " DelegacionMunicipio = " & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & TextoSQL(DelegacionMunicipio) & "'") + ","
           Query &= " EstadoFederativo    = " & IIf(EstadoFederativo = Nothing, "NULL", "'" & TextoSQL(EstadoFederativo) & "'") + ","
           Query &= " Pais                = " & IIf(Pais = Nothing, "NULL", "'" & TextoSQL(Pais) & "'") + ","
           Query &= " CodigoPostal        = " & IIf(CodigoPostal = Nothing, "NULL", "'" & TextoSQL(CodigoPostal) & "'") + ","
           Query &= " Lada                = " & IIf(Lada = Nothing, "NULL", "'" & TextoSQL(Lada) & "'") + ","
           Query &= " Telefono1           = " & IIf(Telefono1 = Nothing, "NULL", "'" & TextoSQL(Telefono1) & "'") + ","
           Query &= " Telefono2           = " & IIf(Telefono2 = Nothing, "NULL", "'" & TextoSQL(Telefono2) & "'") + ","
           Query &= " Fax                 = " & IIf(Fax = Nothing, "NULL", "'" & TextoSQL(Fax) & "'") + ","
           Query &= " CorreoElectronico   = " & IIf(CorreoElectronico = Nothing, "NULL", "'" & TextoSQL(CorreoElectronico) & "'") + ","
           Query &= " Contacto            = " & IIf(Contacto = Nothing, "NULL", "'" & TextoSQL(Contacto) & "'") + ","
           Query &= " Observacion         = " & IIf(Observacion = Nothing, "NULL", "'" & TextoSQL(Observacion) & "'") + ","
           Query &= " Nota1               = " & IIf(Nota1 = Nothing, "NULL", "'" & TextoSQL(Nota1) & "'") + ","
           ' Nota2 is the last assignment, so it has no trailing comma before WHERE.
           Query &= " Nota2               = " & IIf(Nota2 = Nothing, "NULL", "'" & TextoSQL(Nota2) & "'")

           Query &= " WHERE IDDestino = '" & TextoSQL(IDDestino) & "'"
           If IDCompania <> Nothing Then Query &= " AND IDCompania='" & TextoSQL(IDCompania.ToString) & "'"

           DB.EjecutaQuery(Query)

           _Err = DB.Err
           _ErrorStr = DB.ErrorStr
        Catch ex As Exception
           _Err = True
           _ErrorStr = ex.Message
        End Try
        DB = Nothing
    End Sub

    ''' <summary>
    ''' Returns "1" on success. On a failed insert it returns "2 : " plus the error when a Destino
    ''' row with this IDDestino already exists, and "3 : " plus the error when no such row exists.
    ''' </summary>
    Public Function Agrega() As String
        Dim Query As String = ""
        Dim DB As DBNew_ClassWS
        Dim Resultado As String

        _Agrega()

        If Err Then
            ' The error is passed to ErrorInterfaz before the lookup runs, so it is reported
            ' whichever code is returned.
            ErrorInterfaz(7, ErrorStr + " : IDDestino : " + IDDestino.ToString, True)

            'Verifica si Existio un error en insertar o si Ya existe el destino
            DB = New DBNew_ClassWS
            ' The lookup matches on IDDestino alone and ignores IDCompania. NOLOCK is a SQL Server
            ' table hint that reads without waiting on locks.
            Query = "SELECT IDDestino FROM Destino(NOLOCK)WHERE IDDestino='" & TextoSQL(IDDestino.ToString) + "';"
            DB.ObtienePrimerUltimoDato(Query)
            ' This compares the requested id with the first value returned by the lookup. A match
            ' means the row exists, so the insert failure is reported as code 2.
            If IDDestino = DB.PrimerValorConsulta Then
                Resultado = "2 : " & ErrorStr
            Else
                Resultado = "3 : " & ErrorStr
            End If
        Else
            Resultado = "1"
        End If

        ' On the success path DB was never assigned, and setting it to Nothing there is harmless.
        DB = Nothing
        Return Resultado
    End Function

    ''' <summary>
    ''' Always returns "0", whatever _Elimina leaves in Err. A caller that needs to know about a
    ''' failure must read Err and ErrorStr afterwards.
    ''' </summary>
    Public Function Elimina() As String
        _Elimina()
        Return "0"
    End Function

    ''' <summary>
    ''' Returns "1" on success, "2 : No Existe" when no row has this IDDestino, and "3 : " plus the
    ''' error when the UPDATE fails. No update is tried when the row is missing.
    ''' </summary>
    Public Function Modifica() As String
        'Modifica un destino si existe o registra un error

        Dim Query As String = ""
        Dim DB As DBNew_ClassWS
        Dim Resultado As String

        'Verifica que exista el destino
        Query = "SELECT IDDestino FROM Destino(NOLOCK)WHERE IDDestino='" & TextoSQL(IDDestino.ToString) + "';"
        DB = New DBNew_ClassWS
        DB.ObtienePrimerUltimoDato(Query)
        If IDDestino = DB.PrimerValorConsulta Then
            _Modifica()
            If Not Err Then
                Resultado = "1"
            Else
                ' ErrorInterfaz is called only on the update-failure path. A missing destination
                ' returns code 2 without calling it.
                ErrorInterfaz(7, ErrorStr + " : IDDestino : " + IDDestino.ToString, True)
                Resultado = "3 : " & ErrorStr
            End If
        Else
            Resultado = "2 : No Existe"
        End If

        DB = Nothing
        Return Resultado
    End Function

    'Control de Errores: Funciones de Lectura del Estado del Objeto
    Public ReadOnly Property Err() As Boolean
        Get
            ' Reads the flag set by the most recent private operation. Before any operation has
            ' run it is False, the Boolean default.
            Err = _Err
        End Get
    End Property

    Public ReadOnly Property ErrorStr() As String
        Get
            ' Holds the message from DBNew_ClassWS or from a caught exception. The wrappers add it
            ' to their "2 : " and "3 : " results.
            ErrorStr = _ErrorStr
        End Get
    End Property
End Class
