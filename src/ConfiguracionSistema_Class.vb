' Maps one row of the ConfiguracionSistema table, keyed by IDSistema, onto properties, and reads
' and writes that row with SQL text built by string concatenation. The statements run through the
' late-bound object returned by TipoDB. Agrega, Modifica and Elimina send the current property
' values; the select methods return DataSets joined with Sistema for its Nombre; SeleccionaProceso
' copies the keyed row back into the properties. Setting Comando before any call routes every
' statement through that command, so several objects can share one transaction, as CambioSemaforo
' does to claim the processor flag while holding the row. Every database call copies the DB
' object's Err and ErrorStr into the inherited _Err and _ErrorStr, so callers check Err after each
' step.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Public Class ConfiguracionSistema_Class
    Inherits EntidadGenerica_Class

#Region "Propiedades"
    ''' <summary>
    ''' Command object supplied by the caller. Once it is set, each statement is passed to
    ''' EjecutaDB, SeleccionaDB or SeleccionaDBRB together with it, instead of running on its own.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True the first time Comando is assigned, and nothing in this class sets it back, so
    ''' an instance bound to a transaction keeps using that command for every later call.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' The key used in every WHERE clause of this class and in the join with Sistema.
    ''' </summary>
    Private _IDSistema As Int32
    Private _DiasVigenciaPassword As Int32
    Private _AnioInicioCalendario As Int32
    Private _MaxAnioCalendario As Int32
    Private _PaginacionMinima1 As Int32
    Private _PaginacionMinima2 As Int32
    Private _PaginacionMaxima As Int32
    Private _NumeroDecimales As Int32
    Private _MenuAyuda As String
    Private _TiempoProcesadorAutomatico As Double
    Private _TiempoDepuradorResurtido As Double
    Private _SemaforoProcesadorAutomatico As Int32
    Private _TiempoTareasSurtidoAutomatico As Double
    Private _DepuraResurtidoConSurtido As String
    Private _HoraCancelacionVencidos As Date
    Private _RutaEtiqueta As String
    Private _RutaTipoTransporte As String
    Private _ArchivoTipoTransporte As String
    Private _RutaInterfazConfig As String
    Private _Proyecto As String
    Private _ServidorSMTP As String
    Private _PuertoSMTP As String
    Private _UsuarioSMTP As String
    Private _PasswordSMTP As String
    Private _CorreoElectronico As String
    Private _NombreSistema As String

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning any value switches the instance to transactional mode, Nothing included.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDSistema() As Int32
        Get
            Return _IDSistema
        End Get
        Set(ByVal Value As Int32)
            _IDSistema = Value
        End Set
    End Property

    Public Property DiasVigenciaPassword() As Int32
        Get
            Return _DiasVigenciaPassword
        End Get
        Set(ByVal Value As Int32)
            _DiasVigenciaPassword = Value
        End Set
    End Property

    Public Property AnioInicioCalendario() As Int32
        Get
            Return _AnioInicioCalendario
        End Get
        Set(ByVal Value As Int32)
            _AnioInicioCalendario = Value
        End Set
    End Property

    Public Property MaxAnioCalendario() As Int32
        Get
            Return _MaxAnioCalendario
        End Get
        Set(ByVal Value As Int32)
            _MaxAnioCalendario = Value
        End Set
    End Property

    Public Property PaginacionMinima1() As Int32
        Get
            Return _PaginacionMinima1
        End Get
        Set(ByVal Value As Int32)
            _PaginacionMinima1 = Value
        End Set
    End Property

    Public Property PaginacionMinima2() As Int32
        Get
            Return _PaginacionMinima2
        End Get
        Set(ByVal Value As Int32)
            _PaginacionMinima2 = Value
        End Set
    End Property

    Public Property PaginacionMaxima() As Int32
        Get
            Return _PaginacionMaxima
        End Get
        Set(ByVal Value As Int32)
            _PaginacionMaxima = Value
        End Set
    End Property

    Public Property NumeroDecimales() As Int32
        Get
            Return _NumeroDecimales
        End Get
        Set(ByVal Value As Int32)
            _NumeroDecimales = Value
        End Set
    End Property

    Public Property MenuAyuda() As String
        Get
            Return _MenuAyuda
        End Get
        Set(ByVal Value As String)
            _MenuAyuda = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Decimal but held in a Double field. Option Strict Off lets the implicit
    ''' conversions on get and set compile, so the values pass through Double precision.
    ''' </summary>
    Public Property TiempoProcesadorAutomatico() As Decimal
        Get
            Return _TiempoProcesadorAutomatico
        End Get
        Set(ByVal Value As Decimal)
            _TiempoProcesadorAutomatico = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same Decimal-over-Double arrangement as TiempoProcesadorAutomatico.
    ''' </summary>
    Public Property TiempoDepuradorResurtido() As Decimal
        Get
            Return _TiempoDepuradorResurtido
        End Get
        Set(ByVal Value As Decimal)
            _TiempoDepuradorResurtido = Value
        End Set
    End Property

    ''' <summary>
    ''' CambioSemaforo compares this value with the Semaforo enum. It treats 0 (Siga) as free to
    ''' claim and any other value as a processor already running.
    ''' </summary>
    Public Property SemaforoProcesadorAutomatico() As Int32
        Get
            Return _SemaforoProcesadorAutomatico
        End Get
        Set(ByVal Value As Int32)
            _SemaforoProcesadorAutomatico = Value
        End Set
    End Property

    Public Property TiempoTareasSurtidoAutomatico() As Double
        Get
            Return _TiempoTareasSurtidoAutomatico
        End Get
        Set(ByVal Value As Double)
            _TiempoTareasSurtidoAutomatico = Value
        End Set
    End Property

    Public Property DepuraResurtidoConSurtido() As String
        Get
            Return _DepuraResurtidoConSurtido
        End Get
        Set(ByVal Value As String)
            _DepuraResurtidoConSurtido = Value
        End Set
    End Property
    Public Property HoraCancelacionVencidos() As Date
        Get
            Return _HoraCancelacionVencidos
        End Get
        Set(ByVal Value As Date)
            _HoraCancelacionVencidos = Value
        End Set
    End Property
    Public Property RutaEtiqueta() As String
        Get
            Return _RutaEtiqueta
        End Get
        Set(ByVal Value As String)
            _RutaEtiqueta = Value
        End Set
    End Property
    Public Property RutaTipoTransporte() As String
        Get
            Return _RutaTipoTransporte
        End Get
        Set(ByVal Value As String)
            _RutaTipoTransporte = Value
        End Set
    End Property
    Public Property ArchivoTipoTransporte() As String
        Get
            Return _ArchivoTipoTransporte
        End Get
        Set(ByVal Value As String)
            _ArchivoTipoTransporte = Value
        End Set
    End Property
    Public Property RutaInterfazConfig() As String
        Get
            Return _RutaInterfazConfig
        End Get
        Set(ByVal Value As String)
            _RutaInterfazConfig = Value
        End Set
    End Property
    Public Property Proyecto() As String
        Get
            Return _Proyecto
        End Get
        Set(ByVal Value As String)
            _Proyecto = Value
        End Set
    End Property
    Public Property ServidorSMTP() As String
        Get
            Return _ServidorSMTP
        End Get
        Set(ByVal Value As String)
            _ServidorSMTP = Value
        End Set
    End Property
    Public Property PuertoSMTP() As String
        Get
            Return _PuertoSMTP
        End Get
        Set(ByVal Value As String)
            _PuertoSMTP = Value
        End Set
    End Property
    Public Property UsuarioSMTP() As String
        Get
            Return _UsuarioSMTP
        End Get
        Set(ByVal Value As String)
            _UsuarioSMTP = Value
        End Set
    End Property
    Public Property PasswordSMTP() As String
        Get
            Return _PasswordSMTP
        End Get
        Set(ByVal Value As String)
            _PasswordSMTP = Value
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
    ''' <summary>
    ''' Read-only because the value comes from the joined Sistema table. Only _SeleccionaProceso
    ''' fills it, and no insert or update writes it.
    ''' </summary>
    Public ReadOnly Property NombreSistema() As String
        Get
            Return _NombreSistema
        End Get
    End Property
