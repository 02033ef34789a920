' Reads and writes rows of the UsuarioImpresora table, each of which links an IDUsuario to an
' IDBodega and an IDImpresora. Callers set the key properties, and optionally Comando or Conexion,
' before calling a public method. Each public method hands off to a private one. The private
' method builds the SQL text, runs it through the object returned by TipoDB("strConnSQL"), and
' copies that object's Err and ErrorStr into _Err and _ErrorStr, where callers check the outcome.
' Most queries join Bodega, Usuario and Impresora to add names. SeleccionaProceso copies the first
' row found back into the properties, while the other selects return the DataSet.
Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls

Imports LORSANIX.General_Module

Public Class UsuarioImpresora_Class
    Inherits EntidadGenerica_Class

#Region "      Declaraciones"

    'Opciones para consultar informacion de la tabla
    Public Enum OpcionConsulta
        ''' <summary>
        ''' SeleccionaLlave filters on all three key fields and is served by _SeleccionaLlave. The
        ''' other two values are turned into SQL by _CreaCondicion.
        ''' </summary>
        SeleccionaLlave = 0
        SeleccionaXUsuario = 1
        SeleccionaXUsuarioBodega = 2
    End Enum
    'Opciones para cuantas informacion de la tabla
    Public Enum OpcionCuenta
        ''' <summary>
        ''' Each value picks one WHERE clause in _CreaCuentaCondicion.
        ''' </summary>
        CuentaPorLlave = 0
        CuentaPorUsuario = 1
        CuentaPorImpresora = 2
    End Enum

    'Variables para Ejecucion de las consultas
    Dim _Comando As Object
    ''' <summary>
    ''' Only the Comando setter sets this to True, and nothing in the class sets it back, so from
    ''' then on every statement runs through that command.
    ''' </summary>
    Dim _EsTransaccion As Boolean = False
    Dim _Conexion As Object
    ''' <summary>
    ''' Only _CuentaPorCondicion reads this flag, and only when no transaction command has been set.
    ''' </summary>
    Dim _ConConexion As Boolean = False

    'Variables privadas con informacion de la tabla
    Dim _IDBodega As Integer
    Dim _IDUsuario As String
    Dim _IDImpresora As Integer

    ''' <summary>
    ''' The three name fields are filled only by _SeleccionaProceso from the joined tables and are
    ''' exposed read-only.
    ''' </summary>
    Dim _NombreBodega As String
    Dim _NombreUsuario As String
    Dim _NombreImpresora As String

    'Variables para el manejo de la informacion en SeleccionaBusca
    Private Enum TipoBusqueda
        ''' <summary>
        ''' Each member's name, through ToString (for example "IDBodega"), is compared as text with
        ''' CampoBusca in _SeleccionaBusca.
        ''' </summary>
        IDUsuario = 0
        Usuario = 1
        IDBodega = 2
        Bodega = 3
        IDImpresora = 4
        Impresora = 5
    End Enum

#End Region

#Region "      Propiedades"

    ''' <summary>
    ''' Assigning a command also switches the instance into transaction mode, so set it before
    ''' calling any data method that should join the caller's transaction.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Assigning a connection marks it for use, but only the counting query passes it on.
    ''' </summary>
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal Value As Object)
            _Conexion = Value
            _ConConexion = True
        End Set
    End Property

    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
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

    Public Property IDImpresora() As Integer
        Get
            Return _IDImpresora
        End Get
        Set(ByVal Value As Integer)
            _IDImpresora = Value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreUsuario() As String
        Get
            Return _NombreUsuario
        End Get
    End Property

    Public ReadOnly Property NombreImpresora() As String
        Get
            Return _NombreImpresora
        End Get
    End Property

#End Region

