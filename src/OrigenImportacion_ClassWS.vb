''' <summary>
''' Holds one origin record's fields and writes them to the Origen table as hand-built SQL text for
''' insert, update and delete. Each public operation (Agrega, Modifica, Elimina) calls a private
''' worker. The worker builds the statement from the current property values, runs it through a
''' fresh DBNew_ClassWS, and copies that object's Err and ErrorStr into _Err and _ErrorStr. Callers
''' set the properties first, then call one operation, then read the returned status string or the
''' Err and ErrorStr properties. Agrega and Modifica put their outcome as a leading number in the
''' returned string, while Elimina reports only through Err.
''' </summary>
Public Class OrigenImportacion_ClassWS

    ''' <summary>
    ''' When a record is written, integer IDs left at 0 are replaced by module-level defaults.
    ''' String fields left as Nothing or empty are written as SQL NULL, except IDOrigen, Nombre and
    ''' RazonSocial, which are always written as quoted literals.
    ''' </summary>
    Private _IDOrigen As String
    Private _IDTipoOrigen As Integer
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
    Private _IDTipoAfectacion As String
    Private _IDEstadoInterfaz As Integer
    Private _FechaHora As Date
    Private _IDCompania As String

    ''' <summary>
    ''' Error state of the most recent operation. Each worker overwrites both fields, so values from
    ''' an earlier call survive only when no worker ran, as when Modifica finds no matching row.
    ''' </summary>
    Protected _Err As Boolean
    Protected _ErrorStr As String

    Public Property IDCompania() As String
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As String)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDOrigen() As String
        Get
            IDOrigen = _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property

    Public Property IDTipoOrigen() As Integer
        Get
            IDTipoOrigen = _IDTipoOrigen
        End Get
        Set(ByVal Value As Integer)
            _IDTipoOrigen = Value
        End Set
    End Property

    Public Property IDPrioridad() As Integer
        Get
            IDPrioridad = _IDPrioridad
        End Get
        Set(ByVal Value As Integer)
            _IDPrioridad = Value
        End Set
    End Property

    Public Property IDZona() As Integer
        Get
            IDZona = _IDZona
        End Get
        Set(ByVal Value As Integer)
            _IDZona = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Nombre = _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Public Property RazonSocial() As String
        Get
            RazonSocial = _RazonSocial
        End Get
        Set(ByVal Value As String)
            _RazonSocial = Value
        End Set
    End Property

    Public Property RFC() As String
        Get
            RFC = _RFC
        End Get
        Set(ByVal Value As String)
            _RFC = Value
        End Set
    End Property

    Public Property CalleNumero() As String
        Get
            CalleNumero = _CalleNumero
        End Get
        Set(ByVal Value As String)
            _CalleNumero = Value
        End Set
    End Property

    Public Property ColoniaPoblacion() As String
        Get
            ColoniaPoblacion = _ColoniaPoblacion
        End Get
        Set(ByVal Value As String)
            _ColoniaPoblacion = Value
        End Set
    End Property

    Public Property DelegacionMunicipio() As String
        Get
            DelegacionMunicipio = _DelegacionMunicipio
        End Get
        Set(ByVal Value As String)
            _DelegacionMunicipio = Value
        End Set
    End Property

    Public Property EstadoFederativo() As String
        Get
            EstadoFederativo = _EstadoFederativo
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
            CodigoPostal = _CodigoPostal
        End Get
        Set(ByVal Value As String)
            _CodigoPostal = Value
        End Set
    End Property

    Public Property Lada() As String
        Get
            Lada = _Lada
        End Get
        Set(ByVal Value As String)
            _Lada = Value
        End Set
    End Property

    Public Property Telefono1() As String
        Get
            Telefono1 = _Telefono1
        End Get
        Set(ByVal Value As String)
            _Telefono1 = Value
        End Set
    End Property

    Public Property Telefono2() As String
        Get
            Telefono2 = _Telefono2
        End Get
        Set(ByVal Value As String)
            _Telefono2 = Value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Fax = _Fax
        End Get
        Set(ByVal Value As String)
            _Fax = Value
        End Set
    End Property

    Public Property CorreoElectronico() As String
        Get
            CorreoElectronico = _CorreoElectronico
        End Get
        Set(ByVal Value As String)
            _CorreoElectronico = Value
        End Set
    End Property

    Public Property Contacto() As String
        Get
            Contacto = _Contacto
        End Get
        Set(ByVal Value As String)
            _Contacto = Value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Observacion = _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Nota1 = _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Nota2 = _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    Public Property IDTipoAfectacion() As String
        Get
            IDTipoAfectacion = _IDTipoAfectacion
        End Get
        Set(ByVal Value As String)
            _IDTipoAfectacion = Value
        End Set
    End Property

    Public Property IDEstadoInterfaz() As Integer
        Get
            IDEstadoInterfaz = _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Public Property FechaHora() As Date
        Get
            FechaHora = _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles every single quote so that a value can sit inside a quoted SQL literal. For example,
    ''' Ab'c becomes Ab''c, which the database stores as Ab'c. Every string placed in the queries
    ''' below passes through here.
    ''' </summary>
    Private Function SqlTexto(ByVal Valor As String) As String
        SqlTexto = Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Builds the INSERT with the column list and the value list in the same order. Adding a column
    ''' means adding it to both lists at the same position, with a comma after each value and the
    ''' closing parenthesis only after IDCompania.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As New DBNew_ClassWS
        Dim Query As String
        Try

            Query = "INSERT INTO Origen(IDOrigen, IDTipoOrigen, IDPrioridad, IDZona,"
            Query = Query & " Nombre, RazonSocial, RFC, CalleNumero, ColoniaPoblacion, DelegacionMunicipio,"
            Query = Query & " EstadoFederativo, Pais, CodigoPostal, Lada, Telefono1, Telefono2, Fax,"
            Query = Query & " CorreoElectronico, Contacto, Observacion, Nota1, Nota2, IDCompania)"
            ' IDOrigen is always quoted, so Nothing or empty goes in as an empty literal, not
            ' NULL. The three integer IDs that follow use the module defaults when 0. For example,
            ' IDZona 0 writes the value of modIDZonaOrigen, while IDZona 7 writes 7.
            Query = Query & " VALUES ('" & SqlTexto(IDOrigen) & "',"
            'IDTipoOrigen
            Query = Query & IIf(IDTipoOrigen = 0, modIDTipoOrigen.ToString, IDTipoOrigen.ToString) & ","
            'IDPrioridad
            Query = Query & IIf(IDPrioridad = 0, modIDPrioridadOrigen.ToString, IDPrioridad.ToString) & ","
            'IDZona
            Query = Query & IIf(IDZona = 0, modIDZonaOrigen.ToString, IDZona.ToString) & ","

            ' Nombre and RazonSocial are always quoted, so Nothing becomes ''. The fields after
            ' them test = Nothing, which in Visual Basic is also True for an empty string, so both
            ' "" and Nothing write NULL. IIf evaluates both branches, so SqlTexto runs even when
            ' NULL is chosen.
            Query = Query & "'" & SqlTexto(Nombre) & "','" & SqlTexto(RazonSocial) & "',"
            'RFC
            Query = Query & IIf(RFC = Nothing, "NULL", "'" & SqlTexto(RFC) & "'") & ","
            'CalleNumero
            Query = Query & IIf(CalleNumero = Nothing, "NULL", "'" & SqlTexto(CalleNumero) & "'") & ","
            'ColoniaPoblacion
            Query = Query & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & SqlTexto(ColoniaPoblacion) & "'") & ","
            'DelegacionMunicipio
            Query = Query & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & SqlTexto(DelegacionMunicipio) & "'") & ","
            'EstadoFederativo
            Query = Query & IIf(EstadoFederativo = Nothing, "NULL", "'" & SqlTexto(EstadoFederativo) & "'") & ","
            'Pais
            Query = Query & IIf(Pais = Nothing, "NULL", "'" & SqlTexto(Pais) & "'") & ","
            'CodigoPostal
            Query = Query & IIf(CodigoPostal = Nothing, "NULL", "'" & SqlTexto(CodigoPostal) & "'") & ","
            'Lada
            Query = Query & IIf(Lada = Nothing, "NULL", "'" & SqlTexto(Lada) & "'") & ","
            'Telefono1
            Query = Query & IIf(Telefono1 = Nothing, "NULL", "'" & SqlTexto(Telefono1) & "'") & ","
            'Telefono2 
            Query = Query & IIf(Telefono2 = Nothing, "NULL", "'" & SqlTexto(Telefono2) & "'") & ","
            'Fax
            Query = Query & IIf(Fax = Nothing, "NULL", "'" & SqlTexto(Fax) & "'") & ","
            'CorreoElectronico
            Query = Query & IIf(CorreoElectronico = Nothing, "NULL", "'" & SqlTexto(CorreoElectronico) & "'") & ","
            'Contacto
            Query = Query & IIf(Contacto = Nothing, "NULL", "'" & SqlTexto(Contacto) & "'") & ","
            'Observacion
            Query = Query & IIf(Observacion = Nothing, "NULL", "'" & SqlTexto(Observacion) & "'") & ","
            'Nota1
            Query = Query & IIf(Nota1 = Nothing, "NULL", "'" & SqlTexto(Nota1) & "'") & ","
            'Nota2
            Query = Query & IIf(Nota2 = Nothing, "NULL", "'" & SqlTexto(Nota2) & "'") & ","
            'IDCompania
            Query = Query & IIf(IDCompania = Nothing, "NULL", "'" & SqlTexto(IDCompania) & "'") & ")"

            ' Err and ErrorStr are read from the database object after the call, so a failure it
            ' reports reaches callers without any exception being raised.
            DB.EjecutaQuery(Query)
            _Err = DB.Err
            _ErrorStr = DB.ErrorStr

        Catch ex As Exception
            ' An exception while building or running the statement is turned into the same error
            ' state instead of propagating to Agrega.
            _Err = True
            _ErrorStr = ex.Message
        End Try
        DB = Nothing
    End Sub

    ''' <summary>
    ''' Has no Try block, so an exception raised inside DBNew_ClassWS propagates to the caller of
    ''' Elimina instead of being stored in _Err.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As New DBNew_ClassWS
        Dim Query As String

        ' If IDCompania is Nothing or empty, the <> Nothing test below is False and the delete
        ' removes every row with this IDOrigen, whatever company it belongs to.
        Query = "DELETE FROM Origen WHERE IDOrigen = '" & SqlTexto(IDOrigen) & "'"
        If IDCompania <> Nothing Then Query = Query & " AND IDCompania='" & SqlTexto(IDCompania.ToString()) & "'"

        DB.EjecutaQuery(Query)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        DB = Nothing
    End Sub

    ''' <summary>
    ''' Rewrites every column except IDOrigen and IDCompania, which serve only as the row filter. A
    ''' property left at 0 or Nothing overwrites the stored value with the module default or NULL
    ''' rather than keeping what the row held.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB As New DBNew_ClassWS
        Dim Query As String
        Try
            Query = "UPDATE Origen SET"
            ' Same zero-to-default rule as the insert. IDTipoOrigen 0 writes the value of
            ' modIDTipoOrigen, and any other number is written as given.
            Query = Query + "     IDTipoOrigen       = " + IIf(IDTipoOrigen = 0, modIDTipoOrigen.ToString, IDTipoOrigen.ToString) & ","
            Query = Query + "     IDPrioridad         = " + IIf(IDPrioridad = 0, modIDPrioridadOrigen.ToString, IDPrioridad.ToString) & ","
            Query = Query + "     IDZona              = " + IIf(IDZona = 0, modIDZonaOrigen.ToString, IDZona.ToString) & ","
            Query = Query + "     Nombre              = '" & SqlTexto(Nombre) & "',"
            Query = Query + "     RazonSocial         = '" & SqlTexto(RazonSocial) & "',"
            Query = Query + "     RFC                 = " + IIf(RFC = Nothing, "NULL", "'" & SqlTexto(RFC) & "'") & ","
            Query = Query + "     CalleNumero         = " + IIf(CalleNumero = Nothing, "NULL", "'" & SqlTexto(CalleNumero) & "'") & ","
            Query = Query + "     ColoniaPoblacion    = " + IIf(ColoniaPoblacion = Nothing, "NULL", "'" & SqlTexto(ColoniaPoblacion) & "'") & ","
            Query = Query + "     DelegacionMunicipio = " + IIf(DelegacionMunicipio = Nothing, "NULL", "'" & SqlTexto(DelegacionMunicipio) & "'") & ","
            Query = Query + "     EstadoFederativo    = " + IIf(EstadoFederativo = Nothing, "NULL", "'" & SqlTexto(EstadoFederativo) & "'") & ","
            Query = Query + "     Pais                = " + IIf(Pais = Nothing, "NULL", "'" & SqlTexto(Pais) & "'") & ","
            Query = Query + "     CodigoPostal        = " + IIf(CodigoPostal = Nothing, "NULL", "'" & SqlTexto(CodigoPostal) & "'") & ","
            Query = Query + "     Lada                = " + IIf(Lada = Nothing, "NULL", "'" & SqlTexto(Lada) & "'") & ","
            Query = Query + "     Telefono1           = " + IIf(Telefono1 = Nothing, "NULL", "'" & SqlTexto(Telefono1) & "'") & ","
            Query = Query + "     Telefono2           = " + IIf(Telefono2 = Nothing, "NULL", "'" & SqlTexto(Telefono2) & "'") & ","
            Query = Query + "     Fax                 = " + IIf(Fax = Nothing, "NULL", "'" & SqlTexto(Fax) & "'") & ","
            Query = Query + "     CorreoElectronico   = " + IIf(CorreoElectronico = Nothing, "NULL", "'" & SqlTexto(CorreoElectronico) & "'") & ","
            Query = Query + "     Contacto            = " + IIf(Contacto = Nothing, "NULL", "'" & SqlTexto(Contacto) & "'") & ","
            Query = Query + "     Observacion         = " + IIf(Observacion = Nothing, "NULL", "'" & SqlTexto(Observacion) & "'") & ","
            Query = Query + "     Nota1               = " + IIf(Nota1 = Nothing, "NULL", "'" & SqlTexto(Nota1) & "'") & ","
            ' Nota2 is the last SET item, so it has no trailing comma before the WHERE clause.
            Query = Query + "     Nota2               = " + IIf(Nota2 = Nothing, "NULL", "'" & SqlTexto(Nota2) & "'")
            Query = Query + " WHERE IDOrigen = '" & SqlTexto(IDOrigen) & "'"

            ' Without IDCompania, the update matches every row with this IDOrigen.
            If IDCompania <> Nothing Then
                Query = Query & " AND IDCompania='" & SqlTexto(IDCompania.ToString()) & "'"
            End If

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
    ''' Returns "1" on success. On failure, it reports through ErrorInterfaz and then checks whether
    ''' a row with this IDOrigen exists. It returns "2 : " plus the error text if the row is there,
    ''' and "3 : " plus the error text if not.
    ''' </summary>
    Public Function Agrega() As String
        Dim DB As DBNew_ClassWS
        Dim Query As String = ""
        Agrega = ""

        ' _Agrega sets _Err before the test below, so Err here describes this insert only.
        _Agrega()
        If Err Then
            Call ErrorInterfaz(6, ErrorStr + " : IDOrigen : " & IDOrigen.ToString, True)
            DB = New DBNew_ClassWS
            ' Reads the key back with NOLOCK, and the result decides between code 2 and code 3.
            ' For example, if inserting IDOrigen A1 fails and this SELECT returns A1, the result
            ' is "2 : " followed by the database message.
            Query = "SELECT IDOrigen FROM Origen(NOLOCK)WHERE IDOrigen='" & SqlTexto(IDOrigen.ToString) & "';"
            DB.ObtienePrimerUltimoDato(Query)
            If IDOrigen = DB.PrimerValorConsulta Then
                Agrega = "2 : " & ErrorStr
            Else
                Agrega = "3 : " & ErrorStr
            End If
        Else
            Agrega = "1"
        End If
        DB = Nothing
    End Function

    ''' <summary>
    ''' Always returns "0", whether or not the delete succeeded or matched any row. Callers must
    ''' read Err and ErrorStr to learn the outcome.
    ''' </summary>
    Public Function Elimina() As String
        _Elimina()
        Elimina = "0"
    End Function

    ''' <summary>
    ''' Confirms the row exists before updating. Returns "2 : No existe" when the lookup does not
    ''' give back IDOrigen, and "1" when the update runs without error. Otherwise it returns "3 : "
    ''' plus the error text, after also calling ErrorInterfaz.
    ''' </summary>
    Public Function Modifica() As String
        Dim DB As DBNew_ClassWS
        Dim Query As String = ""
        Modifica = ""

        'Verificamos que exista
        Query = "SELECT IDOrigen FROM Origen(NOLOCK)WHERE IDOrigen='" & SqlTexto(IDOrigen.ToString) & "';"
        DB = New DBNew_ClassWS
        DB.ObtienePrimerUltimoDato(Query)
        ' The existence check filters by IDOrigen only, whatever IDCompania holds. The company
        ' filter applies only inside _Modifica.
        If IDOrigen = DB.PrimerValorConsulta Then
            _Modifica()
            If Not Err Then
                Modifica = "1"
            Else
                Call ErrorInterfaz(6, ErrorStr + " : IDOrigen : " & IDOrigen.ToString, True)
                Modifica = "3 : " & ErrorStr
            End If
        Else
            ' On this path no worker runs, so Err and ErrorStr keep whatever values an earlier
            ' operation on this instance left.
            Modifica = "2 : No existe"
        End If
        DB = Nothing
    End Function

    ''' <summary>
    ''' Reflects only the last worker that ran, so read it right after the operation it should
    ''' describe.
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            Err = _Err
        End Get
    End Property

    ''' <summary>
    ''' Holds the database or exception message paired with Err. Agrega and Modifica also copy it
    ''' into their returned status string after the code.
    ''' </summary>
    Public ReadOnly Property ErrorStr() As String
        Get
            ErrorStr = _ErrorStr
        End Get
    End Property

End Class
