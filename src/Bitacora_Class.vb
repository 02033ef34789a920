Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
''' <summary>
''' Audit-log entity. Each instance holds one entry, and every operation reports its outcome through
''' _Err and _ErrorStr rather than by raising, so callers must check Err after each call.
''' </summary>
Public Class Bitacora_Class
    Inherits EntidadGenerica_Class

#Region "Atributos_Privados"

    Private _Comando As Object
    Private _EsTransaccion As Boolean = False

    Private _IDBitacora As String
    ''' <summary>
    ''' Zero in this field, and in IDTipoProcesoBitacora and IDEquipo, means "not set": the general
    ''' search skips it, and for IDEquipo the database stores NULL.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDTipoProcesoBitacora As Integer
    Private _IDUsuario As String
    Private _IDEquipo As Integer
    Private _FechaHora As Date
    Private _SentenciaSQL As String
    Private _FormaClase As String
    Private _Mensaje As String
    Private _MensajeError As String

    Private _NombreBodega As String
    Private _NombreTipoProcesoBitacora As String
    Private _NombreEquipo As String
    Private _NombreUsuario As String

    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date

#End Region

    Public Property Comando() As Object

        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning a command switches the instance to transactional mode for good, because
            ' nothing resets the flag. From then on every insert, update, delete and select runs
            ' through the caller's command.
            _EsTransaccion = True
        End Set

    End Property

#Region "Propiedades"

    Public Property IDBitacora() As String

        Get

            Return _IDBitacora

        End Get
        Set(ByVal Value As String)

            _IDBitacora = Value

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


    Public Property IDTipoProcesoBitacora() As Integer

        Get

            Return _IDTipoProcesoBitacora

        End Get
        Set(ByVal Value As Integer)

            _IDTipoProcesoBitacora = Value

        End Set

    End Property

    Public Property IDUsuario() As String

        Get

            Return _IDUsuario

        End Get
        Set(ByVal Value As String)

            _IDUsuario = Value

        End Set

    End Property

    Public Property IDEquipo() As Integer

        Get

            Return _IDEquipo

        End Get
        Set(ByVal Value As Integer)

            _IDEquipo = Value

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

    Public Property SentenciaSQL() As String

        Get

            Return _SentenciaSQL

        End Get
        Set(ByVal Value As String)

            _SentenciaSQL = Value

        End Set

    End Property

    Public Property FormaClase() As String

        Get

            Return _FormaClase

        End Get
        Set(ByVal Value As String)

            _FormaClase = Value

        End Set

    End Property

    Public Property Mensaje() As String

        Get

            Return _Mensaje

        End Get
        Set(ByVal Value As String)

            _Mensaje = Value

        End Set

    End Property

    Public Property MensajeError() As String

        Get

            Return _MensajeError

        End Get
        Set(ByVal Value As String)

            _MensajeError = Value

        End Set

    End Property

    ''' <summary>
    ''' The name properties are filled only by SeleccionaProceso and by the general search's load
    ''' step, so they stay Nothing until a load succeeds.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String

        Get

            Return _NombreBodega

        End Get

    End Property

    Public ReadOnly Property NombreTipoProcesoBitacora() As String

        Get

            Return _NombreTipoProcesoBitacora

        End Get

    End Property

    Public ReadOnly Property NombreUsuario() As String

        Get

            Return _NombreUsuario

        End Get

    End Property

    Public ReadOnly Property NombreEquipo() As String

        Get

            Return _NombreEquipo

        End Get

    End Property

    ''' <summary>
    ''' The date range is read only by the searches. In the general search, a date left at its
    ''' default adds no bound.
    ''' </summary>
    Public Property FechaHoraInicial() As Date

        Get

            Return _FechaHoraInicial

        End Get
        Set(ByVal Value As Date)

            _FechaHoraInicial = Value

        End Set

    End Property

    Public Property FechaHoraFinal() As Date

        Get

            Return _FechaHoraFinal

        End Get
        Set(ByVal Value As Date)

            _FechaHoraFinal = Value

        End Set

    End Property

#End Region

#Region "Atributos_Operacionales"

    'Enumeracion para las busquedas
    Private Enum TipoBusqueda
        ''' <summary>
        ''' The values are the numbers passed to ComboSeleccion, which maps each one to a search
        ''' field name.
        ''' </summary>
        IDBitacora = 0
        IDBodega = 1
        Bodega = 2
        IDTipoProcesoBitacora = 3
        TipoProcesoBitacora = 4
        IDUsuario = 5
        Usuario = 6
        IDEquipo = 7
        Equipo = 8
    End Enum


#End Region