#End Region

#Region "Comandos"
    'Escapa un valor de texto para la cadena SQL
    Private Function _Texto(ByVal Valor As String) As String
        ' Doubles each single quote so the value can sit inside a quoted SQL literal; for example,
        ' a'b becomes a''b. Callers add the surrounding quotes themselves.
        Return Replace(Valor, "'", "''")
    End Function

    'Acepta solo valores numericos para la cadena SQL
    Private Function _Numero(ByVal Valor As String) As String
        ' IsNumeric decides the result. "12" passes through unchanged, while "abc" or an empty
        ' value becomes the literal NULL, so an equality filter compares against NULL instead of
        ' producing broken SQL text.
        If IsNumeric(Valor) Then Return Valor
        Return "NULL"
    End Function

    'Acepta solo un nombre de columna y una direccion ASC/DESC para el ORDER BY
    Private Function _OrdenValido() As Boolean
        ' An identifier is either a bracketed name that may contain spaces, such as [Nombre
        ' Sistema], or a plain name that starts with a letter or underscore.
        Dim sIdentificador As String = "(\[[A-Za-z_][A-Za-z0-9_ ]*\]|[A-Za-z_][A-Za-z0-9_]*)"
        ' CampoOrdena may carry one qualifier, so "CS.IDSistema" and "S.[Nombre]" pass, while
        ' "IDSistema, Nombre" fails on the comma. TipoOrdena must be ASC or DESC in any letter
        ' case, and surrounding spaces are allowed.
        Return Regex.IsMatch(CStr(CampoOrdena), "^\s*(" & sIdentificador & "\.)?" & sIdentificador & "\s*$") AndAlso _
               Regex.IsMatch(CStr(TipoOrdena), "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)
    End Function

    'Inserta registro
    Private Sub _Agrega()
        Dim DB As Object
        Dim sSQL As String
        Dim sValores As String

        ' TipoDB receives the connection setting name. The returned object is late-bound, so
        ' EjecutaDB, Err and ErrorStr are resolved at run time, which Option Strict Off permits.
        DB = TipoDB("strConnSQL")
        ' Inserta el registro
        sSQL = "INSERT INTO ConfiguracionSistema " & _
                "(IDSistema,DiasVigenciaPassword,AnioInicioCalendario,MaxAnioCalendario," & _
                " PaginacionMinima1,PaginacionMinima2,PaginacionMaxima,NumeroDecimales,MenuAyuda," & _
                " TiempoProcesadorAutomatico,TiempoDepuradorResurtido,SemaforoProcesadorAutomatico,TiempoTareasSurtidoAutomatico," & _
                " DepuraResurtidoConSurtido,HoraCancelacionVencidos,RutaEtiqueta,RutaTipoTransporte," & _
                " ArchivoTipoTransporte, RutaInterfazConfig, Proyecto,ServidorSMTP,PuertoSMTP,UsuarioSMTP,PasswordSMTP,CorreoElectronico)" & _
                " VALUES ("
        ' Values must follow the column list above in the same order. Each line ends with the
        ' separator for the next value, so a line ending in ,' opens the quote that the next text
        ' value closes.
        sValores = IDSistema.ToString & ","
        sValores &= DiasVigenciaPassword.ToString & ","
        sValores &= AnioInicioCalendario.ToString & ","
        sValores &= MaxAnioCalendario.ToString & ","
        sValores &= PaginacionMinima1.ToString & ","
        sValores &= PaginacionMinima2.ToString & ","
        sValores &= PaginacionMaxima.ToString & ","
        sValores &= NumeroDecimales.ToString & ",'"
        ' MenuAyuda and DepuraResurtidoConSurtido pass through ToString before escaping; the other
        ' text fields are escaped directly.
        sValores &= _Texto(MenuAyuda.ToString) & "',"
        sValores &= TiempoProcesadorAutomatico.ToString & ","
        sValores &= TiempoDepuradorResurtido.ToString & ","
        sValores &= SemaforoProcesadorAutomatico.ToString & ","
        sValores &= TiempoTareasSurtidoAutomatico.ToString & ",'"
        sValores &= _Texto(DepuraResurtidoConSurtido.ToString) & "',"
        ' No quotes are added around FormateaFechaHora's result, so its output goes into the
        ' statement exactly as returned.
        sValores &= FormateaFechaHora(HoraCancelacionVencidos) & ",'"
        sValores &= _Texto(RutaEtiqueta) & "','"
        sValores &= _Texto(RutaTipoTransporte) & "','"
        sValores &= _Texto(ArchivoTipoTransporte) & "','"
        sValores &= _Texto(RutaInterfazConfig) & "','"
        sValores &= _Texto(Proyecto) & "','"
        sValores &= _Texto(ServidorSMTP) & "','"
        sValores &= _Texto(PuertoSMTP) & "','"
        sValores &= _Texto(UsuarioSMTP) & "','"
        sValores &= _Texto(PasswordSMTP) & "','"
        sValores &= _Texto(CorreoElectronico) & "')"

        sSQL &= sValores
        ' With a command set, the insert joins the caller's transaction and is committed or rolled
        ' back by whoever owns it. Otherwise EjecutaDB runs it alone.
        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If
        ' The error state is copied after every execution and overwrites any earlier error on this
        ' instance.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    'Elimina un registro
    Private Sub _Elimina()
        Dim DB As Object
        Dim sSQL As String

        DB = TipoDB("strConnSQL")

        ' Removes only the row of the current IDSistema; an ID with no row affects nothing.
        sSQL = "DELETE FROM ConfiguracionSistema" & _
                " WHERE IDSistema = " & IDSistema.ToString

        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    'Modifica el registro
    Private Sub _Modifica()
        Dim DB As Object
        Dim sSQL As String

        DB = TipoDB("strConnSQL")

        ' Rewrites every column except the key from the current properties. If only some values
        ' change, load the row with SeleccionaProceso first, or the other columns are overwritten
        ' with whatever this instance holds.
        sSQL = "UPDATE ConfiguracionSistema SET " & _
               " DiasVigenciaPassword = " & DiasVigenciaPassword.ToString & "," & _
               " AnioInicioCalendario = " & AnioInicioCalendario.ToString & "," & _
               " MaxAnioCalendario = " & MaxAnioCalendario.ToString & "," & _
               " PaginacionMinima1 = " & PaginacionMinima1.ToString & "," & _
               " PaginacionMinima2 = " & PaginacionMinima2.ToString & "," & _
               " PaginacionMaxima = " & PaginacionMaxima.ToString & "," & _
               " NumeroDecimales = " & NumeroDecimales.ToString & "," & _
               " MenuAyuda = '" & _Texto(MenuAyuda) & "'," & _
               " TiempoProcesadorAutomatico = " & TiempoProcesadorAutomatico.ToString & "," & _
               " TiempoDepuradorResurtido = " & TiempoDepuradorResurtido.ToString & "," & _
               " SemaforoProcesadorAutomatico = " & SemaforoProcesadorAutomatico.ToString & "," & _
               " TiempoTareasSurtidoAutomatico = " & TiempoTareasSurtidoAutomatico.ToString & "," & _
               " DepuraResurtidoConSurtido = '" & _Texto(DepuraResurtidoConSurtido.ToString) & "'," & _
               " HoraCancelacionVencidos = " & FormateaFechaHora(HoraCancelacionVencidos) & "," & _
               " RutaEtiqueta = '" & _Texto(RutaEtiqueta) & "'," & _
               " RutaTipoTransporte = '" & _Texto(RutaTipoTransporte) & "'," & _
               " ArchivoTipoTransporte = '" & _Texto(ArchivoTipoTransporte) & "'," & _
               " RutaInterfazConfig = '" & _Texto(RutaInterfazConfig) & "'," & _
               " Proyecto = '" & _Texto(Proyecto) & "'," & _
               " ServidorSMTP = '" & _Texto(ServidorSMTP) & "'," & _
               " PuertoSMTP = '" & _Texto(PuertoSMTP) & "'," & _
               " UsuarioSMTP = '" & _Texto(UsuarioSMTP) & "'," & _
               " PasswordSMTP = '" & _Texto(PasswordSMTP) & "'," & _
               " CorreoElectronico = '" & _Texto(CorreoElectronico) & "'" & _
               " WHERE IDSistema = " & IDSistema.ToString

        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub


    ''' <summary>
    ''' Builds the UPDATE for the two partial modifications. A TipoMod outside both cases leaves
    ''' only the UPDATE ... SET prefix.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModificacion) As String
        Dim sSQL As String = "UPDATE ConfiguracionSistema SET "
        Select Case TipoMod
            Case TipoModificacion.ApartaSemaforo
                ' Setting the column to itself changes no data. Inside a transaction, however, the
                ' update makes the database hold a write lock on the row until commit or rollback,
                ' so a second caller's identical update waits here.
                sSQL &= " SemaforoProcesadorAutomatico = SemaforoProcesadorAutomatico"
                sSQL &= " WHERE IDSistema= " & Me.IDSistema.ToString
            Case TipoModificacion.SemaforoProcesadorAutomatico
                ' Writes only the flag and leaves the other columns as stored.
                sSQL &= " SemaforoProcesadorAutomatico = " & Me.SemaforoProcesadorAutomatico.ToString
                sSQL &= " WHERE IDSistema= " & Me.IDSistema.ToString
        End Select
        Return sSQL
    End Function

    ''' <summary>
    ''' Overload of _Modifica for the partial updates, with the same execution path and error
    ''' copying as the full update.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim DB As Object
        Dim sSQL As String = _CreaCadenaModificacion(TipoMod)
        DB = TipoDB("strConnSQL")

        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    'Selecciona un grupo de registros (tabla completa)
    Private Function _Selecciona() As DataSet
        Dim DB As Object
        Dim sSQL As String
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")

        ' The inner join returns only configuration rows whose IDSistema also exists in Sistema,
        ' and it supplies NombreSistema from that table.
        sSQL = "SELECT CS.IDSistema, S.Nombre AS NombreSistema, CS.DiasVigenciaPassword, CS.AnioInicioCalendario, CS.MaxAnioCalendario, CS.PaginacionMinima1, "
        sSQL &= " CS.PaginacionMinima2, CS.PaginacionMaxima, CS.NumeroDecimales, CS.MenuAyuda, CS.TiempoProcesadorAutomatico, CS.TiempoDepuradorResurtido, "
        sSQL &= " CS.SemaforoProcesadorAutomatico, CS.TiempoTareasSurtidoAutomatico, CS.DepuraResurtidoConSurtido, CS.HoraCancelacionVencidos, CS.RutaEtiqueta, "
        sSQL &= " CS.RutaTipoTransporte, CS.ArchivoTipoTransporte, CS.RutaInterfazConfig, CS.Proyecto, CS.ServidorSMTP, CS.PuertoSMTP, CS.UsuarioSMTP, CS.PasswordSMTP, "
        sSQL &= " CS.CorreoElectronico"
        sSQL &= " FROM ConfiguracionSistema AS CS INNER JOIN"
        sSQL &= " Sistema AS S ON CS.IDSistema = S.IDSistema"

        ' Custom ordering is used only when CampoOrdena and TipoOrdena are both set and pass
        ' _OrdenValido; otherwise rows come back ordered by CS.IDSistema.
        If CampoOrdena = Nothing OrElse TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            sSQL &= " ORDER BY CS.IDSistema"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            ' Passing Comando runs the read on the caller's transaction, so it sees changes made
            ' earlier in that same transaction.
            DS = DB.SeleccionaDB(sSQL, "ConfiguracionSistema", Comando)
        Else
            DS = DB.SeleccionaDB(sSQL, "ConfiguracionSistema")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    'Selecciona un registro por llave primaria
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object
        Dim sSQL As String
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")

        sSQL = "SELECT CS.IDSistema, S.Nombre AS NombreSistema, CS.DiasVigenciaPassword, CS.AnioInicioCalendario, CS.MaxAnioCalendario, CS.PaginacionMinima1, "
        sSQL &= " CS.PaginacionMinima2, CS.PaginacionMaxima, CS.NumeroDecimales, CS.MenuAyuda, CS.TiempoProcesadorAutomatico, CS.TiempoDepuradorResurtido, "
        sSQL &= " CS.SemaforoProcesadorAutomatico, CS.TiempoTareasSurtidoAutomatico, CS.DepuraResurtidoConSurtido, CS.HoraCancelacionVencidos, CS.RutaEtiqueta, "
        sSQL &= " CS.RutaTipoTransporte, CS.ArchivoTipoTransporte, CS.RutaInterfazConfig, CS.Proyecto, CS.ServidorSMTP, CS.PuertoSMTP, CS.UsuarioSMTP, CS.PasswordSMTP, "
        sSQL &= " CS.CorreoElectronico"
        sSQL &= " FROM ConfiguracionSistema AS CS INNER JOIN Sistema AS S ON CS.IDSistema = S.IDSistema"
        ' An ID with no row, or whose Sistema row is missing, yields an empty table, which
        ' _SeleccionaProceso turns into an error.
        sSQL &= " WHERE  CS.IDSistema = " & IDSistema.ToString()

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(sSQL, "ConfiguracionSistema", Comando)
        Else
            DS = DB.SeleccionaDB(sSQL, "ConfiguracionSistema")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function
    ''' <summary>
    ''' Filters by one field chosen through CampoBusca, with the value taken from ValorBusca.
    ''' Neither is declared in this class, so the caller must fill both before calling.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object
        Dim sSQL As String
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")

        sSQL = "SELECT CS.IDSistema, S.Nombre AS NombreSistema, CS.DiasVigenciaPassword, CS.AnioInicioCalendario, CS.MaxAnioCalendario, CS.PaginacionMinima1, "
        sSQL &= " CS.PaginacionMinima2, CS.PaginacionMaxima, CS.NumeroDecimales, CS.MenuAyuda, CS.TiempoProcesadorAutomatico, CS.TiempoDepuradorResurtido, "
        sSQL &= " CS.SemaforoProcesadorAutomatico, CS.TiempoTareasSurtidoAutomatico, CS.DepuraResurtidoConSurtido, CS.HoraCancelacionVencidos, CS.RutaEtiqueta, "
        sSQL &= " CS.RutaTipoTransporte, CS.ArchivoTipoTransporte, CS.RutaInterfazConfig, CS.Proyecto, CS.ServidorSMTP, CS.PuertoSMTP, CS.UsuarioSMTP, CS.PasswordSMTP, "
        sSQL &= " CS.CorreoElectronico"
        sSQL &= " FROM ConfiguracionSistema AS CS INNER JOIN Sistema AS S ON CS.IDSistema = S.IDSistema"
        ' WHERE 1 = 1 lets each optional filter below begin with AND.
        sSQL &= " WHERE 1 = 1"

        ' CampoBusca is the name produced by _ComboSeleccion. A name not listed here, Nothing
        ' included, adds no filter, and the search returns every row.
        Select Case CampoBusca
            Case "IDSistema"
                ' Numeric fields go through _Numero, so a ValorBusca of "7" gives CS.IDSistema =
                ' 7.
                sSQL &= " AND CS.IDSistema = " & _Numero(ValorBusca)
            Case "Sistema"
                ' Text fields match by prefix, so a ValorBusca of "Alm" gives S.Nombre LIKE
                ' 'Alm%'.
                sSQL &= " AND S.Nombre LIKE '" & _Texto(ValorBusca) & "%'"
            Case "DiasVigenciaPassword"
                sSQL &= " AND DiasVigenciaPassword = " & _Numero(ValorBusca)
            Case "AnioInicioCalendario"
                sSQL &= " AND AnioInicioCalendario = " & _Numero(ValorBusca)
            Case "MaxAnioCalendario"
                sSQL &= " AND MaxAnioCalendario = " & _Numero(ValorBusca)
            Case "PaginacionMinima1"
                sSQL &= " AND PaginacionMinima1 = " & _Numero(ValorBusca)
            Case "PaginacionMinima2"
                sSQL &= " AND PaginacionMinima2 = " & _Numero(ValorBusca)
            Case "PaginacionMaxima"
                sSQL &= " AND PaginacionMaxima = " & _Numero(ValorBusca)
            Case "NumeroDecimales"
                sSQL &= " AND NumeroDecimales = " & _Numero(ValorBusca)
            Case "MenuAyuda"
                sSQL &= " AND MenuAyuda LIKE '" & _Texto(ValorBusca) & "%'"
            Case "TiempoProcesadorAutomatico"
                sSQL &= " AND TiempoProcesadorAutomatico = " & _Numero(ValorBusca)
            Case "TiempoDepuradorResurtido"
                sSQL &= " AND TiempoDepuradorResurtido = " & _Numero(ValorBusca)
            Case "SemaforoProcesadorAutomatico"
                sSQL &= " AND SemaforoProcesadorAutomatico = " & _Numero(ValorBusca)
        End Select

        If CampoOrdena = Nothing OrElse TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            sSQL &= " ORDER BY CS.IDSistema"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(sSQL, "ConfiguracionSistema", Comando)
        Else
            DS = DB.SeleccionaDB(sSQL, "ConfiguracionSistema")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Unlike _SeleccionaBusca, this method filters on the IDSistema property rather than on
    ''' CampoBusca and ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        ' Selecciona la configuracion del sistema reduciendo el resultado buscando en el, puede ser un sistema en particular
        ' o todos
        Dim DB As Object
        Dim sSQL As String
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")

        sSQL = "SELECT CS.IDSistema, S.Nombre AS NombreSistema, CS.DiasVigenciaPassword, CS.AnioInicioCalendario, CS.MaxAnioCalendario, CS.PaginacionMinima1, "
        sSQL &= " CS.PaginacionMinima2, CS.PaginacionMaxima, CS.NumeroDecimales, CS.MenuAyuda, CS.TiempoProcesadorAutomatico, CS.TiempoDepuradorResurtido, "
        sSQL &= " CS.SemaforoProcesadorAutomatico, CS.TiempoTareasSurtidoAutomatico, CS.DepuraResurtidoConSurtido, CS.HoraCancelacionVencidos, CS.RutaEtiqueta, "
        sSQL &= " CS.RutaTipoTransporte, CS.ArchivoTipoTransporte, CS.RutaInterfazConfig, CS.Proyecto, CS.ServidorSMTP, CS.PuertoSMTP, CS.UsuarioSMTP, CS.PasswordSMTP, "
        sSQL &= " CS.CorreoElectronico"
        sSQL &= " FROM ConfiguracionSistema AS CS INNER JOIN Sistema AS S ON CS.IDSistema = S.IDSistema"
        sSQL &= " WHERE 1 = 1"

        ' IDSistema 0, the Int32 default, adds no filter and returns every system's configuration;
        ' any other value narrows the result to that system.
        If IDSistema <> 0 Then sSQL &= " AND CS.IDsistema = " & IDSistema.ToString

        If CampoOrdena = Nothing OrElse TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            ' The unqualified IDSistema here resolves to the CS.IDSistema column in the select
            ' list.
            sSQL &= " ORDER BY IDSistema"
        Else
            sSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(sSQL, "ConfiguracionSistema", Comando)
        Else
            DS = DB.SeleccionaDB(sSQL, "ConfiguracionSistema")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Turns a TipoBusqueda value into the CampoBusca name that _SeleccionaBusca switches on; for
    ''' example, 1 gives "Sistema". An integer outside the enum leaves CadenaSeleccion as Nothing,
    ''' which _SeleccionaBusca treats as no filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Int32) As String
        Dim CadenaSeleccion As String
        Select Case Seleccion
            Case TipoBusqueda.IDSistema
                CadenaSeleccion = "IDSistema"
            Case TipoBusqueda.Sistema
                CadenaSeleccion = "Sistema"
            Case TipoBusqueda.DiasVigenciaPassword
                CadenaSeleccion = "DiasVigenciaPassword"
            Case TipoBusqueda.AnioInicioCalendario
                CadenaSeleccion = "AnioInicioCalendario"
            Case TipoBusqueda.MaxAnioCalendario
                CadenaSeleccion = "MaxAnioCalendario"
            Case TipoBusqueda.PaginacionMinima1
                CadenaSeleccion = "PaginacionMinima1"
            Case TipoBusqueda.PaginacionMinima2
                CadenaSeleccion = "PaginacionMinima2"
            Case TipoBusqueda.PaginacionMaxima
                CadenaSeleccion = "PaginacionMaxima"
            Case TipoBusqueda.NumeroDecimales
                CadenaSeleccion = "NumeroDecimales"
            Case TipoBusqueda.MenuAyuda
                CadenaSeleccion = "MenuAyuda"
            Case TipoBusqueda.TiempoProcesadorAutomatico
                CadenaSeleccion = "TiempoProcesadorAutomatico"
            Case TipoBusqueda.TiempoDepuradorResurtido
                CadenaSeleccion = "TiempoDepuradorResurtido"
            Case TipoBusqueda.SemaforoProcesadorAutomatico
                CadenaSeleccion = "SemaforoProcesadorAutomatico"
        End Select

        Return CadenaSeleccion
    End Function


