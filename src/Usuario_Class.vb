' Reads and writes the Usuario table and handles login state. Each public method passes to a
' private counterpart. That counterpart builds a SQL string by concatenation, runs it through the
' object returned by TipoDB("strConnSQL"), and copies that object's Err and ErrorStr into this
' instance, so callers must check Err after every call. The properties hold one user's row, and
' SeleccionaProceso fills them by IDUsuario. LogIn, LogOut, EstaFirmado, CambiaPassword and
' readIndex each create a second instance and work through it. Login state is kept in
' IDEstadoUsuario: LogIn requires 1 and writes 2, and LogOut writes 1.
Imports System.Web.Security
Public Class Usuario_Class
    Inherits PersonaGenerica_Class
    '*******************************************************************************
    ' Nombre:       Usuario_Class
    ' Descripción:  Clase para manipular los datos de la tabla Usuario
    ' Modificación: 16/Noviembre /2010
    '*******************************************************************************
    Private _Comando
    ''' <summary>
    ''' Turned on by the Comando setter and never turned off, so once a command is assigned, every
    ''' later statement from this instance passes it to EjecutaDB or SeleccionaDB.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Private _IDUsuario As String
    Private _IDEstadoUsuario As Integer
    Private _IDTipoUsuario As Integer
    Private _Password As String
    ''' <summary>
    ''' Holds the expiry date of the password; LogIn accepts the user through this whole day, and
    ''' CambiaPassword sets it to the current time plus the configured number of days.
    ''' </summary>
    Private _FechaCaducidad As Date
    ''' <summary>
    ''' Filled only by _SeleccionaProceso from the EstadoUsuario and TipoUsuario joins, so it stays
    ''' Nothing until a row has been loaded.
    ''' </summary>
    Private _NombreEstado As String
    Private _NombreTipo As String

    ''' <summary>
    ''' The member order must match the field list that ComboBusqueda sends to _ComboBusqueda,
    ''' because _ComboSeleccion maps a list index back through these values.
    ''' </summary>
    Private Enum TipoBusqueda
        IDUsuario
        Nombre
        ApellidoPaterno
        IDEstadoUsuario
        EstadoUsuario
        IDTipoUsuario
        TipoUsuario
        FechaCaducidad
    End Enum
    ''' <summary>
    ''' Index space for the two-field list that ComboBusqueda uses when bAlias is True.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDUsuario
        Nombre
    End Enum
    ''' <summary>
    ''' Picks which partial UPDATE _CreaCadenaModificacion builds: the state column alone, or the
    ''' hashed password together with its expiry date.
    ''' </summary>
    Enum TipoModificacion
        EstadoUsuario
        Password
    End Enum
    Enum OpcionConsulta
        SeleccionaConectadosBloqueados
    End Enum
    ''' <summary>
    ''' CuentaPorLlave counts rows that match the key; CuentaActivo counts the same rows but leaves
    ''' out state 4.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorLlave
        CuentaActivo
    End Enum
#Region "Propiedades"
    ''' <summary>
    ''' Assigning a value here also sets _EsTransaccion, which sends all later SQL from this
    ''' instance through the given command object.
    ''' </summary>
    Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDUsuario As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property
    Public Property IDEstadoUsuario As Integer
        Get
            IDEstadoUsuario = _IDEstadoUsuario
        End Get
        Set(ByVal value As Integer)
            _IDEstadoUsuario = value
        End Set
    End Property
    Public Property IDTipoUsuario As Integer
        Get
            IDTipoUsuario = _IDTipoUsuario
        End Get
        Set(ByVal value As Integer)
            _IDTipoUsuario = value
        End Set
    End Property
    Public Property Password As String
        Get
            Password = _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property
    Public Property FechaCaducidad As Date
        Get
            FechaCaducidad = _FechaCaducidad
        End Get
        Set(ByVal value As Date)
            _FechaCaducidad = value
        End Set
    End Property
    Public ReadOnly Property NombreEstado As String
        Get
            NombreEstado = _NombreEstado
        End Get
    End Property
    Public ReadOnly Property NombreTipo As String
        Get
            NombreTipo = _NombreTipo
        End Get
    End Property
