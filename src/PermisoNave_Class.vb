''' <summary>
''' Keeps the PermisoNave records, each tying a user (IDUsuario) to a ship (IDNave) inside a
''' warehouse (IDBodega), and builds the SQL to add, delete, count and read them through the
''' database object returned by TipoDB("strConnSQL"). Every database method copies that object's Err
''' and ErrorStr into the inherited _Err and _ErrorStr, so callers check those after each call.
''' Assigning Comando makes every later statement run on that command instead of its own connection.
''' The read methods join Usuario, Bodega and Nave for display names, and the list queries take
''' their ORDER BY from _Ordenamiento. SeleccionaProceso loads one row by key into the properties
''' and the read-only name fields.
''' </summary>
Public Class PermisoNave_Class
    Inherits EntidadGenerica_Class 'Hereda las propiedades y metodos de la clase generica
    '-----------------------------------------------------------------------------------------------
    'Declaracion de Variables Privadas
    '-----------------------------------------------------------------------------------------------
    Private _Comando          As Object         'objeto Command para transacciones
    ''' <summary>
    ''' Turns True only in the Comando setter and is never reset here, so after the first assignment
    ''' all later operations on this instance use the shared command.
    ''' </summary>
    Private _EsTransaccion    As Boolean = False 'bandera que indica si es transaccion
    'Variables para los atributos de la clase
    Private _IDUsuario        As String
    Private _IDBodega         As Long
    Private _IDNave           As Long
    'Declaracion de Variables para Nombres de Catalogos
    Private _NombreUsuario    As String
    Private _NombreBodega     As String
    Private _NombreNave       As String
    '-----------------------------------------------------------------------------------------------
    'Declaracion de Enumeraciones
    '-----------------------------------------------------------------------------------------------
    Public Enum OpcionCuenta
        ''' <summary>
        ''' CuentaPorLlave counts rows matching the full IDUsuario, IDBodega and IDNave triple;
        ''' CuentaPorUsuario counts every row of the user, whatever the warehouse or ship.
        ''' </summary>
        CuentaPorLlave
        CuentaPorUsuario
    End Enum
    '-----------------------------------------------------------------------------------------------
    Private Enum TipoBusqueda
        ''' <summary>
        ''' The ordinals 0 to 7 follow the order of the field list passed to _ComboBusqueda in
        ''' ComboBusqueda, and the names returned for them are the ones _SeleccionaBusca recognises
        ''' in CampoBusca.
        ''' </summary>
        IDUsuario
        Nombre
        ApellidoPaterno
        ApellidoMaterno
        IDBodega
        Bodega
        IDNave
        Nave
    End Enum
    '-----------------------------------------------------------------------------------------------
    'Declaracion de Propiedades
    '-----------------------------------------------------------------------------------------------
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            ' Any assignment, even Nothing, switches the instance into transaction mode, so set
            ' the properties and then Comando before calling the write methods if they must share
            ' one transaction.
            _Comando = value
            _EsTransaccion = True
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
    
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    
    Public Property IDNave() As Long
        Get
            Return _IDNave
        End Get
        Set(ByVal Value As Long)
            _IDNave = Value
        End Set
    End Property
    
    ''' <summary>
    ''' The three name properties are read-only and are filled only by SeleccionaProceso; they stay
    ''' Nothing until it finds a row.
    ''' </summary>
    Public ReadOnly Property NombreUsuario() As String
        Get
            Return _NombreUsuario
        End Get
    End Property
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreNave() As String
        Get
            Return _NombreNave
        End Get
    End Property
    '-----------------------------------------------------------------------------------------------
    'Declaracion de Metodos Privados
    '-----------------------------------------------------------------------------------------------
    Private Sub _Agrega()
        ' The database object is late-bound, so EjecutaDB, SeleccionaDB, Err and ErrorStr are
        ' resolved at run time.
        Dim DB      As Object = TipoDB("strConnSQL")
        Dim Consulta As String

        Consulta = " INSERT INTO PermisoNave(IDUsuario,IDBodega,IDNave)"
        Consulta = Consulta & " VALUES ('"
        ' Doubling each apostrophe keeps a user id such as a'b inside the SQL string literal as
        ' a'b instead of closing it early.
        Consulta = Consulta & Replace(IDUsuario, "'", "''") & "',"
        Consulta = Consulta & IDBodega.ToString & ","
        Consulta = Consulta & IDNave.ToString & ")"

        ' With a command assigned the insert joins that command's transaction; otherwise the
        ' database object runs it alone.
        If _EsTransaccion Then
            DB.EjecutaDB(Consulta, Comando)
        Else
            DB.EjecutaDB(Consulta)
        End If
        ' The error state is overwritten on every call, so a success clears an earlier failure.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    '-----------------------------------------------------------------------------------------------
    Private Sub _Elimina()
        Dim DB      As Object = TipoDB("strConnSQL")
        Dim Consulta As String

        ' Removes only the row whose three key values all match the current properties.
        Consulta = "DELETE FROM PermisoNave"
        Consulta = Consulta & " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        Consulta = Consulta & " AND IDBodega = " & IDBodega.ToString
        Consulta = Consulta & " AND IDNave = " & IDNave.ToString

        If _EsTransaccion Then
            DB.EjecutaDB(Consulta, Comando)
        Else
            DB.EjecutaDB(Consulta)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _EliminaXUsuarioBodega()
        Dim DB       As Object = TipoDB("strConnSQL")
        Dim Consulta As String

        ' Leaves out the IDNave condition, so one call removes every ship permission the user
        ' holds in that warehouse.
        Consulta = "DELETE FROM PermisoNave"
        Consulta = Consulta & " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        Consulta = Consulta & " AND IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then
            DB.EjecutaDB(Consulta, Comando)
        Else
            DB.EjecutaDB(Consulta)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    '-----------------------------------------------------------------------------------------------
    Private Function _Selecciona() As DataSet
        Dim DB      As Object = TipoDB("strConnSQL")
        Dim Consulta As String
        Consulta = " SELECT PN.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, PN.IDBodega, U.ApellidoMaterno, B.Nombre AS NombreBodega, PN.IDNave, "
        Consulta = Consulta & " N.Nombre AS NombreNave"
        Consulta = Consulta & " FROM PermisoNave AS PN INNER JOIN"
        Consulta = Consulta & " Usuario AS U ON PN.IDUsuario = U.IDUsuario INNER JOIN"
        Consulta = Consulta & " Bodega AS B ON PN.IDBodega = B.IDBodega INNER JOIN"
        ' The ship join matches on both IDBodega and IDNave, so a ship is identified by its
        ' warehouse plus its own id, and permission rows with no matching user, warehouse or ship
        ' are left out of the result.
        Consulta = Consulta & " Nave AS N ON PN.IDBodega = N.IDBodega AND PN.IDNave = N.IDNave"
        ' Without a valid CampoOrdena and TipoOrdena the list is sorted by user, warehouse and
        ' ship.
        Consulta = Consulta & _Ordenamiento()
        If _EsTransaccion Then
            _Selecciona = DB.SeleccionaDB(Consulta, "PermisoNave", Comando)
        Else
            _Selecciona = DB.SeleccionaDB(Consulta, "PermisoNave")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Function _SeleccionaLlave() As DataSet
        Dim DB      As Object = TipoDB("strConnSQL")
        Dim Consulta As String

        Consulta = " SELECT PN.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, PN.IDBodega, U.ApellidoMaterno, B.Nombre AS NombreBodega, PN.IDNave, "
        Consulta = Consulta & " N.Nombre AS NombreNave"
        Consulta = Consulta & " FROM PermisoNave AS PN INNER JOIN"
        Consulta = Consulta & " Usuario AS U ON PN.IDUsuario = U.IDUsuario INNER JOIN"
        Consulta = Consulta & " Bodega AS B ON PN.IDBodega = B.IDBodega INNER JOIN"
        Consulta = Consulta & " Nave AS N ON PN.IDBodega = N.IDBodega AND PN.IDNave = N.IDNave"
        ' The filter on all three key columns narrows the result to at most the rows of that one
        ' permission.
        Consulta = Consulta & " WHERE PN.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        Consulta = Consulta & " AND PN.IDBodega = " & IDBodega.ToString
        Consulta = Consulta & " AND PN.IDNave = " & IDNave.ToString
        If _EsTransaccion Then
            _SeleccionaLlave = DB.SeleccionaDB(Consulta, "PermisoNave", Comando)
        Else
            _SeleccionaLlave = DB.SeleccionaDB(Consulta, "PermisoNave")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Function _SeleccionaBusca() As DataSet
        Dim DB      As Object = TipoDB("strConnSQL")
        Dim Consulta As String
        Consulta = " SELECT PN.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, PN.IDBodega, U.ApellidoMaterno, B.Nombre AS NombreBodega, PN.IDNave, "
        Consulta = Consulta & " N.Nombre AS NombreNave"
        Consulta = Consulta & " FROM PermisoNave AS PN INNER JOIN"
        Consulta = Consulta & " Usuario AS U ON PN.IDUsuario = U.IDUsuario INNER JOIN"
        Consulta = Consulta & " Bodega AS B ON PN.IDBodega = B.IDBodega INNER JOIN"
        Consulta = Consulta & " Nave AS N ON PN.IDBodega = N.IDBodega AND PN.IDNave = N.IDNave"
        ' The always-true WHERE 1 = 1 lets each optional condition below start with AND whether or
        ' not one is added.
        Consulta = Consulta & " WHERE 1 = 1"

        ' A CampoBusca outside these eight names adds no filter, so the query returns every
        ' permission row. The text fields match by prefix: ValorBusca "Ma" on Nombre finds every
        ' name starting with Ma.
        Select Case CampoBusca
            Case "IDUsuario"
                Consulta = Consulta & " AND PN.IDUsuario LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Nombre"
                Consulta = Consulta & " AND U.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ApellidoPaterno"
                Consulta = Consulta & " AND U.ApellidoPaterno LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ApellidoMaterno"
                Consulta = Consulta & " AND U.ApellidoMaterno LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDBodega"
                ' Val reads the leading number, so "12abc" filters on 12 and a non-numeric value
                ' filters on 0; the same holds for IDNave below.
                Consulta = Consulta & " AND PN.IDBodega = " & Val(ValorBusca)
            Case "Bodega"
                Consulta = Consulta & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDNave"
                Consulta = Consulta & " AND PN.IDNave = " & Val(ValorBusca)
            Case "Nave"
                Consulta = Consulta & " AND N.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        Consulta = Consulta & _Ordenamiento()
        If _EsTransaccion Then
            _SeleccionaBusca = DB.SeleccionaDB(Consulta, "PermisoNave", Comando)
        Else
            _SeleccionaBusca = DB.SeleccionaDB(Consulta, "PermisoNave")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function
    '-----------------------------------------------------------------------------------------------
    Private Sub _SeleccionaProceso()
        ' Reads by the current key properties, then overwrites them and the name fields with the
        ' first returned row.
        Dim Datos As DataSet = _SeleccionaLlave()
        Dim dt    As DataTable
        If Not _Err Then
            dt = Datos.Tables(0)
            ' An empty result is turned into an error whose message lists the key values that were
            ' searched for.
            If dt.Rows.Count > 0 Then
                IDUsuario = dt.Rows(0).Item("IDUsuario")
                ' The full user name is Nombre, ApellidoPaterno and ApellidoMaterno joined by
                ' single spaces.
                _NombreUsuario = dt.Rows(0).Item("NombreUsuario") + " " + dt.Rows(0).Item("ApellidoPaterno") + " " + dt.Rows(0).Item("ApellidoMaterno")
                IDBodega = dt.Rows(0).Item("IDBodega")
                _NombreBodega = dt.Rows(0).Item("NombreBodega")
                IDNave = dt.Rows(0).Item("IDNave")
                _NombreNave = dt.Rows(0).Item("NombreNave")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad " & "PermisoNave" & " " & "IDUsuario,IDBodega, IDNave "
                _ErrorStr &= IDUsuario & "," & IDBodega.ToString & "," & IDNave.ToString
            End If
        End If
        ' If _SeleccionaLlave failed, dt was never assigned, so each object is disposed only when
        ' it is not Nothing.
        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DB      As Object = TipoDB("strConnSQL")
        Dim Consulta As String

        Consulta = " SELECT PN.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, PN.IDBodega, U.ApellidoMaterno, B.Nombre AS NombreBodega, PN.IDNave, "
        Consulta = Consulta & " N.Nombre AS NombreNave"
        Consulta = Consulta & " FROM PermisoNave AS PN INNER JOIN"
        Consulta = Consulta & " Usuario AS U ON PN.IDUsuario = U.IDUsuario INNER JOIN"
        Consulta = Consulta & " Bodega AS B ON PN.IDBodega = B.IDBodega INNER JOIN"
        Consulta = Consulta & " Nave AS N ON PN.IDBodega = N.IDBodega AND PN.IDNave = N.IDNave"
        Consulta = Consulta & " WHERE 1 = 1"
        ' Each filter is added only when its property is set: an empty or Nothing IDUsuario and a
        ' zero IDBodega or IDNave mean any value. With only IDBodega = 3 set, the query lists
        ' every user's ships in warehouse 3.
        If IDUsuario <> Nothing Then
            Consulta = Consulta & " AND PN.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If
        If IDBodega <> 0 Then
            Consulta = Consulta & " AND PN.IDBodega = " & IDBodega.ToString
        End If
        If IDNave <> 0 Then
            Consulta = Consulta & " AND PN.IDNave = " & IDNave.ToString
        End If
       
        Consulta = Consulta & _Ordenamiento()
        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = DB.SeleccionaDB(Consulta, "PermisoNave", Comando)
        Else
            _SeleccionaBuscaGeneral = DB.SeleccionaDB(Consulta, "PermisoNave")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function
    Private Function _Ordenamiento() As String
        ' The default sort keeps the key order, matching the columns of the primary filter.
        Const OrdenDefault As String = " ORDER BY PN.IDUsuario,PN.IDBodega,PN.IDNave"
        ' An identifier is a word or a bracketed name, optionally joined by dots, such as
        ' PN.IDNave or [N].[Nombre].
        Const Identificador As String = "(?:\[[^\[\]]+\]|\w+)(?:\.(?:\[[^\[\]]+\]|\w+))*"
        ' If either sort setting is unset, the default order is used before any validation runs.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return OrdenDefault
        End If
        ' TipoOrdena is trimmed and upper-cased, so " desc " is accepted as DESC.
        Dim Tipo As String = Trim(CStr(TipoOrdena)).ToUpperInvariant()
        ' The sort text must be one or more identifiers separated by commas and nothing else. For
        ' example, "PN.IDNave, [N].[Nombre]" with "desc" gives " ORDER BY PN.IDNave, [N].[Nombre]
        ' DESC", while any text with other symbols falls back to the default.
        If (Tipo = "ASC" Or Tipo = "DESC") AndAlso _
           System.Text.RegularExpressions.Regex.IsMatch(CStr(CampoOrdena), "^\s*" & Identificador & "(?:\s*,\s*" & Identificador & ")*\s*$") Then
            Return " ORDER BY " & CampoOrdena & " " & Tipo
        End If
        Return OrdenDefault
    End Function
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim Campo As String

        ' Converts a TipoBusqueda ordinal into the CampoBusca name used by _SeleccionaBusca; for
        ' example, 4 gives "IDBodega". A value outside 0 to 7 returns Nothing, which leaves the
        ' search unfiltered.
        Select Case Seleccion
            Case TipoBusqueda.IDUsuario
                Campo = "IDUsuario"
            Case TipoBusqueda.Nombre
                Campo = "Nombre"
            Case TipoBusqueda.ApellidoPaterno
                Campo = "ApellidoPaterno"
            Case TipoBusqueda.ApellidoMaterno
                Campo = "ApellidoMaterno"
            Case TipoBusqueda.IDBodega
                Campo = "IDBodega"
            Case TipoBusqueda.Bodega
                Campo = "Bodega"
            Case TipoBusqueda.IDNave
                Campo = "IDNave"
            Case TipoBusqueda.Nave
                Campo = "Nave"
        End Select
        Return Campo
    End Function
    ''' <summary>
    ''' Builds only the count query for the chosen option; the cadOuter argument is not used in the
    ''' text.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim QRYString As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                QRYString = "SELECT Count(*) AS nRegistros"
                QRYString = QRYString & " FROM PermisoNave"
                QRYString = QRYString & " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                QRYString = QRYString & " AND IDBodega = " & IDBodega.ToString
                QRYString = QRYString & " AND IDNave = " & IDNave.ToString
            Case OpcionCuenta.CuentaPorUsuario
                QRYString = "SELECT Count(*) AS nRegistros"
                QRYString = QRYString & " FROM PermisoNave"
                QRYString = QRYString & " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End Select
        Return QRYString
    End Function
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim rs         As DataSet
        Dim cn         As Object
        Dim QRYString  As String
        Dim cadOuter   As String
        Dim dt         As DataTable
        Dim CantidadRegistros As Integer = 0

        cn = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()
        ' QRYString starts as Nothing, and the & operator treats it as empty, so the result is
        ' just the text from _CreaCuentaCondicion.
        QRYString = QRYString & _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        If _EsTransaccion Then
            rs = cn.SeleccionaDB(QRYString, "PermisoNave", Comando)
        Else
            rs = cn.SeleccionaDB(QRYString, "PermisoNave")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
        If Not cn.err Then
            dt = rs.Tables(0)

            If dt.Rows.Count > 0 Then
                ' A null count becomes Nothing, which converts to 0 for the Integer, so the method
                ' returns 0 when there are no rows, on null and on a query error.
                CantidadRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = cn.Err
            _ErrorStr = cn.ErrorStr
        End If

        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        ' The Integer count is widened to Double on return. A nonzero CuentaPorLlave result means
        ' the exact triple is already stored.
        Return CantidadRegistros
    End Function
    '-----------------------------------------------------------------------------------------------
    'Declaracion de Metedos Publicos
    '-----------------------------------------------------------------------------------------------
    Public Sub Agrega()
        ' The public methods pass straight through to their private counterparts, so all state
        ' rules above apply to them unchanged.
        _Agrega()
    End Sub
    '-----------------------------------------------------------------------------------------------
    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub EliminaXUsuarioBodega()
        _EliminaXUsuarioBodega()
    End Sub
    '-----------------------------------------------------------------------------------------------
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    '-----------------------------------------------------------------------------------------------
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    '-----------------------------------------------------------------------------------------------
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    '-----------------------------------------------------------------------------------------------
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    '-----------------------------------------------------------------------------------------------
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    '----------------------------------------------------------------------------------------------
    Public Sub ComboBusqueda(ByRef ddlBusqueda)
        ' The comma-separated field list is in the same order as the TipoBusqueda ordinals, so a
        ' list position chosen by the user can be turned back into a field name through
        ' ComboSeleccion.
        _ComboBusqueda("IDUsuario,Nombre,ApellidoPaterno,ApellidoMaterno,IDBodega,Bodega,IDNave,Nave", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    ''' <summary>
    ''' Runs under the same transaction rule as the other queries and also sets the error state.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