#Region "Transacciones de Base de Datos"
    ''' <summary>
    ''' Rolls back the shared transaction object. An exception, or the object's own Err flag, is
    ''' recorded in this instance's error state and is not rethrown.
    ''' </summary>
    Private Sub _Rollback(ByVal TransaccionDB As Object)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        Finally
            If TransaccionDB.Err Then
                _Err = True
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Commits the transaction. If the transaction object reports an error afterwards, it is rolled
    ''' back, and its ErrorStr replaces any message set by the catch or by _Rollback.
    ''' </summary>
    Private Sub _Procesa(ByVal TransaccionDB As Object)
        Try
            TransaccionDB.commit()
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        Finally
            If TransaccionDB.Err Then
                ' Regresa a su valor original
                _Rollback(TransaccionDB)
                _Err = True
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End Try
    End Sub
#End Region

    Private Sub _SeleccionaProceso()
        Dim DS As DataSet
        Dim DT As DataTable

        ' Reads the row for the current IDSistema and copies its columns into the properties. When
        ' the read fails, nothing is copied and the DB error stays in Err.
        DS = _SeleccionaLlave()
        If Not _Err Then
            DT = DS.Tables(0)

            If DT.Rows.Count > 0 Then
                ' Writes the field directly because NombreSistema has no setter.
                Me._NombreSistema = DT.Rows(0).Item("NombreSistema")
                Me.DiasVigenciaPassword = DT.Rows(0).Item("DiasVigenciaPassword")
                Me.AnioInicioCalendario = DT.Rows(0).Item("AnioInicioCalendario")
                Me.MaxAnioCalendario = DT.Rows(0).Item("MaxAnioCalendario")
                Me.PaginacionMinima1 = DT.Rows(0).Item("PaginacionMinima1")
                Me.PaginacionMinima2 = DT.Rows(0).Item("PaginacionMinima2")
                Me.PaginacionMaxima = DT.Rows(0).Item("PaginacionMaxima")
                Me.NumeroDecimales = DT.Rows(0).Item("NumeroDecimales")
                Me.MenuAyuda = DT.Rows(0).Item("MenuAyuda")
                Me.TiempoProcesadorAutomatico = DT.Rows(0).Item("TiempoProcesadorAutomatico")
                Me.TiempoDepuradorResurtido = DT.Rows(0).Item("TiempoDepuradorResurtido")
                Me.SemaforoProcesadorAutomatico = DT.Rows(0).Item("SemaforoProcesadorAutomatico")
                Me.TiempoTareasSurtidoAutomatico = DT.Rows(0).Item("TiempoTareasSurtidoAutomatico")
                Me.DepuraResurtidoConSurtido = DT.Rows(0).Item("DepuraResurtidoConSurtido")
                Me.HoraCancelacionVencidos = DT.Rows(0).Item("HoraCancelacionVencidos")
                Me.RutaEtiqueta = DT.Rows(0).Item("RutaEtiqueta")
                Me.RutaTipoTransporte = DT.Rows(0).Item("RutaTipoTransporte")
                Me.ArchivoTipoTransporte = DT.Rows(0).Item("ArchivoTipoTransporte")
                Me.RutaInterfazConfig = DT.Rows(0).Item("RutaInterfazConfig")
                Me.Proyecto = DT.Rows(0).Item("Proyecto")
                Me.ServidorSMTP = DT.Rows(0).Item("ServidorSMTP")
                Me.PuertoSMTP = DT.Rows(0).Item("PuertoSMTP")
                Me.UsuarioSMTP = DT.Rows(0).Item("UsuarioSMTP")
                Me.PasswordSMTP = DT.Rows(0).Item("PasswordSMTP")
                Me.CorreoElectronico = DT.Rows(0).Item("CorreoElectronico")
            Else
                ' A missing row is turned into an error, so callers such as the Valor functions
                ' fall back to their defaults.
                _Err = True
                _ErrorStr = "Falta información en la entidad Configuración sistema para el IDSistema " & IDSistema.ToString
            End If
        End If

        ' DS and DT are released here on every path through the method.
        If DS IsNot Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If DT IsNot Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs the same keyed query as _SeleccionaLlave, but through the DB object's SeleccionaDBRB.
    ''' </summary>
    Private Function _SeleccionaLlaveRB() As DataSet
        Dim DB As Object
        Dim sSQL As String
        Dim DS As DataSet

        DB = TipoDB("strConnSQL")

        sSQL = "SELECT  CS.IDSistema, S.Nombre AS NombreSistema, CS.DiasVigenciaPassword, CS.AnioInicioCalendario, CS.MaxAnioCalendario, CS.PaginacionMinima1, "
        sSQL &= " CS.PaginacionMinima2, CS.PaginacionMaxima, CS.NumeroDecimales, CS.MenuAyuda, CS.TiempoProcesadorAutomatico, CS.TiempoDepuradorResurtido, "
        sSQL &= " CS.SemaforoProcesadorAutomatico, CS.TiempoTareasSurtidoAutomatico, CS.DepuraResurtidoConSurtido, CS.HoraCancelacionVencidos, CS.RutaEtiqueta, "
        sSQL &= " CS.RutaTipoTransporte, CS.ArchivoTipoTransporte, CS.RutaInterfazConfig, CS.Proyecto, CS.ServidorSMTP, CS.PuertoSMTP, CS.UsuarioSMTP, CS.PasswordSMTP, "
        sSQL &= " CS.CorreoElectronico"
        sSQL &= " FROM ConfiguracionSistema AS CS INNER JOIN Sistema AS S ON CS.IDSistema = S.IDSistema"
        sSQL &= " WHERE  CS.IDSistema = " & IDSistema.ToString()

        If _EsTransaccion Then
            DS = DB.SeleccionaDBRB(sSQL, "ConfiguracionSistema", Comando)
        Else
            DS = DB.SeleccionaDBRB(sSQL, "ConfiguracionSistema")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DS
    End Function


#End Region

#Region "Operaciones"

    ''' <summary>
    ''' The public operations delegate to the private implementations, and each leaves the database
    ''' outcome in Err and ErrorStr.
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
    ''' <summary>
    ''' Partial update chosen by TipoMod. CambioSemaforo uses it first to hold the row and then to
    ''' write the flag.
    ''' </summary>
    Public Sub Modifica(ByVal TipoMod As TipoModificacion)
        _Modifica(TipoMod)
    End Sub
    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Loads the row for IDSistema into this instance, so set IDSistema before calling.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub


    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The names follow the order of the first ten TipoBusqueda members, so the Nth name
        ' corresponds to enum value N-1. The enum's last three members are not listed.
        _ComboBusqueda("IDSistema,Sistema,DiasVigenciaPassword,AnioInicioCalendario,MaxAnioCalendario,PaginacionMinima1,PaginacionMinima2,PaginacionMaxima,NumeroDecimales,MenuAyuda", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Int32) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

