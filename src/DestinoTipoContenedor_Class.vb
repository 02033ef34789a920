' Maps rows of the DestinoTipoContenedor table, each pairing a destino code with a container type
' code, to an object that can insert, delete, list, search, load by key and count them. Each
' operation builds SQL text from the object's properties, quoting text through _Comillas and
' checking sort settings through _Ordena. It then sends that text to the late-bound connection
' returned by TipoDB("strConnSQL"). Most operations copy the connection's Err and ErrorStr into
' _Err and _ErrorStr afterwards. Once Comando is assigned, every statement goes through that
' command. SeleccionaProceso is the only path that fills the two read-only name properties.
Option Explicit On 
Imports System.Data
Imports System.Text.RegularExpressions
Public Class DestinoTipoContenedor_Class
    Inherits EntidadGenerica_Class
    '*****************************************************************************************
    '
    ' Nombre del Modulo: DestinoTipoContenedor_Class
    '
    ' Fecha de generación: 07/07/2005
    '
    '*****************************************************************************************
    ' MODULO QUE IMPLEMENTA LAS FUNCIONES DE SELECCIÓN, INSERCIÓN,
    ' ELIMINACION Y MODIFICACION DE DATOS EN LA ENTIDAD  DestinoTipoContenedor
    '
    '*****************************************************************************************
#Region " Variables Privadas "

    ' objeto comando para transacciones
    Private _Comando As Object
    ' Bandera que indica si la clase corre bajo transaccion
    Private _EsTransaccion As Boolean = False

    ' Codigo del Destino
    Private _IDDestino As String
    ' Codigo del tipo contenedor
    Private _IDTipoContenedor As Integer

    ' Nombre del Destino
    Private _NombreDestino As String
    ' Descripción del Tipo de contenedor
    Private _NombreTipoContenedor As String
#End Region