#Region "Metodos_Privados"

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal, so "it's"
    ''' becomes "it''s". Nothing is returned unchanged, and the caller must handle it.
    ''' </summary>
    Private Shared Function _Comillas(ByVal Valor As String) As String
        'Duplica las comillas simples para usar el valor dentro de una cadena SQL
        If Valor Is Nothing Then
            Return Valor
        End If
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Always returns an ORDER BY clause. It falls back to B.IDBitacora when either setting is
    ''' missing, when the field is not a plain or one-dot identifier, or when the direction is not
    ''' ASC or DESC after trimming and upper-casing. For example, " B.FechaHora " with "desc" gives
    ''' " ORDER BY B.FechaHora DESC".
    ''' </summary>
    Private Function _Ordenamiento() As String
        'Construye la clausula ORDER BY; por omision ordena por B.IDBitacora
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return " ORDER BY B.IDBitacora"
        End If
        Dim sCampo As String = CStr(CampoOrdena).Trim()
        Dim sTipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        ' Only identifiers and a fixed direction pass this check, because the field and direction
        ' are placed into the SQL text unquoted.
        If Not Regex.IsMatch(sCampo, "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?\z") OrElse (sTipo <> "ASC" AndAlso sTipo <> "DESC") Then
            Return " ORDER BY B.IDBitacora"
        End If
        'Hay un ordenamiento explicito (de usuario)
        Return " ORDER BY " & sCampo & " " & sTipo
    End Function

    Private Sub _Agrega()
        'Inserta un nuevo registro

        Dim oDB
        Dim sSQL As String

        oDB = TipoDB("strConnSQL")
        sSQL = "INSERT INTO Bitacora (IDBitacora,IDBodega,IDTipoProcesoBitacora,IDUsuario,IDEquipo,"
        sSQL &= " FechaHora,SentenciaSQL,FormaClase,Mensaje,MensajeError)"
        sSQL &= " VALUES ('" & _Comillas(IDBitacora) & "',"
        sSQL &= IDBodega.ToString & ","
        sSQL &= IDTipoProcesoBitacora.ToString & ",'"
        sSQL &= _Comillas(IDUsuario) & "',"
        ' Zero is written as NULL, so an entry can never record equipment 0. Reading the entry
        ' back turns the NULL into 0 again.
        sSQL &= IIf(IDEquipo = 0, "NULL", IDEquipo.ToString) & ","                                  '0 Es NULL...
        sSQL &= FormateaFechaHora(FechaHora) & ","
        ' In Visual Basic a string compared with Nothing is also equal when empty, so both Nothing
        ' and "" are stored as NULL.
        sSQL &= IIf(SentenciaSQL = Nothing, "NULL", "'" & _Comillas(SentenciaSQL) & "'") & ","
        sSQL &= IIf(FormaClase = Nothing, "NULL", "'" & _Comillas(FormaClase) & "'") & ","
        sSQL &= IIf(Mensaje = Nothing, "NULL", "'" & _Comillas(Mensaje) & "'") & ","
        sSQL &= IIf(MensajeError = Nothing, "NULL", "'" & _Comillas(MensajeError) & "'") & ")"

        'Verifica si la operacion es Transaccional
        If _EsTransaccion Then

            'Ejecuta la transaccion, recupera los
            '   parametros uno por uno para que con la Llamada
            '   de metodos por referencia se cambie el valor
            '   a nivel de pagina
            oDB.EjecutaDB(sSQL, Comando)

        Else

            'Ejecuta la transaccion
            oDB.EjecutaDB(sSQL)

        End If

        'Verifica si existio un error en la ejecucion
        '   para registrar el error a este nivel
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub


    Private Sub _Elimina()
        'Elimina un registro

        Dim oDB
        Dim sSQL As String

        oDB = TipoDB("strConnSQL")
        sSQL = "DELETE FROM Bitacora"
        sSQL &= " WHERE IDBitacora = '" & _Comillas(IDBitacora) & "'"

        'Verifica si la operacion es Transaccional
        If _EsTransaccion Then

            'Ejecuta la transaccion, recupera los
            '   parametros uno por uno para que con la Llamada
            '   de metodos por referencia se cambie el valor
            '   a nivel de pagina
            oDB.EjecutaDB(sSQL, Comando)

        Else

            'Ejecuta la transaccion
            oDB.EjecutaDB(sSQL)

        End If

        'Verifica si existio un error en la ejecucion
        '   para registrar el error a este nivel
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub

    Private Sub _Modifica()
        'Modifica un registro

        Dim oDB
        Dim sSQL As String

        oDB = TipoDB("strConnSQL")
        sSQL = "UPDATE Bitacora SET "
        sSQL &= " IDBodega = " & IDBodega.ToString & ","
        sSQL &= " IDTipoProcesoBitacora = " & IDTipoProcesoBitacora.ToString & ","
        ' IDUsuario must be set before updating, because calling ToString on Nothing throws
        ' instead of setting _Err.
        sSQL &= " IDUsuario = '" & _Comillas(IDUsuario.ToString) & "',"
        sSQL &= " IDEquipo = " & IIf(IDEquipo = 0, "NULL", IDEquipo) & ","
        sSQL &= " FechaHora = " & FormateaFechaHora(FechaHora) & ","
        sSQL &= " SentenciaSQL = " & IIf(SentenciaSQL = Nothing, "NULL", "'" & _Comillas(SentenciaSQL) & "'") & ","
        sSQL &= " FormaClase = " & IIf(FormaClase = Nothing, "NULL", "'" & _Comillas(FormaClase) & "'") & ","
        sSQL &= " Mensaje = " & IIf(Mensaje = Nothing, "NULL", "'" & _Comillas(Mensaje) & "'") & ","
        sSQL &= " MensajeError = " & IIf(MensajeError = Nothing, "NULL", "'" & _Comillas(MensajeError) & "'")
        ' The key is never changed by an update. It only selects the row, and if no row matches,
        ' nothing is updated.
        sSQL &= " WHERE IDBitacora = '" & _Comillas(IDBitacora) & "'"

        'Verifica si la operacion es Transaccional
        If _EsTransaccion Then

            'Ejecuta la transaccion, recupera los
            '   parametros uno por uno para que con la Llamada
            '   de metodos por referencia se cambie el valor
            '   a nivel de pagina
            oDB.EjecutaDB(sSQL, Comando)

        Else

            'Ejecuta la transaccion
            oDB.EjecutaDB(sSQL)

        End If

        'Verifica si existio un error en la ejecucion
        '   para registrar el error a este nivel
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet
        'Devuelve un DataSet con la informacion de la tabla

        'Modifica las cadenas de conexion
        CadenaOuter()

        Dim oDB
        Dim sSQL As String

        oDB = TipoDB("strConnSQL")
        sSQL = "SELECT  B.IDBitacora, B.IDBodega, Bod.Nombre AS NombreBodega, B.IDTipoProcesoBitacora, TPB.Nombre AS NombreTipoProcesoBitacora, "
        sSQL &= " B.IDUsuario, U.Nombre AS NombreUsuario, B.IDEquipo, E.Nombre AS NombreEquipo, B.FechaHora, B.SentenciaSQL, B.FormaClase, B.Mensaje, "
        sSQL &= " B.MensajeError"
        ' The inner joins drop any entry whose warehouse, process type or user row is missing.
        ' Equipment is an outer join, so entries with a NULL IDEquipo still appear, with
        ' NombreEquipo NULL.
        sSQL &= " FROM Bitacora AS B INNER JOIN"
        sSQL &= " Bodega AS Bod ON B.IDBodega = Bod.IDBodega INNER JOIN"
        sSQL &= " TipoProcesoBitacora AS TPB ON B.IDTipoProcesoBitacora = TPB.IDTipoProcesoBitacora INNER JOIN"
        sSQL &= " Usuario AS U ON B.IDUsuario = U.IDUsuario LEFT OUTER JOIN"
        sSQL &= " Equipo AS E ON B.IDEquipo = E.IDEquipo"

        'Para que no ocurra error, la plataforma debe tener almenos un ordenamiento
        sSQL &= _Ordenamiento()

        Dim dsDataSet As DataSet

        'Verifica si la operacion es Transaccional
        If _EsTransaccion Then

            'Ejecuta la transaccion, recupera los
            '   parametros uno por uno para que con la Llamada
            '   de metodos por referencia se cambie el valor
            '   a nivel de pagina
            dsDataSet = oDB.SeleccionaDB(sSQL, "Bitacora", Comando)

        Else

            'Ejecuta la transaccion
            dsDataSet = oDB.SeleccionaDB(sSQL, "Bitacora")

        End If

        'Verifica si existio un error en la ejecucion
        '   para registrar el error a este nivel
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dsDataSet

    End Function


    Private Function _SeleccionaLlave() As DataSet
        'Devuelve un DataSet sigle record, con los datos del registro seleccionado

        'Modifica las cadenas de conexion
        CadenaOuter()

        Dim oDB
        Dim sSQL As String

        oDB = TipoDB("strConnSQL")
        sSQL = "SELECT  B.IDBitacora, B.IDBodega, Bod.Nombre AS NombreBodega, B.IDTipoProcesoBitacora,"
        sSQL &= " TPB.Nombre AS NombreTipoProcesoBitacora, B.IDUsuario, "
        sSQL &= " U.Nombre AS NombreUsuario, B.IDEquipo, E.Nombre AS NombreEquipo, B.FechaHora, B.SentenciaSQL,"
        sSQL &= " B.FormaClase, B.Mensaje, B.MensajeError"
        sSQL &= " FROM Bitacora AS B INNER JOIN"
        sSQL &= " Bodega AS Bod ON B.IDBodega = Bod.IDBodega INNER JOIN"
        sSQL &= " TipoProcesoBitacora AS TPB ON B.IDTipoProcesoBitacora = TPB.IDTipoProcesoBitacora INNER JOIN"
        sSQL &= " Usuario AS U ON B.IDUsuario = U.IDUsuario LEFT OUTER JOIN"
        sSQL &= " Equipo AS E ON B.IDEquipo = E.IDEquipo"
        sSQL &= " WHERE B.IDBitacora = '" & _Comillas(IDBitacora) & "'"

        Dim dsDataSet As DataSet

        'Verifica si la operacion es Transaccional
        If _EsTransaccion Then

            'Ejecuta la transaccion, recupera los
            '   parametros uno por uno para que con la Llamada
            '   de metodos por referencia se cambie el valor
            '   a nivel de pagina
            dsDataSet = oDB.SeleccionaDB(sSQL, "Bitacora", Comando)

        Else

            'Ejecuta la transaccion
            dsDataSet = oDB.SeleccionaDB(sSQL, "Bitacora")

        End If

        'Verifica si existio un error en la ejecucion
        '   para registrar el error a este nivel
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dsDataSet

    End Function


    Private Function _SeleccionaBusca() As DataSet
        'Devuelve un DataSet con la informacion de la tabla, segun el campo y valor
        '    seleccionado por el usuario en la pagina web

        'Modifica las cadenas de conexion
        CadenaOuter()

        Dim oDB
        Dim sSQL As String

        oDB = TipoDB("strConnSQL")
        sSQL = "SELECT B.IDBitacora, B.IDBodega, Bod.Nombre AS NombreBodega, B.IDTipoProcesoBitacora,"
        sSQL &= " TPB.Nombre AS NombreTipoProcesoBitacora, B.IDUsuario, "
        sSQL &= " U.Nombre AS NombreUsuario, B.IDEquipo, E.Nombre AS NombreEquipo, B.FechaHora, B.SentenciaSQL, B.FormaClase, B.Mensaje, B.MensajeError"
        sSQL &= " FROM Bitacora AS B INNER JOIN"
        sSQL &= " Bodega AS Bod ON B.IDBodega = Bod.IDBodega INNER JOIN"
        sSQL &= " TipoProcesoBitacora AS TPB ON B.IDTipoProcesoBitacora = TPB.IDTipoProcesoBitacora INNER JOIN"
        sSQL &= " Usuario AS U ON B.IDUsuario = U.IDUsuario LEFT OUTER JOIN"
        sSQL &= " Equipo AS E ON B.IDEquipo = E.IDEquipo"
        ' This always-true condition lets each filter below be appended with AND, whichever case
        ' applies.
        sSQL &= " WHERE 1 = 1"

        ' A field name that matches no case adds no filter, so every row is returned in sorted
        ' order.
        Select Case CampoBusca
            Case "IDBitacora"

                ' LIKE with a trailing % is a prefix match, and only quotes are escaped, so a % or
                ' _ typed in the value also acts as a wildcard.
                sSQL &= " AND B.IDBitacora LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "IDBodega"

                sSQL &= " AND B.IDBodega LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "Bodega"

                sSQL &= " AND Bod.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "IDTipoProcesoBitacora"

                ' The process-type, user and equipment IDs are matched exactly, whereas the
                ' warehouse ID uses a prefix LIKE.
                sSQL &= " AND B.IDTipoProcesoBitacora= '" & _Comillas(ValorBusca) & "'"

            Case "ProcesoBitacora", "TipoProcesoBitacora"

                sSQL &= " AND TPB.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "IDUsuario"

                sSQL &= " AND B.IDUsuario= '" & _Comillas(ValorBusca) & "'"

            Case "Usuario"

                sSQL &= " AND U.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "IDEquipo"

                sSQL &= " AND B.IDEquipo= '" & _Comillas(ValorBusca) & "'"

            Case "Equipo"

                sSQL &= " AND E.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"

            ' This case ignores ValorBusca and uses FechaHoraInicial and FechaHoraFinal, including
            ' both ends of the range.
            Case "FechaHora"

                sSQL &= " AND B.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
                sSQL &= " AND B.FechaHora <= " & FormateaFechaHora(FechaHoraFinal)

            Case "SentenciaSQL"

                sSQL &= " AND B.SentenciaSQL LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "FormaClase"

                sSQL &= " AND B.FormaClase LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "Mensaje"

                sSQL &= " AND B.Mensaje LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "MensajeError"

                sSQL &= " AND B.MensajeError LIKE '" & _Comillas(ValorBusca) & "%'"

        End Select

        'Para que no ocurra error, la plataforma debe tener almenos un ordenamiento
        sSQL &= _Ordenamiento()

        Dim dsDataSet As DataSet

        'Verifica si la operacion es Transaccional
        If _EsTransaccion Then

            'Ejecuta la transaccion, recupera los
            '   parametros uno por uno para que con la Llamada
            '   de metodos por referencia se cambie el valor
            '   a nivel de pagina
            dsDataSet = oDB.SeleccionaDB(sSQL, "Bitacora", Comando)

        Else

            'Ejecuta la transaccion
            dsDataSet = oDB.SeleccionaDB(sSQL, "Bitacora")

        End If

        'Verifica si existio un error en la ejecucion
        '   para registrar el error a este nivel
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dsDataSet

    End Function

    Private Function _SeleccionaBuscaGeneral() As DataSet
        'Devuelve un DataSet con la informacion de la tabla, segun el campo y valor
        '    seleccionado por el usuario en la pagina web

        'Modifica las cadenas de conexion
        CadenaOuter()

        Dim oDB
        Dim sSQL As String

        oDB = TipoDB("strConnSQL")
        sSQL = "SELECT B.IDBitacora, B.IDBodega, Bod.Nombre AS NombreBodega, B.IDTipoProcesoBitacora,"
        sSQL &= " TPB.Nombre AS NombreTipoProcesoBitacora, B.IDUsuario, "
        sSQL &= " U.Nombre AS NombreUsuario, B.IDEquipo, E.Nombre AS NombreEquipo, B.FechaHora,"
        sSQL &= " B.SentenciaSQL, B.FormaClase, B.Mensaje, B.MensajeError"
        sSQL &= " FROM Bitacora AS B INNER JOIN"
        sSQL &= " Bodega AS Bod ON B.IDBodega = Bod.IDBodega INNER JOIN"
        sSQL &= " TipoProcesoBitacora AS TPB ON B.IDTipoProcesoBitacora = TPB.IDTipoProcesoBitacora INNER JOIN"
        sSQL &= " Usuario AS U ON B.IDUsuario = U.IDUsuario LEFT OUTER JOIN"
        sSQL &= " Equipo AS E ON B.IDEquipo = E.IDEquipo"
        sSQL &= " WHERE 1 = 1"

        ' Filters are combined with AND and a field at zero or Nothing adds none, so with nothing
        ' set every entry is returned.
        If Not IDBodega = 0 Then
            sSQL &= " AND B.IDBodega = " & IDBodega.ToString
        End If
        If Not IDTipoProcesoBitacora = 0 Then
            sSQL &= " AND B.IDTipoProcesoBitacora = " & IDTipoProcesoBitacora.ToString
        End If
        If Not IDUsuario = Nothing Then
            sSQL &= " AND B.IDUsuario = '" & _Comillas(IDUsuario) & "'"
        End If
        If Not IDEquipo = 0 Then
            sSQL &= " AND B.IDEquipo = " & IDEquipo.ToString
        End If
        ' An unset Date equals Nothing, which is its default value, so the range is open on that
        ' side.
        If Not FechaHoraInicial = Nothing Then
            sSQL &= " AND B.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If
        If Not FechaHoraFinal = Nothing Then
            sSQL &= " AND B.FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If
        If Not SentenciaSQL = Nothing Then
            sSQL &= " AND B.SentenciaSQL LIKE '" & _Comillas(SentenciaSQL) & "%'"
        End If
        If Not FormaClase = Nothing Then
            sSQL &= " AND B.FormaClase LIKE '" & _Comillas(FormaClase) & "%'"
        End If
        If Not Mensaje = Nothing Then
            sSQL &= " AND B.Mensaje LIKE '" & _Comillas(Mensaje) & "%'"
        End If
        If Not MensajeError = Nothing Then
            sSQL &= " AND B.MensajeError LIKE '" & _Comillas(MensajeError) & "%'"
        End If

        'Para que no ocurra error, la plataforma debe tener almenos un ordenamiento
        sSQL &= _Ordenamiento()

        Dim dsDataSet As DataSet

        'Verifica si la operacion es Transaccional
        If _EsTransaccion Then

            'Ejecuta la transaccion, recupera los
            '   parametros uno por uno para que con la Llamada
            '   de metodos por referencia se cambie el valor
            '   a nivel de pagina
            dsDataSet = oDB.SeleccionaDB(sSQL, "Bitacora", Comando)

        Else

            'Ejecuta la transaccion
            dsDataSet = oDB.SeleccionaDB(sSQL, "Bitacora")

        End If

        'Verifica si existio un error en la ejecucion
        '   para registrar el error a este nivel
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dsDataSet

    End Function

    ''' <summary>
    ''' Loads the entry whose key is IDBitacora into this instance's properties. An empty result
    ''' sets _Err with a message, and on a database error the properties are left untouched.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        'Devuelve un registro específico de acuerdo a la llave

        Dim dsDataSet As DataSet
        Dim dtDataTable As DataTable

        dsDataSet = _SeleccionaLlave()

        If _Err = False Then

            ' Tables(0) is read only after a successful query, when the dataset is present.
            dtDataTable = dsDataSet.Tables(0)

            If dtDataTable.Rows.Count > 0 Then

                'Los campos son asignados a los atributos de esta clase
                IDBitacora = dtDataTable.Rows(0)("IDBitacora")
                IDBodega = dtDataTable.Rows(0)("IDBodega")
                _NombreBodega = dtDataTable.Rows(0)("NombreBodega")
                IDTipoProcesoBitacora = dtDataTable.Rows(0)("IDTipoProcesoBitacora")
                _NombreTipoProcesoBitacora = dtDataTable.Rows(0)("NombreTipoProcesoBitacora")
                IDUsuario = dtDataTable.Rows(0)("IDUsuario")
                _NombreUsuario = dtDataTable.Rows(0)("NombreUsuario")
                ' A NULL IDEquipo becomes 0 on assignment, and the other nullable text columns
                ' become Nothing.
                IDEquipo = IIf(dtDataTable.Rows(0).IsNull("IDEquipo"), Nothing, dtDataTable.Rows(0)("IDEquipo"))
                _NombreEquipo = IIf(dtDataTable.Rows(0).IsNull("NombreEquipo"), Nothing, dtDataTable.Rows(0)("NombreEquipo"))
                FechaHora = dtDataTable.Rows(0)("FechaHora")
                SentenciaSQL = IIf(dtDataTable.Rows(0).IsNull("SentenciaSQL"), Nothing, dtDataTable.Rows(0)("SentenciaSQL"))
                FormaClase = IIf(dtDataTable.Rows(0).IsNull("FormaClase"), Nothing, dtDataTable.Rows(0)("FormaClase"))
                Mensaje = IIf(dtDataTable.Rows(0).IsNull("Mensaje"), Nothing, dtDataTable.Rows(0)("Mensaje"))
                MensajeError = IIf(dtDataTable.Rows(0).IsNull("MensajeError"), Nothing, dtDataTable.Rows(0)("MensajeError"))

            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Bitacora para el IDBitacora " & IDBitacora
            End If

        End If

        'Libera los objetos
        If Not dsDataSet Is Nothing Then
            dsDataSet.Dispose()
            dsDataSet = Nothing
        End If

        ' dtDataTable is still Nothing when the query failed, so this check is what makes the
        ' release step safe to run in every case.
        If Not dtDataTable Is Nothing Then
            dtDataTable.Dispose()
            dtDataTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns the highest stored key. Val reads only the leading numeric part of the text and
    ''' gives 0 when it is empty, so Val("12A") is 12 and an empty table gives 0.
    ''' </summary>
    Private Function _Maximo() As Long
        'Devuelve el ultimo numero de la secuencia de la llave primaria

        Dim oDB
        Dim sSQL As String

        oDB = TipoDB("strConnSQL")
        sSQL = "SELECT Max(IDBitacora) FROM Bitacora"

        'Se aprovecha la funcion CampoDB para ejecutar el query
        Dim rsResultado As String = oDB.CampoDB(sSQL)

        'Verifica si existio un error en la ejecucion
        '   para registrar el error a este nivel
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        'Devuelve el Maximo
        Return Val(rsResultado)

    End Function

    ''' <summary>
    ''' Runs the general search and loads only its first row. The sort order therefore decides which
    ''' match is loaded.
    ''' </summary>
    Private Sub _SeleccionaProcesoGeneral()
        'Devuelve un registro específico de acuerdo a la llave

        Dim dsDataSet As DataSet
        Dim dtDataTable As DataTable

        dsDataSet = _SeleccionaBuscaGeneral()

        If _Err = False Then

            dtDataTable = dsDataSet.Tables(0)

            If dtDataTable.Rows.Count > 0 Then

                'Los campos son asignados a los atributos de esta clase
                IDBitacora = dtDataTable.Rows(0)("IDBitacora")
                IDBodega = dtDataTable.Rows(0)("IDBodega")
                _NombreBodega = dtDataTable.Rows(0)("NombreBodega")
                IDTipoProcesoBitacora = dtDataTable.Rows(0)("IDTipoProcesoBitacora")
                _NombreTipoProcesoBitacora = dtDataTable.Rows(0)("NombreTipoProcesoBitacora")
                IDUsuario = dtDataTable.Rows(0)("IDUsuario")
                _NombreUsuario = dtDataTable.Rows(0)("NombreUsuario")
                IDEquipo = IIf(dtDataTable.Rows(0).IsNull("IDEquipo"), Nothing, dtDataTable.Rows(0)("IDEquipo"))
                _NombreEquipo = IIf(dtDataTable.Rows(0).IsNull("NombreEquipo"), Nothing, dtDataTable.Rows(0)("NombreEquipo"))
                FechaHora = dtDataTable.Rows(0)("FechaHora")
                SentenciaSQL = IIf(dtDataTable.Rows(0).IsNull("SentenciaSQL"), Nothing, dtDataTable.Rows(0)("SentenciaSQL"))
                FormaClase = IIf(dtDataTable.Rows(0).IsNull("FormaClase"), Nothing, dtDataTable.Rows(0)("FormaClase"))
                Mensaje = IIf(dtDataTable.Rows(0).IsNull("Mensaje"), Nothing, dtDataTable.Rows(0)("Mensaje"))
                MensajeError = IIf(dtDataTable.Rows(0).IsNull("MensajeError"), Nothing, dtDataTable.Rows(0)("MensajeError"))

            Else
                _Err = True
                ' The message cites IDBitacora, which here holds whatever value was set before the
                ' search.
                _ErrorStr = "Falta información en la entidad Bitacora para el IDBitacora " & IDBitacora
            End If

        End If

        'Libera los objetos
        If Not dsDataSet Is Nothing Then
            dsDataSet.Dispose()
            dsDataSet = Nothing
        End If

        If Not dtDataTable Is Nothing Then
            dtDataTable.Dispose()
            dtDataTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing for a number outside TipoBusqueda.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        'Devuelve un String con el nombre del campo a buscar

        Dim Valor As String

        Select Case Seleccion
            Case TipoBusqueda.IDBitacora
                Valor = "IDBitacora"
            Case TipoBusqueda.IDBodega
                Valor = "IDBodega"
            Case TipoBusqueda.Bodega
                Valor = "Bodega"
            Case TipoBusqueda.IDTipoProcesoBitacora
                Valor = "IDTipoProcesoBitacora"
            Case TipoBusqueda.TipoProcesoBitacora
                Valor = "TipoProcesoBitacora"
            Case TipoBusqueda.IDUsuario
                Valor = "IDUsuario"
            Case TipoBusqueda.Usuario
                Valor = "Usuario"
            Case TipoBusqueda.IDEquipo
                Valor = "IDEquipo"
            Case TipoBusqueda.Equipo
                Valor = "Equipo"
        End Select

        Return Valor

    End Function

    ''' <summary>
    ''' Writes one entry through a separate instance, so this instance's fields are left alone and
    ''' only its error state and return value report the outcome. That instance has no command
    ''' assigned, so its insert runs outside any transaction set on this one.
    ''' </summary>
    Private Function _EscribeBitacora(ByVal _IDBodega As Long, ByVal _IDTipoProcesoBitacora As Integer, ByVal _IDUsuario As String, ByVal _IDEquipo As Integer, ByVal _SentenciaSQL As String, ByVal _FormaClase As String, ByVal _Mensaje As String, ByVal _MensajeError As String) As Boolean
        'Realiza el proceso de insercion de la bitacora
        _EscribeBitacora = Nothing

        Dim oSecuenciaB As New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaBitacora)
        Dim oTipoProcesoBitacora As New TipoProcesoBitacora_Class
        Dim oBitacora As New Bitacora_Class

        'Verifica que el tipo de proceso esta activo
        oTipoProcesoBitacora.IDTipoProcesoBitacora = _IDTipoProcesoBitacora
        oTipoProcesoBitacora.SeleccionaProceso()

        If Not oTipoProcesoBitacora.Err Then

            ' Logging is on only when Activo is exactly "SI". Any other value returns True without
            ' writing, so a disabled process type counts as success.
            If oTipoProcesoBitacora.Activo = "SI" Then
                'Genera la siguiente Secuencia para la bitacora
                'La secuencia se maneja para cada bodega
                oSecuenciaB.IDBodega = _IDBodega
                ' The key comes from a per-warehouse sequence, so it is generated before the
                ' insert, and a sequence error stops the write.
                oBitacora.IDBitacora = oSecuenciaB.GeneraSecuencia

                If Not oSecuenciaB.Err Then


                    oBitacora.IDBodega = _IDBodega
                    oBitacora.IDTipoProcesoBitacora = _IDTipoProcesoBitacora
                    oBitacora.IDUsuario = _IDUsuario
                    oBitacora.IDEquipo = _IDEquipo
                    ' The timestamp is taken from the web server's local clock at the moment of
                    ' writing, not from any value passed in.
                    oBitacora.FechaHora = DateTime.Now
                    oBitacora.SentenciaSQL = _SentenciaSQL
                    oBitacora.FormaClase = _FormaClase
                    oBitacora.Mensaje = _Mensaje
                    oBitacora.MensajeError = _MensajeError
                    oBitacora.Agrega()

                    If Not oBitacora.Err Then
                        _EscribeBitacora = True
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _EscribeBitacora = False
                        _Err = oBitacora.Err
                        _ErrorStr = oBitacora.ErrorStr
                    End If

                Else
                    _EscribeBitacora = False
                    _Err = oSecuenciaB.Err
                    _ErrorStr = oSecuenciaB.ErrorStr
                End If

            Else
                _EscribeBitacora = True
                _Err = False
                _ErrorStr = Nothing
            End If

        Else
            _EscribeBitacora = False
            _Err = oTipoProcesoBitacora.Err
            _ErrorStr = oTipoProcesoBitacora.ErrorStr
        End If

        'Libera los objetos
        oSecuenciaB = Nothing
        oBitacora = Nothing
        oTipoProcesoBitacora = Nothing

    End Function