#Region "CambioSemaforo"
    ''' <summary>
    ''' Values stored in SemaforoProcesadorAutomatico; by default numbering, Siga is 0 and Alto is
    ''' 1.
    ''' </summary>
    Public Enum Semaforo
        Siga
        Alto
    End Enum

    ''' <summary>
    ''' Claims the processor flag for system 1 as a test-and-set inside one transaction: hold the
    ''' row, read it, and switch Siga to Alto only if it was Siga. Err ends False only on the path
    ''' where this call made the change. If the flag was already Alto, Err is True with "El
    ''' procesador se encuentra en ejecucion".
    ''' </summary>
    Public Sub CambioSemaforo(ByVal iSemaforo As Semaforo)
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        Dim DB As Object

        ' Opens a transaction object and hands its cmd to a helper instance. The helper's update,
        ' read and second update then all run in that one transaction.
        DB = TipoTransaccionDB("strConnSQL")

        ObjConfiguracionSistema.Comando = DB.cmd
        ' The flag is always taken from the configuration row of IDSistema 1.
        ObjConfiguracionSistema.IDSistema = 1
        ' The hold step comes first. Until commit or rollback, another caller's ApartaSemaforo on
        ' the same row waits, so two callers cannot both read Siga and both switch it.
        ObjConfiguracionSistema.Modifica(TipoModificacion.ApartaSemaforo)
        If Not ObjConfiguracionSistema.Err Then
            ObjConfiguracionSistema.SeleccionaProceso()
            If Not ObjConfiguracionSistema.Err Then
                ' For example, a stored 0 equals Semaforo.Siga, so it becomes 1 and is written; a
                ' stored 1 goes to the else branch.
                If ObjConfiguracionSistema.SemaforoProcesadorAutomatico = Semaforo.Siga Then
                    ObjConfiguracionSistema.SemaforoProcesadorAutomatico = Semaforo.Alto
                    ObjConfiguracionSistema.Modifica(TipoModificacion.SemaforoProcesadorAutomatico)
                    If Not ObjConfiguracionSistema.Err Then
                        ' The commit makes the Alto value visible to other callers and releases
                        ' the row.
                        _Procesa(DB)
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = ObjConfiguracionSistema.Err
                        _ErrorStr = ObjConfiguracionSistema.ErrorStr
                        _Rollback(DB)
                    End If
                Else
                    ' Nothing was changed, but the transaction is committed to release the row
                    ' before reporting that the processor is already running.
                    _Procesa(DB)
                    _Err = True
                    _ErrorStr = "El procesador se encuentra en ejecucion"
                End If
            Else
                ' A failed read also commits, which ends the transaction that holds only the no-op
                ' update.
                _Procesa(DB)
                _Err = True
                _ErrorStr = ObjConfiguracionSistema.ErrorStr
            End If
        Else
            _Err = ObjConfiguracionSistema.Err
            _ErrorStr = ObjConfiguracionSistema.ErrorStr
            ' The hold update failed, so the transaction is rolled back and the helper's error is
            ' reported.
            _Rollback(DB)
        End If
        DB = Nothing
        ObjConfiguracionSistema = Nothing
    End Sub