#Region "      Metodos Privados"

    ''' <summary>
    ''' Inserts one row from the current key properties. Single quotes in IDUsuario are doubled, so
    ''' O'Neil is written as 'O''Neil'. The two integer keys are written with ToString. The outcome
    ''' is reported only through _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Agrega()

        'Declaraciones
        Dim oData As Object
        Dim strSQL As String

        'Asignaciones
        'Creamos la instancia de la Clase de acceso a datos
        oData = TipoDB("strConnSQL")

        'Se crea la instruccion sql
        strSQL = "INSERT INTO UsuarioImpresora(IDUsuario,IDBodega,IDImpresora)"
        strSQL = strSQL & " VALUES ('" & Replace(IDUsuario, "'", "''") & "'," & IDBodega.ToString & "," & IDImpresora.ToString & ")"

        'Conexion a la BD con o sin transaccion
        If _EsTransaccion Then
            ' Passing Comando makes the insert run inside the caller's transaction.
            oData.EjecutaDB(strSQL, Comando)
        Else
            oData.EjecutaDB(strSQL)
        End If

        ' Errors are copied, not raised, so callers must test _Err after Agrega.
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes by IDUsuario and IDBodega. An IDImpresora of 0 leaves out the printer filter, so
    ''' IDUsuario "ana", IDBodega 3 and IDImpresora 0 delete every printer row for ana in bodega 3.
    ''' </summary>
    Private Sub _Elimina()

        'Declaraciones
        Dim oData As Object
        Dim strSQL As String

        'Asignaciones
        'Creamos la instancia de la Clase de acceso a datos
        oData = TipoDB("strConnSQL")

        strSQL = "DELETE FROM UsuarioImpresora"
        strSQL = strSQL & " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL = strSQL & " AND  IDBodega = " & IDBodega.ToString
        ' Only a nonzero IDImpresora narrows the delete to a single printer.
        If IDImpresora <> 0 Then
            strSQL = strSQL & " AND IDImpresora = " & IDImpresora.ToString
        End If

        'Conexion a la BD con o sin transaccion
        If _EsTransaccion Then
            oData.EjecutaDB(strSQL, Comando)
        Else
            oData.EjecutaDB(strSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Sub

    ''' <summary>
    ''' Returns every row. Because the joins are INNER, a row whose user, bodega or printer is
    ''' missing from its table is left out. Impresora is matched on both IDBodega and IDImpresora,
    ''' so a printer is identified per bodega.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        'Declaraciones
        Dim oData As Object
        Dim strSQL As String
        Dim dsDatos As DataSet

        'Asignaciones
        'Creamos la instancia de la Clase de acceso a datos
        oData = TipoDB("strConnSQL")

        strSQL = "SELECT UI.IDUsuario, U.Nombre AS NombreUsuario, UI.IDBodega, B.Nombre AS NombreBodega, UI.IDImpresora, I.Nombre AS NombreImpresora"
        strSQL = strSQL & " FROM UsuarioImpresora AS UI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Usuario AS U ON UI.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL = strSQL & " Impresora AS I ON UI.IDBodega = I.IDBodega AND UI.IDImpresora = I.IDImpresora"
        'Revisa si hay campos de ordenacion
        If CampoOrdena <> vbNullString And TipoOrdena <> vbNullString Then
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            strSQL = strSQL & " ORDER BY UI.IDUsuario, UI.IDBodega,  UI.IDImpresora"
        End If

        'Conexion a la BD con o sin transaccion
        If _EsTransaccion Then
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora", Comando), DataSet)
        Else
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora"), DataSet)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        'Regresa el dataset con informacion
        Return dsDatos

    End Function

    ''' <summary>
    ''' Returns the complete SELECT for SeleccionaXUsuario or SeleccionaXUsuarioBodega.
    ''' SeleccionaLlave has no case here, so it yields Nothing, and callers send it to
    ''' _SeleccionaLlave instead.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        'Funcion que regrega la condicion que se va a usar
        Dim strSQL As String

        'Crea la instruccion para saber que registros se van a seleccionar
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaXUsuario
                strSQL = "SELECT UI.IDUsuario, U.Nombre AS NombreUsuario, UI.IDBodega, B.Nombre AS NombreBodega, UI.IDImpresora, I.Nombre AS NombreImpresora"
                strSQL = strSQL & " FROM UsuarioImpresora AS UI INNER JOIN"
                strSQL = strSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
                strSQL = strSQL & " Usuario AS U ON UI.IDUsuario = U.IDUsuario INNER JOIN"
                strSQL = strSQL & " Impresora AS I ON UI.IDBodega = I.IDBodega AND UI.IDImpresora = I.IDImpresora"
                ' Filters by user only, so rows from every bodega for that user are returned,
                ' ordered by bodega and then printer.
                strSQL = strSQL & " WHERE UI.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                strSQL = strSQL & " ORDER BY UI.IDBodega, UI.IDImpresora"
            Case OpcionConsulta.SeleccionaXUsuarioBodega
                strSQL = "SELECT UI.IDUsuario, U.Nombre AS NombreUsuario, UI.IDBodega, B.Nombre AS NombreBodega, UI.IDImpresora, I.Nombre AS NombreImpresora"
                strSQL = strSQL & " FROM UsuarioImpresora AS UI INNER JOIN"
                strSQL = strSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
                strSQL = strSQL & " Usuario AS U ON UI.IDUsuario = U.IDUsuario INNER JOIN"
                strSQL = strSQL & " Impresora AS I ON UI.IDBodega = I.IDBodega AND UI.IDImpresora = I.IDImpresora"
                strSQL = strSQL & " WHERE UI.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                ' Adds the bodega filter on top of the user filter.
                strSQL = strSQL & " AND UI.IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " ORDER BY UI.IDBodega, UI.IDImpresora"
        End Select
        Return strSQL

    End Function

    ''' <summary>
    ''' Takes an Integer and passes it to _CreaCondicion, which expects OpcionConsulta; Option
    ''' Strict Off allows that implicit conversion.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet

        'Declaraciones
        Dim oData As Object
        Dim strSQL As String
        Dim dsDatos As DataSet

        'Asignaciones
        'Creamos la instancia de la Clase de acceso a datos
        oData = TipoDB("strConnSQL")

        'Creamos la instruccion sql
        strSQL = _CreaCondicion(OpcionConsulta)

        'Conexion a la BD con o sin transaccion
        If _EsTransaccion Then
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora", Comando), DataSet)
        Else
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora"), DataSet)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        'Regresa el dataset con informacion
        Return dsDatos

    End Function

    ''' <summary>
    ''' Selects the rows matching all three key properties, with their names.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        'Declaraciones
        Dim oData As Object
        Dim strSQL As String
        Dim dsDatos As DataSet

        'Asignaciones
        'Creamos la instancia de la Clase de acceso a datos
        oData = TipoDB("strConnSQL")

        strSQL = "SELECT UI.IDUsuario, U.Nombre AS NombreUsuario, UI.IDBodega, B.Nombre AS NombreBodega, UI.IDImpresora, I.Nombre AS NombreImpresora"
        strSQL = strSQL & " FROM UsuarioImpresora AS UI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Usuario AS U ON UI.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL = strSQL & " Impresora AS I ON UI.IDBodega = I.IDBodega AND UI.IDImpresora = I.IDImpresora"
        strSQL = strSQL & " WHERE UI.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL = strSQL & " AND UI.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND UI.IDImpresora = " & IDImpresora.ToString

        'Conexion a la BD con o sin transaccion
        If _EsTransaccion Then
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora", Comando), DataSet)
        Else
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora"), DataSet)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        'Regresa el dataset con informacion
        Return dsDatos

    End Function

    ''' <summary>
    ''' Searches on one field chosen by CampoBusca, using the text in ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        'Declaraciones
        Dim oData As Object
        Dim strSQL As String
        Dim dsDatos As DataSet

        'Asignaciones
        'Creamos la instancia de la Clase de acceso a datos
        oData = TipoDB("strConnSQL")

        strSQL = "SELECT UI.IDUsuario, U.Nombre AS NombreUsuario, UI.IDBodega, B.Nombre AS NombreBodega, UI.IDImpresora, I.Nombre AS NombreImpresora"
        strSQL = strSQL & " FROM UsuarioImpresora AS UI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Usuario AS U ON UI.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL = strSQL & " Impresora AS I ON UI.IDBodega = I.IDBodega AND UI.IDImpresora = I.IDImpresora"
        ' WHERE 1 = 1 lets each case below start with AND. If CampoBusca matches no case, no
        ' filter is added and every row is returned.
        strSQL = strSQL & " WHERE 1 = 1"

        Select Case CampoBusca
            Case TipoBusqueda.IDUsuario.ToString
                ' Text searches are prefix matches, so ValorBusca "ab" becomes LIKE 'ab%'.
                strSQL = strSQL & " AND UI.IDUsuario LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            ' "Estacion", one of the names offered by ComboBusqueda, is searched the same way as
            ' Usuario, against the user's Nombre.
            Case TipoBusqueda.Usuario.ToString, "Estacion"
                strSQL = strSQL & " AND U.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDBodega.ToString
                ' Val reads the leading number, so "12abc" gives 12, and "" or "abc" gives 0. The
                ' invariant culture keeps a decimal point in the SQL whatever the server locale.
                strSQL = strSQL & " AND UI.IDBodega = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case TipoBusqueda.Bodega.ToString
                strSQL = strSQL & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDImpresora.ToString
                strSQL = strSQL & " AND UI.IDImpresora = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case TipoBusqueda.Impresora.ToString
                strSQL = strSQL & " AND I.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        ' Uses the same ordering rule as _Selecciona.
        If CampoOrdena <> vbNullString And TipoOrdena <> vbNullString Then
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            strSQL = strSQL & " ORDER BY UI.IDUsuario, UI.IDBodega, UI.IDImpresora"
        End If

        'Conexion a la BD con o sin transaccion
        If _EsTransaccion Then
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora", Comando), DataSet)
        Else
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora"), DataSet)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        'Regresa el dataset con informacion
        Return dsDatos

    End Function

    ''' <summary>
    ''' Runs the chosen query and copies its first row into the key properties and the name fields,
    ''' overwriting what the caller set. An empty result is turned into an error.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        'Llena la informacion de la tabla en las variables privadas
        Dim oDataSet As DataSet
        Dim oDataTable As DataTable

        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaLlave
                oDataSet = _SeleccionaLlave()
            Case OpcionConsulta.SeleccionaXUsuario
                oDataSet = _Selecciona(OpcionConsulta)
            Case OpcionConsulta.SeleccionaXUsuarioBodega
                oDataSet = _Selecciona(OpcionConsulta)
        End Select

        ' The row is read only when the query itself reported no error.
        If Not _Err Then

            oDataTable = oDataSet.Tables(0)
            If oDataTable.Rows.Count > 0 Then

                'Si hay informacion en el DataTable
                IDUsuario = oDataTable.Rows(0).Item("IDUsuario")
                _NombreUsuario = oDataTable.Rows(0).Item("NombreUsuario")
                IDBodega = oDataTable.Rows(0).Item("IDBodega")
                _NombreBodega = oDataTable.Rows(0).Item("NombreBodega")
                IDImpresora = oDataTable.Rows(0).Item("IDImpresora")
                _NombreImpresora = oDataTable.Rows(0).Item("NombreImpresora")

            Else

                ' Unlike the Selecciona methods, which return an empty DataSet, this method treats
                ' no rows as a failure, with a message naming the keys that were searched.
                _Err = True

                'Si no hay informacion en el DataTable
                Select Case OpcionConsulta
                    Case OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad UsuarioImpresora para el IDBodega " & IDBodega.ToString & " IDUsuario " & IDUsuario & " IDImpresora " & IDImpresora.ToString
                    Case OpcionConsulta.SeleccionaXUsuario
                        _ErrorStr = "Falta información en la entidad UsuarioImpresora para IDUsuario " & IDUsuario.ToString
                    Case OpcionConsulta.SeleccionaXUsuarioBodega
                        _ErrorStr = "Falta información en la entidad UsuarioImpresora para el IDBodega " & IDBodega.ToString & " IDUsuario " & IDUsuario
                End Select
            End If
        End If

        If oDataSet IsNot Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

        If oDataTable IsNot Nothing Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Builds its filter only from key properties that hold a value. For example, IDBodega 2, an
    ''' empty IDUsuario and IDImpresora 0 add only AND UI.IDBodega = 2. If all three are unset,
    ''' every row is returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        'Declaraciones
        Dim oData As Object
        Dim strSQL As String
        Dim dsDatos As DataSet

        'Asignaciones
        'Creamos la instancia de la Clase de acceso a datos
        oData = TipoDB("strConnSQL")

        strSQL = "SELECT  UI.IDUsuario, U.Nombre AS NombreUsuario, UI.IDBodega, B.Nombre AS NombreBodega, UI.IDImpresora, I.Nombre AS NombreImpresora"
        strSQL = strSQL & " FROM UsuarioImpresora AS UI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON UI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Usuario AS U ON UI.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL = strSQL & " Impresora AS I ON UI.IDBodega = I.IDBodega AND UI.IDImpresora = I.IDImpresora"
        strSQL = strSQL & " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL = strSQL & " AND UI.IDBodega = " & IDBodega.ToString
        End If
        ' In Visual Basic, comparing a string with vbNullString treats Nothing and "" as equal, so
        ' both skip the user filter.
        If IDUsuario <> vbNullString Then
            strSQL = strSQL & " AND UI.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If
        If IDImpresora <> 0 Then
            strSQL = strSQL & " AND UI.IDImpresora = " & IDImpresora.ToString
        End If

        'Revisa si hay campos de ordenacion
        If CampoOrdena <> vbNullString And TipoOrdena <> vbNullString Then
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            strSQL = strSQL & " ORDER BY UI.IDUsuario, UI.IDBodega, UI.IDImpresora"
        End If

        'Conexion a la BD con o sin transaccion
        If _EsTransaccion Then
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora", Comando), DataSet)
        Else
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora"), DataSet)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        'Regresa el dataset con informacion
        Return dsDatos

    End Function

    ''' <summary>
    ''' Returns a Count(*) query on UsuarioImpresora alone, with no joins, so rows are counted even
    ''' when their names cannot be resolved. CuentaPorImpresora filters only on IDImpresora, so it
    ''' counts matches across every bodega.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        'Funcion que regrega la condicion que se va a usar
        Dim strSQL As String

        'Crea la condicion para cuantos registros hay
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave      'Cuenta por llave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM UsuarioImpresora"
                strSQL = strSQL & " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND IDImpresora = " & IDImpresora.ToString
            Case OpcionCuenta.CuentaPorUsuario    'Cuenta por usuario
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM UsuarioImpresora"
                strSQL = strSQL & " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
            Case OpcionCuenta.CuentaPorImpresora
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM UsuarioImpresora"
                strSQL = strSQL & " WHERE IDImpresora = " & IDImpresora.ToString
        End Select
        Return strSQL

    End Function

    ''' <summary>
    ''' Runs the counting query and returns the number found, or 0 when there are no rows. The
    ''' transaction command takes priority, then the connection set through Conexion, and otherwise
    ''' the data object's default connection.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        'Funcion que hace la cuenta de registros
        Dim strSQL As String    'Variable que almacena el comando sql a ejectuar
        Dim nRegistros As Integer = 0
        Dim oData As Object
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable

        'Crea la instancia a las Clases
        oData = TipoDB("strConnSQL")
        Dim CadenaOuter As String = General_Module.CadenaOuter()
        'Pone el comando sql
        strSQL = _CreaCuentaCondicion(OpcionCuenta, CadenaOuter)

        If _EsTransaccion Then
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora", Comando), DataSet)
        ElseIf _ConConexion Then
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora", Conexion), DataSet)
        Else
            dsDatos = CType(oData.SeleccionaDB(strSQL, "UsuarioImpresora"), DataSet)
        End If

        ' _Err and _ErrorStr are written here only when the query fails.
        If Not oData.err Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which converts to 0 when stored in the Integer.
                nRegistros = IIf(dtDatos.Rows(0).IsNull("nRegistros"), Nothing, dtDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = oData.Err
            _ErrorStr = oData.ErrorStr
        End If

        If dsDatos IsNot Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        If dtDatos IsNot Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

        'Regresa el numero de registros
        Return nRegistros

    End Function

#End Region

#Region "      Metodos Publicos"

    ''' <summary>
    ''' Inserts the row described by the current key properties; check _Err afterwards.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Deletes by the current keys; see _Elimina for how an IDImpresora of 0 is handled.
    ''' </summary>
    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' Sends SeleccionaLlave to _SeleccionaLlave because _CreaCondicion builds no query for it.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        If OpcionConsulta = OpcionConsulta.SeleccionaLlave Then Return _SeleccionaLlave()
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Returns nothing directly: results come back through the properties, and failures or an empty
    ''' result through _Err and _ErrorStr.
    ''' </summary>
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' The comma-separated field names offered in the list match the CampoBusca cases in
    ''' _SeleccionaBusca, with Estacion handled as Usuario.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDUsuario, Estacion, IDImpresora, Impresora", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' The count is computed as an Integer and widened to Double on return.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region

End Class
