' Maps rows of the ConfiguracionReabasto table to properties and builds SQL text to insert,
' delete, update and select them. A row is keyed by warehouse, station and replenishment type.
' Each operation gets a database object from TipoDB and runs its statement either alone or on the
' shared Comando once that has been assigned. It then copies the object's Err and ErrorStr into
' the entity, so callers check those after every call. SeleccionaProceso reads one row by key and
' fills the properties, including the read-only display names, which nothing else here sets. The
' public methods only forward to their private counterparts.
Imports System.Web
Imports System.Data.SqlClient

Public Class ConfiguracionReabasto_Class
    Inherits EntidadGenerica_Class

#Region " Propiedades "

    ' Agregar para atributo de Transacción de Base de Datos
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True on the first assignment to Comando, and nothing here sets it back, so from then
    ''' on every statement in this class runs through that shared command.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Any assignment, Nothing included, switches all later calls to the overloads of EjecutaDB and
    ''' SeleccionaDB that take the command.
    ''' </summary>
    Public Overloads Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' IDBodega, IDEstacion and IDTipoReabasto together form the key used by Elimina, Modifica,
    ''' SeleccionaLlave and SeleccionaProceso.
    ''' </summary>
    Private _IDBodega As Int64

    Public Property IDBodega() As Int64
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Int64)
            _IDBodega = Value
        End Set
    End Property

    Private _IDEstacion As Int64

    Public Property IDEstacion() As Int64
        Get
            Return _IDEstacion
        End Get
        Set(ByVal Value As Int64)
            _IDEstacion = Value
        End Set
    End Property

    Private _IDTipoReabasto As String

    Public Property IDTipoReabasto() As String
        Get
            Return _IDTipoReabasto
        End Get
        Set(ByVal Value As String)
            _IDTipoReabasto = Value
        End Set
    End Property

    Private _IDPrioridadReabasto As Integer

    Public Property IDPrioridadReabasto() As Integer
        Get
            Return _IDPrioridadReabasto
        End Get
        Set(ByVal Value As Integer)
            _IDPrioridadReabasto = Value
        End Set
    End Property

    Private _UtilizarContenedor As String

    Public Property UtilizarContenedor() As String
        Get
            Return _UtilizarContenedor
        End Get
        Set(ByVal Value As String)
            _UtilizarContenedor = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by Selecciona and SeleccionaBusca, which keep just the rows whose warehouse is
    ''' listed for this user in UsuarioBodegaCompania.
    ''' </summary>
    Private _IDUsuario As String

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    ''' <summary>
    ''' Set only by SeleccionaProceso from the joined Bodega, Estacion and PrioridadReabasto rows;
    ''' these names stay Nothing until a key load succeeds.
    ''' </summary>
    Private _NombreBodega As String

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Private _NombreEstacion As String

    Public ReadOnly Property NombreEstacion() As String
        Get
            Return _NombreEstacion
        End Get
    End Property

    Private _NombrePrioridadReabasto As String

    Public ReadOnly Property NombrePrioridadReabasto() As String
        Get
            Return _NombrePrioridadReabasto
        End Get
    End Property

#End Region

#Region " Metodos Generador "

    ''' <summary>
    ''' Text values are embedded between single quotes with each single quote doubled, so a type of
    ''' O'X is written as 'O''X'; numeric values are written with ToString.
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO ConfiguracionReabasto (IDBodega, IDEstacion, IDTipoReabasto,"
        strSQL += " IDPrioridadReabasto, UtilizarContenedor)"
        strSQL += " VALUES ("
        strSQL += IDBodega.ToString & ","
        strSQL += IDEstacion.ToString & ",'"
        strSQL += Replace(IDTipoReabasto, "'", "''") & "',"
        strSQL += IDPrioridadReabasto.ToString & ",'"
        strSQL += Replace(UtilizarContenedor, "'", "''") & "')"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        ' The error state always reflects only the last statement run, overwriting any earlier
        ' error on this entity.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Matches on the full key; nothing in this method flags the case where no row matched.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM ConfiguracionReabasto"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDEstacion = " & IDEstacion.ToString
        strSQL += " AND IDTipoReabasto = '" & Replace(IDTipoReabasto, "'", "''") & "'"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Only the priority and the container flag can change, because the key columns appear only in
    ''' the WHERE clause; changing a key means deleting and adding again.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE ConfiguracionReabasto SET "
        strSQL += " IDPrioridadReabasto = " & IDPrioridadReabasto.ToString & ","
        strSQL += " UtilizarContenedor = '" & Replace(UtilizarContenedor, "'", "''") & "'"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDEstacion = " & IDEstacion.ToString
        strSQL += " AND IDTipoReabasto = '" & Replace(IDTipoReabasto, "'", "''") & "'"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' The inner joins drop configuration rows that lack a Bodega, a Estacion in the same
    ''' warehouse, or a PrioridadReabasto, so the list can be shorter than the table.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        strSQL = " SELECT CR.IDBodega, B.Nombre AS NombreBodega, CR.IDEstacion, E.Nombre AS NombreEstacion, CR.IDTipoReabasto, CR.IDPrioridadReabasto, "
        strSQL += " PR.Nombre AS NombrePrioridadReabasto, CR.UtilizarContenedor"
        strSQL += " FROM ConfiguracionReabasto AS CR INNER JOIN"
        strSQL += " Bodega AS B ON CR.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Estacion AS E ON CR.IDBodega = E.IDBodega AND CR.IDEstacion = E.IDEstacion INNER JOIN"
        strSQL += " PrioridadReabasto AS PR ON CR.IDPrioridadReabasto = PR.IDPrioridadReabasto"
        strSQL += " WHERE CR.IDBodega in (SELECT IDBodega "
        strSQL += " FROM UsuarioBodegaCompania "
        strSQL += " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "')"
        ' Caller ordering is appended only when _OrdenValido accepts it; otherwise rows come back
        ' in key order.
        If Not _OrdenValido() Then
            strSQL += " ORDER BY CR.IDBodega,CR.IDEstacion,CR.IDTipoReabasto"
        Else
            strSQL += " ORDER BY " & CStr(CampoOrdena).Trim() & " " & CStr(TipoOrdena).Trim()
        End If

        If _EsTransaccion Then
            ds = objDB.SeleccionaDB(strSQL, "ConfiguracionReabasto", Comando)
        Else
            ds = objDB.SeleccionaDB(strSQL, "ConfiguracionReabasto")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Same columns and joins as Selecciona, filtered by the full key instead of by user, so no
    ''' user restriction applies to this lookup.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        strSQL = " SELECT CR.IDBodega, B.Nombre AS NombreBodega, CR.IDEstacion, E.Nombre AS NombreEstacion, CR.IDTipoReabasto, CR.IDPrioridadReabasto, "
        strSQL += " PR.Nombre AS NombrePrioridadReabasto, CR.UtilizarContenedor"
        strSQL += " FROM ConfiguracionReabasto AS CR INNER JOIN"
        strSQL += " Bodega AS B ON CR.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Estacion AS E ON CR.IDBodega = E.IDBodega AND CR.IDEstacion = E.IDEstacion INNER JOIN"
        strSQL += " PrioridadReabasto AS PR ON CR.IDPrioridadReabasto = PR.IDPrioridadReabasto"
        strSQL += " WHERE CR.IDBodega = " & IDBodega.ToString
        strSQL += " AND CR.IDEstacion =  " & IDEstacion.ToString
        strSQL += " AND CR.IDTipoReabasto = '" & Replace(IDTipoReabasto, "'", "''") & "'"

        If _EsTransaccion Then
            ds = objDB.SeleccionaDB(strSQL, "ConfiguracionReabasto", Comando)
        Else
            ds = objDB.SeleccionaDB(strSQL, "ConfiguracionReabasto")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return ds
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        strSQL = " SELECT CR.IDBodega, B.Nombre AS NombreBodega, CR.IDEstacion, E.Nombre AS NombreEstacion, CR.IDTipoReabasto, CR.IDPrioridadReabasto, "
        strSQL += " PR.Nombre AS NombrePrioridadReabasto, CR.UtilizarContenedor"
        strSQL += " FROM ConfiguracionReabasto AS CR INNER JOIN"
        strSQL += " Bodega AS B ON CR.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Estacion AS E ON CR.IDBodega = E.IDBodega AND CR.IDEstacion = E.IDEstacion INNER JOIN"
        strSQL += " PrioridadReabasto AS PR ON CR.IDPrioridadReabasto = PR.IDPrioridadReabasto"
        strSQL += " WHERE CR.IDBodega in (SELECT IDBodega "
        strSQL += " FROM UsuarioBodegaCompania "
        strSQL += " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "')"
        ' Compared by the enum member's name. For example, CampoBusca "Estacion" with ValorBusca
        ' "Cen" adds E.Nombre LIKE 'Cen%', a prefix match. A name matching no Case adds no filter,
        ' leaving only the user restriction.
        Select Case CampoBusca
            Case TipoBusqueda.IDBodega.ToString
                ' Val reads only a leading number, so "12abc" gives 12 and "abc" gives 0;
                ' invariant culture makes any decimal separator a period in the SQL.
                strSQL += " AND CR.IDBodega = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case TipoBusqueda.Bodega.ToString
                strSQL += " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDEstacion.ToString
                strSQL += " AND CR.IDEstacion = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case TipoBusqueda.Estacion.ToString
                strSQL += " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDTipoReabasto.ToString
                strSQL += " AND CR.IDTipoReabasto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDPrioridadReabasto.ToString
                strSQL += " AND CR.IDPrioridadReabasto = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case TipoBusqueda.PrioridadReabasto.ToString
                strSQL += " AND PR.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.UtilizarContenedor.ToString
                strSQL += " AND CR.UtilizarContenedor LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        If Not _OrdenValido() Then
            strSQL += " ORDER BY CR.IDBodega,CR.IDEstacion,CR.IDTipoReabasto"
        Else
            strSQL += " ORDER BY " & CStr(CampoOrdena).Trim() & " " & CStr(TipoOrdena).Trim()
        End If

        If _EsTransaccion Then
            ds = objDB.SeleccionaDB(strSQL, "ConfiguracionAndenPatio", Comando)
        Else
            ds = objDB.SeleccionaDB(strSQL, "ConfiguracionAndenPatio")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Both the direction and the field must pass before they are appended raw to ORDER BY; if
    ''' either is rejected, the caller falls back to the fixed key order.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' Returns False when either ordering value compares equal to Nothing.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return False
        End If
        ' Direction is checked case-insensitively after trimming, but the caller appends the
        ' trimmed original text, so " desc " becomes "desc".
        Dim strTipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then
            Return False
        End If
        ' Accepts one identifier with an optional single prefix: "CR.IDEstacion" and
        ' "NombreBodega" pass, while "IDEstacion DESC", "B.Nombre;x" and "a.b.c" fail.
        Return System.Text.RegularExpressions.Regex.IsMatch(CStr(CampoOrdena).Trim(), "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$")
    End Function

    ''' <summary>
    ''' Depends on the three key properties being set beforehand; on success it overwrites every
    ''' property from the first returned row.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dt As DataTable
        Dim ds As DataSet

        ds = _SeleccionaLlave()

        ' When the query itself failed, the properties are left untouched and the database error
        ' stays in _Err and _ErrorStr.
        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                IDBodega = CType(dt.Rows(0).Item("IDBodega"), Int64)
                _NombreBodega = CType(dt.Rows(0).Item("NombreBodega"), String)
                IDEstacion = CType(dt.Rows(0).Item("IDEstacion"), Int64)
                _NombreEstacion = CType(dt.Rows(0).Item("NombreEstacion"), String)
                IDTipoReabasto = CType(dt.Rows(0).Item("IDTipoReabasto"), String)
                IDPrioridadReabasto = CType(dt.Rows(0).Item("IDPrioridadReabasto"), Integer)
                _NombrePrioridadReabasto = CType(dt.Rows(0).Item("NombrePrioridadReabasto"), String)
                UtilizarContenedor = CType(dt.Rows(0).Item("UtilizarContenedor"), String)
            Else
                ' An empty result is reported as an error carrying the key. For example, keys 3, 7
                ' and "A" end the message with ":3,7,A".
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionReabasto para el IDBodega,IDEstacion,IDTipoReabasto:"
                _ErrorStr += IDBodega.ToString & "," & IDEstacion.ToString & "," & IDTipoReabasto
            End If
        End If

        ' The DataSet and table are disposed here because the values have already been copied into
        ' the properties.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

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

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' The names in this list match TipoBusqueda members, so a chosen entry equals one Case in
    ''' SeleccionaBusca.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDEstacion,Estacion,IDTipoReabasto,IDPrioridadReabasto,PrioridadReabasto,UtilizarContenedor", ddlBusqueda)
    End Sub

#End Region

    ''' <summary>
    ''' Only the member names are used here, through ToString in SeleccionaBusca; the numeric values
    ''' are not read anywhere in this class.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDBodega = 0
        Bodega = 1
        IDEstacion = 2
        Estacion = 3
        IDTipoReabasto = 4
        IDPrioridadReabasto = 5
        PrioridadReabasto = 6
        UtilizarContenedor = 7
    End Enum

End Class