#End Region

#Region "Funciones Provisionales enfocadas al SIA"
    ''' <summary>
    ''' Loads a fresh instance for the given system, outside any transaction, and returns
    ''' AnioInicioCalendario, or 0 when the read fails or the row is missing. Each Valor function
    ''' below follows this pattern for its own field and runs its own query per call.
    ''' </summary>
    Shared Function ValorAnioInicioCalendario(ByVal _IDSistema As Int32) As Int32
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorAnioInicioCalendario = ObjConfiguracionSistema.AnioInicioCalendario
        Else
            ValorAnioInicioCalendario = 0
        End If
    End Function

    Shared Function ValorMaxAnioCalendario(ByVal _IDSistema As Int32) As Int32
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorMaxAnioCalendario = ObjConfiguracionSistema.MaxAnioCalendario
        Else
            ValorMaxAnioCalendario = 0
        End If
    End Function

    Shared Function ValorPaginacionMinima1(ByVal _IDSistema As Int32) As Int32
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorPaginacionMinima1 = ObjConfiguracionSistema.PaginacionMinima1
        Else
            ValorPaginacionMinima1 = 0
        End If
    End Function

    Shared Function ValorPaginacionMinima2(ByVal _IDSistema As Int32) As Int32
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorPaginacionMinima2 = ObjConfiguracionSistema.PaginacionMinima2
        Else
            ValorPaginacionMinima2 = 0
        End If
    End Function

    Shared Function ValorPaginacionMaxima(ByVal _IDSistema As Int32) As Int32
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorPaginacionMaxima = ObjConfiguracionSistema.PaginacionMaxima
        Else
            ValorPaginacionMaxima = 0
        End If
    End Function

    Shared Function ValorNumeroDecimales(ByVal _IDSistema As Int32) As Int32
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorNumeroDecimales = ObjConfiguracionSistema.NumeroDecimales
        Else
            ValorNumeroDecimales = 0
        End If
    End Function

    ''' <summary>
    ''' A text result falls back to Nothing rather than 0.
    ''' </summary>
    Shared Function ValorMenuAyuda(ByVal _IDSistema As Int32) As String
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorMenuAyuda = ObjConfiguracionSistema.MenuAyuda
        Else
            ValorMenuAyuda = Nothing
        End If
    End Function

    Shared Function ValorTiempoProcesadorAutomatico(ByVal _IDSistema As Int32) As Double
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorTiempoProcesadorAutomatico = ObjConfiguracionSistema.TiempoProcesadorAutomatico
        Else
            ValorTiempoProcesadorAutomatico = 0
        End If
    End Function
    Shared Function ValorTiempoDepuradorResurtido(ByVal _IDSistema As Int32) As Double
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorTiempoDepuradorResurtido = ObjConfiguracionSistema.TiempoDepuradorResurtido
        Else
            ValorTiempoDepuradorResurtido = 0
        End If
    End Function

    Shared Function ValorTiempoTareasSurtidoAutomatico(ByVal _IDSistema As Int32) As Double
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorTiempoTareasSurtidoAutomatico = ObjConfiguracionSistema.TiempoTareasSurtidoAutomatico
        Else
            ValorTiempoTareasSurtidoAutomatico = 0
        End If
    End Function

    ''' <summary>
    ''' Returns the Int32 flag converted to text, so 1 becomes "1"; returns Nothing when loading
    ''' fails.
    ''' </summary>
    Shared Function ValorSemaforoProcesadorAutomatico(ByVal _IDSistema As Int32) As String
        Dim ObjConfiguracionSistema As New ConfiguracionSistema_Class
        ObjConfiguracionSistema.IDSistema = _IDSistema
        ObjConfiguracionSistema.SeleccionaProceso()
        If Not ObjConfiguracionSistema.Err Then
            ValorSemaforoProcesadorAutomatico = ObjConfiguracionSistema.SemaforoProcesadorAutomatico
        Else
            ValorSemaforoProcesadorAutomatico = Nothing
        End If
    End Function

#End Region


#End Region

#Region "Enum"
    ''' <summary>
    ''' Selects which statement _CreaCadenaModificacion builds for the partial Modifica overload.
    ''' </summary>
    Enum TipoModificacion
        ApartaSemaforo
        SemaforoProcesadorAutomatico
    End Enum

    ''' <summary>
    ''' Values 0 to 12, in declaration order, are the integers _ComboSeleccion receives.
    ''' </summary>
    Private Enum TipoBusqueda
        IDSistema
        Sistema
        DiasVigenciaPassword
        AnioInicioCalendario
        MaxAnioCalendario
        PaginacionMinima1
        PaginacionMinima2
        PaginacionMaxima
        NumeroDecimales
        MenuAyuda
        TiempoProcesadorAutomatico
        TiempoDepuradorResurtido
        SemaforoProcesadorAutomatico
    End Enum
#End Region

End Class