#End Region

#Region "Metodos_Publicos"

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

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        Dim Valores As String

        Valores = "IDBitacora" & "," & _
                  "IDBodega" & "," & _
                  "Bodega" & "," & _
                  "IDTipoProcesoBitacora" & "," & _
                  "TipoProcesoBitacora" & "," & _
                  "IDEquipo" & "," & _
                  "Equipo"
        _ComboBusqueda(Valores, ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)

    End Function

#Region "Proceso Inserción de Bitácora"

    ''' <summary>
    ''' Requires a warehouse, a process type and a user. IDEquipo, the SQL text, the screen and the
    ''' messages may be 0 or Nothing and are stored as NULL.
    ''' </summary>
    Public Function AgregaBitacora(ByVal _IDBodega As Long, ByVal _IDTipoProcesoBitacora As Integer, ByVal _IDUsuario As String, ByVal _IDEquipo As Integer, ByVal _SentenciaSQL As String, ByVal _FormaClase As String, ByVal _Mensaje As String, ByVal _MensajeError As String) As Boolean
        'Proceso que sirve a todas las clases para el Rastro de la Bitácora

        Dim oBitacora As New Bitacora_Class
        Dim Valido As Boolean
        Valido = True

        ' A Long compared with Nothing is compared with 0, so warehouse 0 is rejected. An empty
        ' IDUsuario is also rejected, for the same reason as with strings.
        If _IDBodega = Nothing Then
            Valido = False
        End If

        If _IDTipoProcesoBitacora = Nothing Then
            Valido = False
        End If

        If _IDUsuario = Nothing Then
            Valido = False
        End If

        ' A rejected call returns False without touching _Err or _ErrorStr, so callers cannot tell
        ' missing arguments from a failed write except by checking Err.
        If Valido = True Then
            If _EscribeBitacora(_IDBodega, _IDTipoProcesoBitacora, _IDUsuario, _IDEquipo, _SentenciaSQL, _FormaClase, _Mensaje, _MensajeError) = True Then
                Valido = True
            Else
                Valido = False
            End If
        End If

        Return Valido

    End Function

    ''' <summary>
    ''' Shared entry point for other classes. It creates a new instance for each call and returns
    ''' only the Boolean, so the error text is not passed back.
    ''' </summary>
    Public Shared Function EscribeBitacora(ByVal _IDBodega As Long, ByVal _IDTipoProcesoBitacora As Integer, ByVal _IDUsuario As String, ByVal _IDEquipo As Integer, ByVal _SentenciaSQL As String, ByVal _FormaClase As String, ByVal _Mensaje As String, ByVal _MensajeError As String) As Boolean
        Dim oBitacora As New Bitacora_Class

        If oBitacora.AgregaBitacora(_IDBodega, _IDTipoProcesoBitacora, _IDUsuario, _IDEquipo, _SentenciaSQL, _FormaClase, _Mensaje, _MensajeError) = True Then
            EscribeBitacora = True
        Else
            EscribeBitacora = False
        End If

    End Function     'EscribeBitacora

#End Region

#End Region

End Class