#Region " Propiedades "
    ''' <summary>
    ''' Define el comando de transacción
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning any value, even Nothing, sets the flag, and nothing in this class clears
            ' it, so from then on every query and statement is passed to EjecutaDB or SeleccionaDB
            ' together with this command.
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Codigo del tipo de contenedor
    ''' </summary>
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    ''' <summary>
    ''' IDDestino is text and always goes into SQL quoted through _Comillas, while IDTipoContenedor
    ''' is written as a bare number.
    ''' </summary>
    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)

            _IDDestino = Value
        End Set
    End Property

    ''' <summary>
    ''' NombreDestino and NombreTipoContenedor are written only by _SeleccionaProceso from the
    ''' joined Destino and TipoContenedor rows, and Reinicia leaves them as they were.
    ''' </summary>
    Public ReadOnly Property NombreDestino() As String
        Get
            Return _NombreDestino
        End Get
    End Property

    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property
#End Region

#Region " Métodos Privados "

    '
    ' Nombre:		    _Comillas
    '
    ' Descripción:	    Duplica las comillas simples de un valor para usarlo dentro de una cadena SQL
    '
    Private Function _Comillas(ByVal Valor As String) As String
        ' Example: a'b becomes a''b, which the server reads back as a'b inside the quoted literal.
        Return Replace(Valor, "'", "''")
    End Function

    '
    ' Nombre:		    _Ordena
    '
    ' Descripción:	    Construye la cláusula ORDER BY con el campo y el tipo de ordenamiento
    '
    Private Function _Ordena() As String
        ' CStr of a Nothing value yields Nothing, which the first check below rejects.
        Dim strCampo As String = CStr(CampoOrdena)
        Dim strTipo As String = CStr(TipoOrdena)
        ' A name part is a run of letters, digits and underscores, or a bracketed name in which a
        ' closing bracket is written ]]. Parts may be joined with dots, and each name may carry
        ' ASC or DESC, so "D.Nombre DESC, [Tipo]]X]" passes.
        Dim strParte As String = "(?:\w+|\[(?:[^\]]|\]\])+\])"
        Dim strNombre As String = strParte & "(?:\." & strParte & ")*(?:\s+(?:ASC|DESC))?"
        ' Any other text, such as one containing a semicolon, quote or parenthesis, makes the
        ' whole clause empty, so the query runs without ORDER BY instead of carrying unchecked
        ' text.
        If strCampo Is Nothing OrElse Not Regex.IsMatch(strCampo, "^\s*" & strNombre & "(?:\s*,\s*" & strNombre & ")*\s*$", RegexOptions.IgnoreCase) Then
            Return ""
        End If
        ' The direction may only be blank, ASC or DESC in any letter case. A Nothing direction is
        ' accepted and just leaves a trailing space.
        If strTipo IsNot Nothing AndAlso Not Regex.IsMatch(strTipo, "^\s*(?:ASC|DESC)?\s*$", RegexOptions.IgnoreCase) Then
            Return ""
        End If
        ' Example: CampoOrdena "NombreDestino" and TipoOrdena "desc" give " ORDER BY NombreDestino
        ' desc", which the selects append after their FROM or WHERE text.
        Return " ORDER BY " & strCampo & " " & strTipo
    End Function

    '
    ' Nombre:		    _Agrega
    '
    ' Descripción:	    Inserta los datos de la entidad DestinoTipoContenedor en la base de datos
    '
    Private Sub _Agrega()
        ' TipoDB returns an Object, so EjecutaDB, SeleccionaDB, Err and ErrorStr are bound at run
        ' time, and a wrong member name fails only when the line executes.
        Dim cnnConexion As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        'construcción del comando SQL
        strSQL = "INSERT INTO DestinoTipoContenedor(IDDestino, IDTipoContenedor)"
        ' Example: IDDestino "AB'1" and IDTipoContenedor 7 produce VALUES ('AB''1',7).
        strSQL += " VALUES ('" & _Comillas(IDDestino) & "'," & IDTipoContenedor.ToString & ")"
        If _EsTransaccion Then
            cnnConexion.EjecutaDB(strSQL, Comando)
        Else
            cnnConexion.EjecutaDB(strSQL)
        End If
        ' The connection's error state is copied after the call, so callers learn of failure
        ' through _Err and _ErrorStr rather than through an exception.
        _Err = cnnConexion.Err
        _ErrorStr = cnnConexion.ErrorStr
    End Sub

    '
    ' Nombre:		    _Elimina
    '
    ' Descripción:	    Eliminar los datos de la entidad DestinoTipoContenedor de la base de datos
    '
    Private Sub _Elimina()
        Dim cnnConexion As Object = TipoDB("strConnSQL")
        Dim strSql As String
        'construcción del comando SQL
        strSql = "DELETE FROM DestinoTipoContenedor"
        ' Both key columns are matched, so only that one pairing of destino and container type is
        ' removed.
        strSql += " WHERE IDDestino = '" & _Comillas(IDDestino) & "'"
        strSql += " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        If _EsTransaccion Then
            cnnConexion.EjecutaDB(strSql, Comando)
        Else
            cnnConexion.EjecutaDB(strSql)
        End If
        _Err = cnnConexion.Err
        _ErrorStr = cnnConexion.ErrorStr
    End Sub

    '
    ' Nombre:		    _Selecciona
    '
    ' Descripción:	    Selecciona todos los datos de la entidad DestinoTipoContenedor para mostrarlos en un datatable
    '
    Private Function _Selecciona() As DataSet
        Dim cnnConexion As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dts As DataSet
        ' construcción del comando SQL
        strSQL = "SELECT DT.IDDestino, D.Nombre AS NombreDestino, DT.IDTipoContenedor, T.Nombre AS NombreTipoContenedor"
        ' Inner joins drop any pairing whose destino or container type has no row in Destino or
        ' TipoContenedor, so such pairings are not listed here even though the counts still
        ' include them.
        strSQL += " FROM DestinoTipoContenedor AS DT INNER JOIN"
        strSQL += " Destino AS D ON DT.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " TipoContenedor AS T ON DT.IDTipoContenedor = T.IDTipoContenedor"
        ' _Ordena returns empty text when the sort settings fail its checks, leaving the rows in
        ' whatever order the server returns.
        strSQL += _Ordena()
        If _EsTransaccion Then
            dts = cnnConexion.SeleccionaDB(strSQL, "DestinoTipoContenedor", Comando)
        Else
            dts = cnnConexion.SeleccionaDB(strSQL, "DestinoTipoContenedor")
        End If
        _Err = cnnConexion.Err
        _ErrorStr = cnnConexion.ErrorStr
        Return dts
    End Function


    Private Enum TipoBusqueda As Integer
        IDDestino
        Destino
        IDTipoContenedor
        TipoContenedor
    End Enum

    Private Enum TipoBusquedaAlias As Integer
        IDTipoContenedor
    End Enum

    ''' <summary>
    ''' PorDestino filters on the quoted text code and PorTipoContenedor on the bare integer. A
    ''' value outside the enum matches no case, and Nothing is returned as the SQL text.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim cadena As String
        Select Case OpcionConsulta
            Case TipoConsulta.PorDestino
                'construcción del comando SQL
                cadena = "SELECT  DT.IDDestino, D.Nombre AS NombreDestino, DT.IDTipoContenedor, T.Nombre AS NombreTipoContenedor"
                cadena += " FROM DestinoTipoContenedor AS DT INNER JOIN"
                cadena += " Destino AS D ON DT.IDDestino = D.IDDestino INNER JOIN"
                cadena += " TipoContenedor AS T ON DT.IDTipoContenedor = T.IDTipoContenedor"
                cadena += " WHERE DT.IDDestino = '" & _Comillas(IDDestino) & "'"

            Case TipoConsulta.PorTipoContenedor
                'construcción del comando SQL
                cadena = "SELECT  DT.IDDestino, D.Nombre AS NombreDestino, DT.IDTipoContenedor, T.Nombre AS NombreTipoContenedor"
                cadena += " FROM DestinoTipoContenedor AS DT INNER JOIN"
                cadena += " Destino AS D ON DT.IDDestino = D.IDDestino INNER JOIN"
                cadena += " TipoContenedor AS T ON DT.IDTipoContenedor = T.IDTipoContenedor"
                cadena += " WHERE DT.IDTipoContenedor = " & IDTipoContenedor.ToString
        End Select
        Return cadena
    End Function

    ''' <summary>
    ''' Same flow as the unfiltered select, but _Ordena is not applied, so these filtered results
    ''' have no ORDER BY.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim cnnConexion As Object = TipoDB("strConnSQL")
        Dim strSql As String
        Dim dts As DataSet

        strSql = _CreaCadenaConsulta(OpcionConsulta)
        If _EsTransaccion Then
            dts = cnnConexion.SeleccionaDB(strSql, "DestinoTipoContenedor", Comando)
        Else
            dts = cnnConexion.SeleccionaDB(strSql, "DestinoTipoContenedor")
        End If
        _Err = cnnConexion.Err
        _ErrorStr = cnnConexion.ErrorStr
        Return dts
    End Function
    '
    ' Nombre:		    _SeleccionaLlave
    '
    ' Descripción:	    Selecciona un solo dato de la entidad DestinoTipoContenedor
    '
    Private Function _SeleccionaLlave() As DataSet
        Dim cnnConexion As Object = TipoDB("strConnSQL")
        Dim strSql As String
        Dim dts As DataSet
        'construcción del comando SQL
        strSql = "SELECT DT.IDDestino, D.Nombre AS NombreDestino, DT.IDTipoContenedor, T.Nombre AS NombreTipoContenedor"
        strSql += " FROM DestinoTipoContenedor AS DT INNER JOIN"
        strSql += " Destino AS D ON DT.IDDestino = D.IDDestino INNER JOIN"
        strSql += " TipoContenedor AS T ON DT.IDTipoContenedor = T.IDTipoContenedor"
        ' Filtering on both key columns returns at most the row of that single pairing, which
        ' _SeleccionaProceso reads as the object's current record.
        strSql += " WHERE DT.IDDestino = '" & _Comillas(IDDestino) & "'"
        strSql += " AND DT.IDTipoContenedor = " & IDTipoContenedor.ToString
        If _EsTransaccion Then
            dts = cnnConexion.SeleccionaDB(strSql, "DestinoTipoContenedor", Comando)
        Else
            dts = cnnConexion.SeleccionaDB(strSql, "DestinoTipoContenedor")
        End If
        _Err = cnnConexion.Err
        _ErrorStr = cnnConexion.ErrorStr
        Return dts
    End Function
    '
    ' Nombre:		    _SeleccionaBusca
    '
    ' Descripción:	    Selecciona varios datos de la entidad DestinoTipoContenedor para mostrarlos en un datatable
    '
    Private Function _SeleccionaBusca() As DataSet
        Dim cnnConexion As Object = TipoDB("strConnSQL")
        Dim strSql As String
        Dim dts As DataSet
        ' construcción del comando SQL
        strSql = "SELECT DT.IDDestino, D.Nombre AS NombreDestino, DT.IDTipoContenedor, T.Nombre AS NombreTipoContenedor"
        strSql += " FROM DestinoTipoContenedor AS DT INNER JOIN"
        strSql += " Destino AS D ON DT.IDDestino = D.IDDestino INNER JOIN"
        strSql += " TipoContenedor AS T ON DT.IDTipoContenedor = T.IDTipoContenedor"
        ' "1 = 1" is always true, letting each search branch append its condition with a leading
        ' AND. A CampoBusca that matches no case leaves every joined row in the result.
        strSql += " WHERE  1 = 1"

        Select Case CampoBusca
            Case "IDDestino"
                ' Text fields use a prefix match: ValorBusca "MX" becomes LIKE 'MX%' and finds
                ' codes that start with MX. A % or _ inside the value keeps its LIKE meaning,
                ' since only quotes are doubled.
                strSql += " AND DT.IDDestino LIKE '" & _Comillas(ValorBusca) & "%'"
            Case "Destino"
                strSql += " AND D.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"
            Case "IDTipoContenedor"
                ' Only plain whole-number text is placed unquoted in the SQL. Any other text forces
                ' an empty result through "1 = 0" instead of producing invalid SQL.
                If ValorBusca IsNot Nothing AndAlso Regex.IsMatch(CStr(ValorBusca), "^\s*[-+]?[0-9]+\s*$") Then
                    strSql += " AND DT.IDTipoContenedor = " & ValorBusca
                Else
                    strSql += " AND 1 = 0"
                End If
            Case "TipoContenedor"
                strSql += " AND T.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"
        End Select

        strSql += _Ordena()

        If _EsTransaccion Then
            dts = cnnConexion.SeleccionaDB(strSql, "DestinoTipoContenedor", Comando)
        Else
            dts = cnnConexion.SeleccionaDB(strSql, "DestinoTipoContenedor")
        End If

        _Err = cnnConexion.Err
        _ErrorStr = cnnConexion.ErrorStr
        Return dts
    End Function

    ''' <summary>
    ''' Loads one pairing by key into the object by running _SeleccionaLlave and, when no error is
    ''' reported, copying the first row's four columns into the properties.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        'si existe el registro en la base de datos SQL recupera los datos y los copia en las propiedades del objeto

        Dim dts As DataSet
        Dim dtt As DataTable

        dts = _SeleccionaLlave()

        ' When the select itself failed, _Err and _ErrorStr already hold the connection's message,
        ' and the properties keep their previous values.
        If Not _Err Then
            dtt = dts.Tables(0)

            If dtt.Rows.Count > 0 Then
                ' Convierte cada uno de los campos del registro en propiedades del objeto

                IDDestino = CStr(dtt.Rows(0).Item("IDDestino"))
                _NombreDestino = CStr(dtt.Rows(0).Item("NombreDestino"))
                IDTipoContenedor = CInt(dtt.Rows(0).Item("IDTipoContenedor"))
                _NombreTipoContenedor = CStr(dtt.Rows(0).Item("NombreTipoContenedor"))

            Else
                ' An empty result is also reported through _Err, with a message naming both key
                ' values. For example, IDDestino "AB" and IDTipoContenedor 7 end the message with
                ' "IDDestino AB IDTipoContenedor 7".
                _Err = True
                _ErrorStr = "Falta información en la entidad DestinoTipoContenedor para el IDDestino " & IDDestino & " IDTipoContenedor " & IDTipoContenedor.ToString

            End If
        End If

        ' dtt stays Nothing when the select failed, so each object is checked before it is
        ' disposed.
        If (Not dts Is Nothing) Then
            dts.Dispose()
            dts = Nothing
        End If
        If (Not dtt Is Nothing) Then
            dtt.Dispose()
            dtt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps a list position to the field name that _SeleccionaBusca recognizes in CampoBusca.
    ''' Positions 0 to 3 follow the order passed by ComboBusqueda, and any other number returns
    ''' Nothing, which matches no search case.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strSeleccion As String
        Select Case Seleccion
            Case (0)
                strSeleccion = "IDDestino"
            Case (1)
                strSeleccion = "Destino"
            Case (2)
                strSeleccion = "IDTipoContenedor"
            Case (3)
                strSeleccion = "TipoContenedor"
        End Select
        Return strSeleccion
    End Function

    ''' <summary>
    ''' Clears the key and the error state. Comando, the transaction flag and the two name
    ''' properties keep their values, so a reused object still sends its statements through the
    ''' earlier command.
    ''' </summary>
    Private Sub _Reinicia()
        IDDestino = Nothing
        ' Assigning Nothing to an Integer stores 0.
        IDTipoContenedor = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub

#End Region

#Region " Métodos Públicos "
    ''' <summary>
    ''' Count queries read DestinoTipoContenedor alone, without the joins the selects use. A pairing
    ''' whose Destino or TipoContenedor row is missing is therefore counted here but not returned by
    ''' SeleccionaLlave.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim strCuenta As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                ' CuentaPorLlave yields 0 or the number of rows with that exact pairing, while the
                ' other two options count every pairing of one destino or of one container type.
                ' An option outside these three cases returns Nothing.
                strCuenta = "SELECT Count(*) AS nRegistros"
                strCuenta += " FROM DestinoTipoContenedor"
                strCuenta += " WHERE IDDestino = '" & _Comillas(IDDestino) & "'"
                strCuenta += " AND IDTipoContenedor = " & IDTipoContenedor.ToString
            Case OpcionCuenta.CuentaPorDestino
                strCuenta = "SELECT Count(*) AS nRegistros"
                strCuenta += " FROM DestinoTipoContenedor"
                strCuenta += " WHERE IDDestino = '" & _Comillas(IDDestino) & "'"
            Case OpcionCuenta.CuentaPorTipoContenedor
                strCuenta = "SELECT Count(*) AS nRegistros"
                strCuenta += " FROM DestinoTipoContenedor"
                strCuenta += " WHERE IDTipoContenedor = " & IDTipoContenedor.ToString
        End Select
        Return strCuenta
    End Function

    ''' <summary>
    ''' Returns the count as a Double although it is held in an Integer. On a connection error the
    ''' result stays 0 and the error is copied, while a successful count leaves any earlier _Err
    ''' unchanged.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim dblCuenta As Integer = 0
        Dim cnnConexion As Object = TipoDB("strConnSQL")
        CadenaOuter()
        Dim strSQL As String = _CreaCuentaCondicion(OpcionCuenta)
        Dim dts As DataSet
        Dim dtt As DataTable

        If _EsTransaccion Then
            dts = cnnConexion.SeleccionaDB(strSQL, "DestinoTipoContenedor", Comando)
        Else
            dts = cnnConexion.SeleccionaDB(strSQL, "DestinoTipoContenedor")
        End If

        If Not cnnConexion.err Then

            dtt = dts.Tables(0)

            If dtt.Rows.Count > 0 Then
                ' A NULL count maps to Nothing, which CInt turns into 0. For example, three rows
                ' for destino "AB" under CuentaPorDestino return 3.
                dblCuenta = CInt(IIf(dtt.Rows(0).IsNull("nRegistros"), Nothing, dtt.Rows(0).Item("nRegistros")))
            End If
        Else
            _Err = cnnConexion.Err
            _ErrorStr = cnnConexion.ErrorStr

        End If
        'libera memoria
        If (Not dts Is Nothing) Then
            dts.Dispose()
            dts = Nothing
        End If
        If (Not dtt Is Nothing) Then
            dtt.Dispose()
            dtt = Nothing
        End If
        Return dblCuenta
    End Function
#End Region

#Region " Interface "

    ''' <summary>
    ''' The public members below only forward to the private implementations, so changes in behavior
    ''' belong in the private methods.
    ''' </summary>
    Public Sub Agrega()
        Me._Agrega()
    End Sub
    Public Sub Elimina()
        Me._Elimina()
    End Sub
    Public Function Selecciona() As DataSet
        Selecciona = Me._Selecciona()
    End Function

    ''' <summary>
    ''' PorDestino filters by IDDestino and PorTipoContenedor by IDTipoContenedor, both read from
    ''' the properties at the moment of the call.
    ''' </summary>
    Public Enum TipoConsulta As Integer
        PorDestino
        PorTipoContenedor
    End Enum
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = Me._SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function
    Public Sub SeleccionaProceso()
        'recupera los datos si existe el registro en la base de datos SQL
        _SeleccionaProceso()
    End Sub
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The names are listed in the same order as ComboSeleccion's indices, so position 2 in the
        ' list corresponds to the "IDTipoContenedor" search.
        Me._ComboBusqueda("IDDestino, Destino, IDTipoContenedor, TipoContenedor", ddlBusqueda)

    End Sub
    Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function
    Sub Reinicia()
        Me._Reinicia()
    End Sub

    Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorDestino
        CuentaPorTipoContenedor
    End Enum

    ''' <summary>
    ''' The result is always a whole number of matching rows, even though its type is Double.
    ''' </summary>
    Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region

End Class