#End Region
#Region "Métodos"
    ''' <summary>
    ''' Doubles each single quote so that the value stays inside its quoted SQL literal; for example
    ''' O'Neil becomes O''Neil. Nothing passes through as Nothing, which then concatenates as an
    ''' empty string.
    ''' </summary>
    Private Shared Function EscapaComilla(ByVal Valor As String) As String
        If Valor Is Nothing Then
            Return Nothing
        End If
        Return Valor.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Inserts one row built from this instance's properties; the password is stored as its MD5
    ''' hash, never as the plain text.
    ''' </summary>
    Private Sub _Agrega()
        Dim cn = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "INSERT INTO Usuario(IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad,"
        strSQL &= " Password, Nombre, ApellidoPaterno, ApellidoMaterno,"
        strSQL &= "Sexo, FechaNacimiento,"
        strSQL &= " RFC, CURP, CorreoElectronico, Observacion)"
        strSQL &= " VALUES ('"
        strSQL &= EscapaComilla(IDUsuario) & "',"
        strSQL &= IDEstadoUsuario.ToString & ","
        strSQL &= IDTipoUsuario.ToString & ","
        strSQL &= FormateaFecha(FechaCaducidad) & ",'"
        ' HashPasswordForStoringInConfigFile returns the hash as a hex string, and that string is
        ' what LogIn and CambiaPassword later compare against.
        strSQL &= FormsAuthentication.HashPasswordForStoringInConfigFile(Password, "MD5") & "','"
        strSQL &= EscapaComilla(Nombre) & "','"
        strSQL &= EscapaComilla(ApellidoPaterno) & "',"
        ' In VB, comparing a String to Nothing with = treats Nothing as an empty string, so both
        ' Nothing and "" produce a SQL NULL here and in the lines that follow.
        strSQL += IIf(ApellidoMaterno = Nothing, "NULL", "'" & EscapaComilla(ApellidoMaterno) & "'") + ","
        strSQL += IIf(Sexo = Nothing, "NULL", "'" & EscapaComilla(Sexo) & "'") + ","
        ' For a Date, Nothing is the minimum date value, so a birth date that was never set is
        ' written as NULL rather than as that date.
        strSQL += IIf(FechaNacimiento = Nothing, "NULL", FormateaFecha(FechaNacimiento)) + ","
        strSQL += IIf(RFC = Nothing, "NULL", "'" & EscapaComilla(RFC) & "'") + ","
        strSQL += IIf(CURP = Nothing, "NULL", "'" & EscapaComilla(CURP) & "'") + ","
        strSQL += IIf(CorreoElectronico = Nothing, "NULL", "'" & EscapaComilla(CorreoElectronico) & "'") + ","
        strSQL += IIf(Observacion = Nothing, "NULL", "'" & EscapaComilla(Observacion) & "'") + ")"
        'Si es transaccion mandará el ejecuta con el objeto de la transacci
        If _EsTransaccion Then
            cn.EjecutaDB(strSQL, Comando)
        Else
            cn.EjecutaDB(strSQL)
        End If
        ' Err and ErrorStr are read back right after the single statement, so they describe only
        ' that statement.
        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by key alone; if no row matches, the outcome depends entirely on what EjecutaDB
    ''' reports.
    ''' </summary>
    Private Sub _Elimina()
        Dim cn = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "DELETE FROM Usuario"
        strSQL += " WHERE IDUsuario = '" & EscapaComilla(IDUsuario) & "'"
        If _EsTransaccion Then
            cn.EjecutaDB(strSQL, Comando)
        Else
            cn.EjecutaDB(strSQL)
        End If
        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
    End Sub
    ''' <summary>
    ''' Rewrites every column except IDUsuario and Password, so changing a password must go through
    ''' Modifica(TipoModificacion.Password).
    ''' </summary>
    Private Sub _Modifica()
        Dim cn = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "UPDATE Usuario SET"
        strSQL &= " IDEstadoUsuario = " & IDEstadoUsuario.ToString & ","
        strSQL &= " IDTipoUsuario = " & IDTipoUsuario.ToString & ","
        strSQL &= " FechaCaducidad = " & FormateaFecha(FechaCaducidad) & ","
        strSQL &= " Nombre = '" & EscapaComilla(Nombre) & "',"
        strSQL &= " ApellidoPaterno = '" & EscapaComilla(ApellidoPaterno) & "',"
        strSQL += " ApellidoMaterno = " + IIf(ApellidoMaterno = Nothing, "NULL", "'" & EscapaComilla(ApellidoMaterno) & "'") + ","
        strSQL += " Sexo = " + IIf(Sexo = Nothing, "NULL", "'" & EscapaComilla(Sexo) & "'") + ","
        strSQL += " FechaNacimiento = " + IIf(FechaNacimiento = Nothing, "NULL", FormateaFecha(FechaNacimiento)) + ","
        strSQL += " RFC = " + IIf(RFC = Nothing, "NULL", "'" & EscapaComilla(RFC) & "'") + ","
        strSQL += " CURP = " + IIf(CURP = Nothing, "NULL", "'" & EscapaComilla(CURP) & "'") + ","
        strSQL += " CorreoElectronico = " + IIf(CorreoElectronico = Nothing, "NULL", "'" & EscapaComilla(CorreoElectronico) & "'") + ","
        strSQL += " Observacion = " + IIf(Observacion = Nothing, "NULL", "'" & EscapaComilla(Observacion) & "'")
        strSQL += " WHERE IDUsuario = '" & EscapaComilla(IDUsuario) & "'"
        If _EsTransaccion Then
            cn.EjecutaDB(strSQL, Comando)
        Else
            cn.EjecutaDB(strSQL)
        End If
        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
    End Sub
    ''' <summary>
    ''' The Password case joins two assignments with a comma; the EstadoUsuario case has just one.
    ''' Both cases end with the same WHERE on IDUsuario.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionMod As TipoModificacion) As String

        Dim StrSQL As String
        StrSQL = "UPDATE Usuario SET"
        Select Case OpcionMod
            Case TipoModificacion.EstadoUsuario
                StrSQL &= " IDEstadoUsuario = " & IDEstadoUsuario.ToString
            Case TipoModificacion.Password
                StrSQL &= " Password = '" & FormsAuthentication.HashPasswordForStoringInConfigFile(Password, "MD5") & "',"
                StrSQL &= " FechaCaducidad = " & FormateaFecha(FechaCaducidad)
        End Select
        StrSQL &= " WHERE IDUsuario = '" & EscapaComilla(IDUsuario) & "'"
        Return StrSQL

    End Function
    ''' <summary>
    ''' Counts the user's open sessions before the update runs. Only when that count is exactly 1
    ''' does it also stamp FechaHoraFin on the user's highest IDSesion. A count of 0 or 2 or more
    ''' leaves Sesion untouched.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionMod As TipoModificacion)
        Dim cn = TipoDB("strConnSQL")
        Dim StrSQL As String
        Dim nRegistros As String
        StrSQL = _CreaCadenaModificacion(OpcionMod)
        'Verificamos si se encontro una sesion activa para cerrarla
        Dim strCondSesionActiva = "SELECT COUNT(IDSesion) AS cuenta from Sesion where IDUsuario = '" & EscapaComilla(IDUsuario) & "' and FechaHoraFin is null"

        ' CampoDB returns the count as text, and Val converts it below; for example "1" gives 1,
        ' and an empty result gives 0.
        nRegistros = cn.CampoDB(strCondSesionActiva)

        If _EsTransaccion Then
            cn.EjecutaDB(StrSQL, Comando)
            ' The session UPDATE runs after the user UPDATE and uses the same command, so in a
            ' transaction both share its outcome.
            If Val(nRegistros) = 1 Then
                strCondSesionActiva = "UPDATE Sesion SET FechaHoraFin = GETDATE() WHERE IDUsuario = '" & EscapaComilla(IDUsuario) & "' AND IDSesion IN (SELECT TOP 1 IDSesion FROM Sesion WHERE IDUsuario = '" & EscapaComilla(IDUsuario) & "' ORDER BY IDSesion DESC)"
                cn.EjecutaDB(strCondSesionActiva, Comando)
            End If
        Else
            cn.EjecutaDB(StrSQL)
            If Val(nRegistros) = 1 Then
                strCondSesionActiva = "UPDATE Sesion SET FechaHoraFin = GETDATE() WHERE IDUsuario = '" & EscapaComilla(IDUsuario) & "' AND IDSesion IN (SELECT TOP 1 IDSesion FROM Sesion WHERE IDUsuario = '" & EscapaComilla(IDUsuario) & "' ORDER BY IDSesion DESC)"
                cn.EjecutaDB(strCondSesionActiva)
            End If

        End If

        ' Only the error state after the last statement that ran is copied here.
        _Err = cn.Err
        _ErrorStr = cn.ErrorStr

    End Sub
    ''' <summary>
    ''' Returns every user, joined to the names of its state and type. Because both joins are INNER,
    ''' a user whose state or type has no matching row is left out.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim cn = TipoDB("strConnSQL")
        Dim rs As DataSet
        Dim strSQL As String
        strSQL = "SELECT U.IDUsuario, U.IDEstadoUsuario, EU.Nombre AS NombreEstado, "
        strSQL &= "U.IDTipoUsuario, TU.Nombre AS NombreTipo, "
        strSQL &= "U.FechaCaducidad, U.Password, U.Nombre, "
        strSQL &= " U.ApellidoPaterno, U.Password, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, "
        strSQL &= "U.Sexo, U.FechaNacimiento, U.RFC, U.CURP, "
        strSQL &= " U.CorreoElectronico, U.Observacion"
        strSQL &= " FROM Usuario AS U INNER JOIN"
        strSQL &= " EstadoUsuario AS EU ON U.IDEstadoUsuario = EU.IDEstadoUsuario INNER JOIN"
        strSQL &= " TipoUsuario AS TU ON U.IDTipoUsuario = TU.IDTipoUsuario"

        ' Falls back to ordering by IDUsuario unless both CampoOrdena and TipoOrdena are set;
        ' those two values are put into the ORDER BY clause as they are, with no quoting.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " ORDER BY U.IDUsuario "
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion Then
            rs = cn.SeleccionaDB(strSQL, "Usuario", Comando)
        Else
            rs = cn.SeleccionaDB(strSQL, "Usuario")
        End If
        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        Return (rs)
    End Function
    ''' <summary>
    ''' Builds the base query with its own WHERE clause, so callers can only add further conditions
    ''' with AND. SeleccionaConectadosBloqueados keeps users in state 2 (signed in) or 3 (blocked)
    ''' and excludes this instance's IDUsuario.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String

        Dim StrSQL As String
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaConectadosBloqueados
                StrSQL = "SELECT U.IDUsuario, U.IDEstadoUsuario, EU.Nombre AS NombreEstado, "
                StrSQL &= "U.IDTipoUsuario, TU.Nombre AS NombreTipo, "
                StrSQL &= "U.FechaCaducidad, U.Password, U.Nombre, "
                StrSQL &= " U.ApellidoPaterno, U.Password, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, "
                StrSQL &= "U.Sexo, U.FechaNacimiento, U.RFC, U.CURP, "
                StrSQL &= " U.CorreoElectronico, U.Observacion"
                StrSQL &= " FROM Usuario AS U INNER JOIN"
                StrSQL &= " EstadoUsuario AS EU ON U.IDEstadoUsuario = EU.IDEstadoUsuario INNER JOIN"
                StrSQL &= " TipoUsuario AS TU ON U.IDTipoUsuario = TU.IDTipoUsuario"
                StrSQL &= " WHERE U.IDEstadoUsuario IN (2,3) AND U.IDUsuario <> '" & EscapaComilla(IDUsuario) & "'"
        End Select
        Return StrSQL

    End Function
    ''' <summary>
    ''' The DataSet table is named "Conjunto" here, while the other select methods use "Usuario".
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim cn = TipoDB("strConnSQL")
        Dim rs As DataSet
        Dim strSQL As String
        strSQL = _CreaCondicion(OpcionConsulta)

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " ORDER BY U.IDUsuario "
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            rs = cn.SeleccionaDB(strSQL, "Conjunto", Comando)
        Else
            rs = cn.SeleccionaDB(strSQL, "Conjunto")
        End If


        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        Return (rs)

    End Function
    ''' <summary>
    ''' Loads at most one row by key; _SeleccionaProceso copies that row into the properties.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim cn = TipoDB("strConnSQL")
        Dim rs As DataSet
        Dim strSQL As String
        strSQL = "SELECT U.IDUsuario, U.IDEstadoUsuario, EU.Nombre AS NombreEstado, "
        strSQL &= "U.IDTipoUsuario, TU.Nombre AS NombreTipo, "
        strSQL &= "U.FechaCaducidad, U.Password, U.Nombre, "
        strSQL &= " U.ApellidoPaterno, U.Password, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, "
        strSQL &= "U.Sexo, U.FechaNacimiento, U.RFC, U.CURP, "
        strSQL &= " U.CorreoElectronico, U.Observacion"
        strSQL &= " FROM Usuario AS U INNER JOIN"
        strSQL &= " EstadoUsuario AS EU ON U.IDEstadoUsuario = EU.IDEstadoUsuario INNER JOIN"
        strSQL &= " TipoUsuario AS TU ON U.IDTipoUsuario = TU.IDTipoUsuario"
        strSQL += " WHERE U.IDUsuario = '" & EscapaComilla(IDUsuario) & "'"

        If _EsTransaccion Then
            rs = cn.SeleccionaDB(strSQL, "Usuario", Comando)
        Else
            rs = cn.SeleccionaDB(strSQL, "Usuario")
        End If
        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        Return (rs)
    End Function
    ''' <summary>
    ''' WHERE 1 = 1 lets each optional filter begin with AND. If CampoBusca matches none of the
    ''' cases, no filter is added and all users come back.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim cn = TipoDB("strConnSQL")
        Dim rs As DataSet
        Dim strSQL As String
        strSQL = "SELECT U.IDUsuario, U.IDEstadoUsuario, EU.Nombre AS NombreEstado, "
        strSQL &= "U.IDTipoUsuario, TU.Nombre AS NombreTipo, "
        strSQL &= "U.FechaCaducidad, U.Password, U.Nombre, "
        strSQL &= " U.ApellidoPaterno, U.Password, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, "
        strSQL &= "U.Sexo, U.FechaNacimiento, U.RFC, U.CURP, "
        strSQL &= " U.CorreoElectronico, U.Observacion"
        strSQL &= " FROM Usuario AS U INNER JOIN"
        strSQL &= " EstadoUsuario AS EU ON U.IDEstadoUsuario = EU.IDEstadoUsuario INNER JOIN"
        strSQL &= " TipoUsuario AS TU ON U.IDTipoUsuario = TU.IDTipoUsuario"
        strSQL += " WHERE 1 = 1"
        'Condiciones de busqueda
        Select Case CampoBusca
            Case "IDUsuario"
                ' Text fields match by prefix; for example a ValorBusca of "Ju" becomes LIKE
                ' 'Ju%'.
                strSQL += " AND U.IDUsuario LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "Nombre"
                strSQL += " AND U.Nombre LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "ApellidoPaterno"
                strSQL += " AND U.ApellidoPaterno LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "IDEstadoUsuario"
                ' Val reads the leading number of the text, so "3x" filters on 3, and text that
                ' does not start with a digit filters on 0.
                strSQL += " AND U.IDEstadoUsuario =" & Val(ValorBusca)
            Case "EstadoUsuario"
                strSQL += " AND EU.Nombre LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "IDTipoUsuario"
                strSQL += " AND U.IDTipoUsuario =" & Val(ValorBusca)
            Case "TipoUsuario"
                strSQL += " AND TU.Nombre LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "FechaCaducidad"
                strSQL += " AND U.FechaCaducidad = " & FormateaFecha(ValorBusca)
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " ORDER BY U.IDUsuario "
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion Then
            rs = cn.SeleccionaDB(strSQL, "Usuario", Comando)
        Else
            rs = cn.SeleccionaDB(strSQL, "Usuario")
        End If
        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        Return (rs)
    End Function
    ''' <summary>
    ''' Applies the same CampoBusca filters on top of the conditions from _CreaCondicion, whose
    ''' WHERE already exists, so each filter is appended with AND.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal OpcionConsulta As Integer) As DataSet
        Dim cn = TipoDB("strConnSQL")
        Dim rs As DataSet
        Dim strSQL As String
        strSQL = _CreaCondicion(OpcionConsulta)
        'Condiciones de busqueda
        Select Case CampoBusca
            Case "IDUsuario"
                strSQL += " AND U.IDUsuario LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "Nombre"
                strSQL += " AND U.Nombre LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "ApellidoPaterno"
                strSQL += " AND U.ApellidoPaterno LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "IDEstadoUsuario"
                strSQL += " AND U.IDEstadoUsuario =" & Val(ValorBusca)
            Case "EstadoUsuario"
                strSQL += " AND EU.Nombre LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "IDTipoUsuario"
                strSQL += " AND U.IDTipoUsuario =" & Val(ValorBusca)
            Case "TipoUsuario"
                strSQL += " AND TU.Nombre LIKE '" & EscapaComilla(ValorBusca) & "%'"
            Case "FechaCaducidad"
                strSQL += " AND U.FechaCaducidad = " & FormateaFecha(ValorBusca)
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " ORDER BY U.IDUsuario "
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            rs = cn.SeleccionaDB(strSQL, "Usuario", Comando)
        Else
            rs = cn.SeleccionaDB(strSQL, "Usuario")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        Return (rs)
    End Function
    ''' <summary>
    ''' Maps a list index back to a CampoBusca name. For example, 3 gives "IDEstadoUsuario", or with
    ''' bAlias set, 1 gives "Nombre". An index outside the enum leaves the result as Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDUsuario
                    _ComboSeleccion = "IDUsuario"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.ApellidoPaterno
                    _ComboSeleccion = "ApellidoPaterno"
                Case TipoBusqueda.IDEstadoUsuario
                    _ComboSeleccion = "IDEstadoUsuario"
                Case TipoBusqueda.EstadoUsuario
                    _ComboSeleccion = "EstadoUsuario"
                Case TipoBusqueda.IDTipoUsuario
                    _ComboSeleccion = "IDTipoUsuario"
                Case TipoBusqueda.TipoUsuario
                    _ComboSeleccion = "TipoUsuario"
                Case TipoBusqueda.FechaCaducidad
                    _ComboSeleccion = "FechaCaducidad"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDUsuario
                    _ComboSeleccion = "IDUsuario"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function
    ''' <summary>
    ''' Loads by IDUsuario and copies the row into the properties. If no row is found, it sets Err
    ''' with a message that names the ID. Nullable columns come back as Nothing instead of DBNull.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim rs As DataSet
        Dim tb As DataTable
        rs = _SeleccionaLlave()
        ' When the query itself fails, tb is never assigned, so the disposal below skips it.
        If Not _Err Then
            tb = rs.Tables(0)

            If tb.Rows.Count > 0 Then
                IDUsuario = tb.Rows(0)("IDUsuario")
                IDEstadoUsuario = tb.Rows(0)("IDEstadoUsuario")
                _NombreEstado = tb.Rows(0)("NombreEstado")
                IDTipoUsuario = tb.Rows(0)("IDTipoUsuario")
                _NombreTipo = tb.Rows(0)("NombreTipo")
                FechaCaducidad = tb.Rows(0)("FechaCaducidad")
                Password = tb.Rows(0)("Password")
                Nombre = tb.Rows(0)("Nombre")
                ApellidoPaterno = tb.Rows(0)("ApellidoPaterno")
                ' IIf evaluates both branches; reading a NULL column returns DBNull without
                ' throwing, so both branches are safe to evaluate and the test picks Nothing.
                ApellidoMaterno = IIf(tb.Rows(0).IsNull("ApellidoMaterno"), _
                                    Nothing, tb.Rows(0)("ApellidoMaterno"))
                Sexo = IIf(tb.Rows(0).IsNull("Sexo"), Nothing, tb.Rows(0)("Sexo"))
                FechaNacimiento = IIf(tb.Rows(0).IsNull("FechaNacimiento"), _
                                    Nothing, tb.Rows(0)("FechaNacimiento"))
                RFC = IIf(tb.Rows(0).IsNull("RFC"), Nothing, tb.Rows(0)("RFC"))
                CURP = IIf(tb.Rows(0).IsNull("CURP"), Nothing, tb.Rows(0)("CURP"))
                CorreoElectronico = IIf(tb.Rows(0).IsNull("CorreoElectronico"), _
                                    Nothing, tb.Rows(0)("CorreoElectronico"))
                Observacion = IIf(tb.Rows(0).IsNull("Observacion"), _
                                    Nothing, tb.Rows(0)("Observacion"))
            Else
                ' An unknown ID is reported through Err, which is how _LogIn, _EstaFirmado,
                ' _CambiaPassword and readIndex detect it.
                _Err = True
                _ErrorStr = "Falta información en la entidad Usuario para el IDUsuario "
                _ErrorStr &= IDUsuario
            End If
        End If
        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not tb Is Nothing Then
            tb.Dispose()
            tb = Nothing

        End If
    End Sub
    ''' <summary>
    ''' Checks this instance's IDUsuario and plain Password against a freshly loaded copy of the
    ''' row. On success it writes state 2, returns the loaded copy through the ByRef parameter, and
    ''' returns Login_Enum.Ok.
    ''' </summary>
    Private Function _LogIn(ByRef Usuario As Usuario_Class) As Integer
        Dim usr As New Usuario_Class
        Dim vpc As New VariablesPC_Class
        Dim pass1 As String
        usr.IDUsuario = IDUsuario
        usr.SeleccionaProceso()
        If Not usr.Err Then
            ' Only state 1 may log in; states 2 and 3 get their own messages below.
            If usr.IDEstadoUsuario = 1 Then
                pass1 = usr.Password
                ' Hashes the typed password the same way _Agrega and _CreaCadenaModificacion store
                ' it, then compares the two hex strings.
                If pass1 = FormsAuthentication.HashPasswordForStoringInConfigFile(Password, "MD5") Then

                    ' The comparison is inclusive: a password with an expiry date of today still
                    ' works today and is rejected from tomorrow.
                    If Date.Today <= usr.FechaCaducidad Then
                        'Inicia la sesión
                        usr.IDEstadoUsuario = 2

                        ' This partial update also closes the user's open session when exactly one
                        ' exists.
                        usr.Modifica(TipoModificacion.EstadoUsuario)
                        If Not usr.Err Then
                            'Crea las variables de la PC
                            vpc.IDUsuario = IDUsuario
                            If Not vpc.Err Then
                                'Devuelvo el objeto via referencia
                                Usuario = usr
                                _Err = False
                                ' Runs only on the fully successful path, after the state change
                                ' and the VariablesPC_Class assignment both report no error.
                                InicializaDecimales()
                                _LogIn = Login_Enum.Ok
                            Else
                                _Err = vpc.Err
                                _ErrorStr = vpc.ErrorStr

                            End If

                        Else
                            _LogIn = Login_Enum.Error
                            _Err = usr.Err
                            _ErrorStr = usr.ErrorStr
                        End If
                    Else
                        _LogIn = Login_Enum.CaducoPassword
                        _Err = True
                        _ErrorStr = "El password esta vencido."
                    End If
                Else
                    _LogIn = Login_Enum.Error
                    _Err = True
                    _ErrorStr = "El password es incorrecto"
                End If
            Else
                ' For any state other than 1, 2 or 3, ErrorStr keeps whatever value it had before,
                ' while Err is still set.
                Select Case usr.IDEstadoUsuario

                    Case 2
                        _ErrorStr = "El usuario esta firmado"
                    Case 3
                        _ErrorStr = "El usuario esta bloqueado"
                End Select

                _Err = True
                _LogIn = Login_Enum.Error

            End If
        Else
            _Err = usr.Err
            _ErrorStr = usr.ErrorStr
            _LogIn = Login_Enum.Error
        End If
    End Function
    ''' <summary>
    ''' Returns True only when the row loads and its state is 2. A load error, including an unknown
    ''' ID, returns False rather than setting Err here.
    ''' </summary>
    Private Function _EstaFirmado(ByVal IDUsuario As String) As Boolean
        Dim usr As New Usuario_Class
        usr.IDUsuario = IDUsuario
        usr.SeleccionaProceso()
        If Not usr.Err Then
            If usr.IDEstadoUsuario = 2 Then
                _EstaFirmado = True
            Else
                _EstaFirmado = False
            End If
        Else
            _EstaFirmado = False
        End If

    End Function
    ''' <summary>
    ''' Writes state 1 without loading the row first, so an unknown ID shows up only if the UPDATE
    ''' reports an error. Through Modifica it also closes the single open session, if there is one.
    ''' </summary>
    Private Sub _LogOut(ByVal IDUsuario As String)
        Dim usr As New Usuario_Class
        Dim vpc As New VariablesPC_Class

        usr.IDUsuario = IDUsuario
        usr.IDEstadoUsuario = 1
        usr.Modifica(TipoModificacion.EstadoUsuario)
        If usr.Err Then
            'Hubo error
            _Err = usr.Err
            _ErrorStr = usr.ErrorStr
        Else
            vpc.IDUsuario = IDUsuario
            If vpc.Err Then
                _Err = vpc.Err
                _ErrorStr = vpc.ErrorStr
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        End If
        usr = Nothing
        vpc = Nothing
    End Sub
    ''' <summary>
    ''' Changes a password only when the old one hashes to the stored value and the new one differs
    ''' from the old one as text.
    ''' </summary>
    Private Sub _CambiaPassword(ByVal _IDUsuario As String, _
                          ByVal _PasswordAnterior As String, _
                          ByVal _PasswordNuevo As String)
        Dim usr As New Usuario_Class
        Dim csi As New ConfiguracionSistema_Class

        usr.IDUsuario = _IDUsuario
        usr.SeleccionaProceso()

        If Not usr.Err Then
            If FormsAuthentication.HashPasswordForStoringInConfigFile(_PasswordAnterior, "MD5") = usr.Password Then
                If _PasswordNuevo <> _PasswordAnterior Then
                    usr.Password = _PasswordNuevo
                    'Saca la fecha de caducidad
                    csi.IDSistema = 1
                    csi.SeleccionaProceso()
                    If Not csi.Err Then
                        usr.FechaCaducidad = Now.AddDays(csi.DiasVigenciaPassword)


                        ' This writes the hash of the new password together with the new expiry
                        ' date, and it also closes the user's open session when exactly one
                        ' exists.
                        usr.Modifica(TipoModificacion.Password)
                        If usr.Err Then
                            _Err = usr.Err
                            _ErrorStr = usr.ErrorStr
                        Else
                            _Err = False
                        End If
                    Else
                        _Err = csi.Err
                        _ErrorStr = csi.ErrorStr
                    End If
                Else
                    _Err = True
                    _ErrorStr = "El password nuevo es igual al anterior"
                End If
            Else
                _Err = True
                _ErrorStr = "El password actual no es correcto"
            End If

        Else
            _Err = usr.Err
            _ErrorStr = usr.ErrorStr
        End If
        csi = Nothing
    End Sub
    Private Function _CreaCadenaCuentaPorLlave() As String

        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL &= " FROM Usuario"
        strSQL &= " WHERE IDUsuario = '" & EscapaComilla(IDUsuario) & "'"
        Return (strSQL)

    End Function
    Private Function _CreaCadenaCuentaActivo() As String

        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL &= " FROM Usuario"
        strSQL &= " WHERE IDUsuario = '" & EscapaComilla(IDUsuario) & "'"
        ' The key count with one extra filter that leaves out rows in state 4.
        strSQL &= " AND IDEstadoUsuario <> 4"
        Return (strSQL)

    End Function
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta
            Case Usuario_Class.OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = _CreaCadenaCuentaPorLlave()
            Case Usuario_Class.OpcionCuenta.CuentaActivo
                _CreaCuentaCondicion = _CreaCadenaCuentaActivo()
        End Select
    End Function
    ''' <summary>
    ''' Runs the chosen count and returns it as a Double. A query error leaves the result at 0 and
    ''' sets Err. A NULL count also gives 0, because Nothing converts to 0 for an Integer.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim strSQL As String
        Dim cn
        Dim rs As DataSet
        Dim tb As DataTable
        Dim cuenta As Integer = 0
        Dim cadOuter As String
        cn = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        strSQL = _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        If _EsTransaccion Then
            rs = cn.SeleccionaDB(strSQL, "Conjunto", Comando)
        Else
            rs = cn.SeleccionaDB(strSQL, "Conjunto")
        End If
        ' Here the code reads cn.err with a different case, which VB treats as the same member as
        ' cn.Err.
        If Not cn.err Then
            tb = rs.Tables(0)

            If tb.Rows.Count > 0 Then
                cuenta = IIf(tb.Rows(0).IsNull("nRegistros"), Nothing, _
                                                tb.Rows(0)("nRegistros"))
            End If
        Else
            'error al consultar
            _Err = cn.Err
            _ErrorStr = cn.ErrorStr
        End If
        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not tb Is Nothing Then
            tb.Dispose()
            tb = Nothing
        End If
        Return (cuenta)
    End Function
#End Region
#Region "Exposición"
    ''' <summary>
    ''' Shadows hides any base-class member with the same name, so a call through a
    ''' PersonaGenerica_Class reference runs the base-class version instead.
    ''' </summary>
    Public Shadows Sub Agrega()
        _Agrega()
    End Sub
    Public Shadows Sub Elimina()
        _Elimina()
    End Sub
    Public Shadows Sub Modifica()
        _Modifica()
    End Sub
    Public Shadows Sub Modifica(ByVal OpcionMod As TipoModificacion)
        _Modifica(OpcionMod)
    End Sub
    Public Shadows Function Selecciona() As DataSet
        Return (_Selecciona())
    End Function
    Public Shadows Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return (_Selecciona(OpcionConsulta))
    End Function
    Public Shadows Function SeleccionaLlave() As DataSet
        Return (_SeleccionaLlave())
    End Function
    Public Shadows Function SeleccionaBusca() As DataSet
        Return (_SeleccionaBusca())
    End Function
    Public Shadows Function SeleccionaBusca(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return (_SeleccionaBusca(OpcionConsulta))
    End Function
    ''' <summary>
    ''' The order of the names in each list must match TipoBusqueda or TipoBusquedaAlias, so that
    ''' ComboSeleccion turns the chosen index back into the right CampoBusca value.
    ''' </summary>
    Public Shadows Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            _ComboBusqueda("IDUsuario, Nombre, ApellidoPaterno, IDEstadoUsuario, EstadoUsuario, IDTipoUsuario, TipoUsuario, FechaCaducidad", _
                   ddlBusqueda)
        Else
            _ComboBusqueda("IDUsuario,Nombre", _
                   ddlBusqueda)
        End If
    End Sub
    Public Shadows Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Before calling, set IDUsuario and the plain Password on this instance; on success, Usuario
    ''' receives the loaded row.
    ''' </summary>
    Public Function LogIn(ByRef Usuario As Usuario_Class) As Integer
        Return (_LogIn(Usuario))
    End Function
    Public Function EstaFirmado(ByVal IDUsuario As String) As Boolean
        Return (_EstaFirmado(IDUsuario))
    End Function
    Public Sub LogOut(ByVal IDUsuario As String)
        _LogOut(IDUsuario)
    End Sub
    Public Sub CambiaPassword(ByVal _IDUsuario As String, _
                          ByVal _PasswordAnterior As String, _
                          ByVal _PasswordNuevo As String)
        _CambiaPassword(_IDUsuario, _PasswordAnterior, _PasswordNuevo)
    End Sub
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
    ''' <summary>
    ''' Joins the first name and both surnames with no separators; for example "X", "Y" and a
    ''' missing second surname give "XY". An unknown ID returns Nothing.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDUsuario As String) As String
        Dim usr = New Usuario_Class
        usr.IDUsuario = _IDUsuario
        usr.SeleccionaProceso()
        If Not usr.Err Then
            readIndex = usr.Nombre & usr.ApellidoPaterno & usr.ApellidoMaterno
        Else
            readIndex = Nothing
        End If
    End Function
#End Region
End Class
