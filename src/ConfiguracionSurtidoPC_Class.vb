' Reads and writes rows of the ConfiguracionSurtidoPC table, which pairs a warehouse (IDBodega)
' and a company (IDCompania) with a product code (IDProducto). Callers set the key and filter
' properties, then call a public method that forwards to a private routine. Each routine builds a
' SQL string, runs it through the object returned by TipoDB("strConnSQL"), and copies that
' object's Err and ErrorStr into the entity. Setting Comando or Conexion changes how later queries
' run, and the shown code never clears either setting. The list queries only return warehouses
' that UsuarioBodegaCompania links to IDUsuario for the same company.
Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions

Public Class ConfiguracionSurtidoPC_Class
    Inherits EntidadGenerica_Class

#Region "Variables Globales Privadas"

    ''' <summary>
    ''' Set only through the Comando property, which also turns on _EsTransaccion.
    ''' </summary>
    Private _Comando As Object
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Set only through the Conexion property, which also turns on _ConConexion.
    ''' </summary>
    Private _Conexion As Object
    Private _ConConexion As Boolean = False

    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDProducto As String

    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String

    Private _IDUsuario As String

#End Region

#Region "Variables Globales Publicas"

    ''' <summary>
    ''' Assigning any value, even Nothing, puts the entity in transactional mode. From then on,
    ''' inserts, deletes and selects pass this command to EjecutaDB or SeleccionaDB.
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
    ''' Only the select routines use this connection. Agrega and Elimina ignore it, and a command
    ''' set through Comando takes precedence over it.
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

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    ''' <summary>
    ''' The three name properties are filled only by SeleccionaProceso, from the joined Bodega,
    ''' Compania and Producto rows.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

    ''' <summary>
    ''' Identifies the user whose warehouse permissions limit Selecciona, SeleccionaBusca and
    ''' SeleccionaBuscaGeneral.
    ''' </summary>
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

#End Region

#Region "Funciones y Procedimientos Privados"

    ''' <summary>
    ''' The numeric keys are written unquoted, and IDProducto is quoted with its apostrophes
    ''' doubled. For example, product AB'1 becomes 'AB''1'. The result is reported only through Err
    ''' and ErrorStr, which are read from the database helper after the call.
    ''' </summary>
    Private Sub _Agrega()
        Dim Str As Object = TipoDB("strConnSQL")
        Dim StrSql As String

        StrSql = "INSERT INTO ConfiguracionSurtidoPC (IDBodega,IDCompania,IDProducto)"
        StrSql = StrSql + " VALUES (" + IDBodega.ToString + ","
        StrSql = StrSql + IDCompania.ToString + ",'"
        StrSql = StrSql + Replace(IDProducto, "'", "''") + "')"

        If _EsTransaccion = True Then
            Str.EjecutaDB(StrSql, Comando)
        Else
            Str.EjecutaDB(StrSql)
        End If

        _Err = Str.Err
        _ErrorStr = Str.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by the full three-part key, so at most the rows that exactly match that key are
    ''' removed.
    ''' </summary>
    Private Sub _Elimina()
        Dim Str As Object = TipoDB("strConnSQL")
        Dim StrSql As String

        StrSql = "DELETE FROM ConfiguracionSurtidoPC"
        StrSql = StrSql + " WHERE IDBodega = " + IDBodega.ToString
        StrSql = StrSql + " AND IDCompania = " + IDCompania.ToString
        StrSql = StrSql + " AND IDProducto = '" + Replace(IDProducto, "'", "''") + "'"

        If _EsTransaccion = True Then
            Str.EjecutaDB(StrSql, Comando)
        Else
            Str.EjecutaDB(StrSql)
        End If

        _Err = Str.Err
        _ErrorStr = Str.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists every configuration of IDCompania in the warehouses the user may see. The inner joins
    ''' drop rows whose warehouse, company or product has no match. Products are matched on both
    ''' company and product code.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim Str As Object = TipoDB("strConnSQL")
        Dim StrSql As String
        Dim Ds As DataSet

        StrSql = "SELECT  CSPC.IDBodega, B.Nombre AS NombreBodega, CSPC.IDCompania, C.Nombre AS NombreCompania, CSPC.IDProducto, P.Nombre AS NombreProducto"
        StrSql = StrSql + " FROM ConfiguracionSurtidoPC AS CSPC INNER JOIN"
        StrSql = StrSql + " Bodega AS B ON CSPC.IDBodega = B.IDBodega INNER JOIN"
        StrSql = StrSql + " Compania AS C ON CSPC.IDCompania = C.IDCompania INNER JOIN"
        StrSql = StrSql + " Producto AS P ON CSPC.IDCompania = P.IDCompania AND CSPC.IDProducto = P.IDProducto"
        StrSql = StrSql + " WHERE CSPC.IDCompania = " + IDCompania.ToString
        StrSql = StrSql + " AND CSPC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania "
        StrSql = StrSql + " WHERE IDCompania = " + IDCompania.ToString
        StrSql = StrSql + " AND IDUsuario = '" + Replace(IDUsuario, "'", "''") + "')"

        StrSql = StrSql + _Ordenamiento()

        ' Precedence is command first, then connection, then the helper's own default connection.
        ' The same order is used in every select routine.
        If _EsTransaccion = True Then
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC", Comando)
        ElseIf _ConConexion = True Then
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC", Conexion)
        Else
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC")
        End If

        _Err = Str.Err
        _ErrorStr = Str.ErrorStr

        Return Ds
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from the sort field and sort direction. It falls back to the key
    ''' order when either is empty or fails validation.
    ''' </summary>
    Private Function _Ordenamiento() As String
        Dim OrdenDefault As String = " ORDER BY CSPC.IDBodega,CSPC.IDCompania,CSPC.IDProducto"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return OrdenDefault
        End If

        Dim Tipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        ' The direction must be ASC or DESC, in any case and with spaces allowed. The field list
        ' may contain only word characters and dots, separated by commas. For example, "B.Nombre,
        ' CSPC.IDProducto" with "desc" gives " ORDER BY B.Nombre, CSPC.IDProducto DESC". A value
        ' such as "Nombre;" falls back to the default.
        If (Tipo = "ASC" Or Tipo = "DESC") AndAlso Regex.IsMatch(CStr(CampoOrdena), "^\s*[\w\.]+(\s*,\s*[\w\.]+)*\s*$") Then
            Return " ORDER BY " + CampoOrdena + " " + Tipo
        End If

        Return OrdenDefault
    End Function

    ''' <summary>
    ''' Looks up a single configuration by its full key. Unlike the other list queries, it applies
    ''' no user filter and no ordering.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Str As Object = TipoDB("strConnSQL")
        Dim StrSql As String
        Dim Ds As DataSet

        StrSql = "SELECT CSPC.IDBodega, B.Nombre AS NombreBodega, CSPC.IDCompania, C.Nombre AS NombreCompania, CSPC.IDProducto, P.Nombre AS NombreProducto"
        StrSql = StrSql + " FROM ConfiguracionSurtidoPC AS CSPC INNER JOIN"
        StrSql = StrSql + " Bodega AS B ON CSPC.IDBodega = B.IDBodega INNER JOIN"
        StrSql = StrSql + " Compania AS C ON CSPC.IDCompania = C.IDCompania INNER JOIN"
        StrSql = StrSql + " Producto AS P ON CSPC.IDCompania = P.IDCompania AND CSPC.IDProducto = P.IDProducto"
        StrSql = StrSql + " WHERE CSPC.IDBodega = " + IDBodega.ToString
        StrSql = StrSql + " AND CSPC.IDCompania = " + IDCompania.ToString
        StrSql = StrSql + " AND CSPC.IDProducto = '" + Replace(IDProducto, "'", "''") + "'"

        If _EsTransaccion = True Then
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC", Comando)
        ElseIf _ConConexion = True Then
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC", Conexion)
        Else
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC")
        End If

        _Err = Str.Err
        _ErrorStr = Str.ErrorStr

        Return Ds
    End Function

    ''' <summary>
    ''' Same base query as Selecciona, narrowed by CampoBusca and ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim Str As Object = TipoDB("strConnSQL")
        Dim StrSql As String
        Dim Ds As DataSet

        StrSql = "SELECT CSPC.IDBodega, B.Nombre AS NombreBodega, CSPC.IDCompania, C.Nombre AS NombreCompania, CSPC.IDProducto, P.Nombre AS NombreProducto"
        StrSql = StrSql + " FROM ConfiguracionSurtidoPC AS CSPC INNER JOIN"
        StrSql = StrSql + " Bodega AS B ON CSPC.IDBodega = B.IDBodega INNER JOIN"
        StrSql = StrSql + " Compania AS C ON CSPC.IDCompania = C.IDCompania INNER JOIN"
        StrSql = StrSql + " Producto AS P ON CSPC.IDCompania = P.IDCompania AND CSPC.IDProducto = P.IDProducto"
        StrSql = StrSql + " WHERE CSPC.IDCompania = " + IDCompania.ToString
        StrSql = StrSql + " AND CSPC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania "
        StrSql = StrSql + " WHERE IDCompania = " + IDCompania.ToString
        StrSql = StrSql + " AND IDUsuario = '" + Replace(IDUsuario, "'", "''") + "')"

        ' If CampoBusca matches none of these names, no extra filter is added and every permitted
        ' row is returned.
        Select Case CampoBusca
            Case "IDBodega"
                ' The warehouse is compared for equality against a quoted value. The other three
                ' cases are prefix searches, so "Cen" becomes LIKE 'Cen%'.
                StrSql = StrSql + " AND CSPC.IDBodega = '" + Replace(ValorBusca, "'", "''") + "'"
            Case "Bodega"
                StrSql = StrSql + " AND B.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "IDProducto"
                StrSql = StrSql + " AND CSPC.IDProducto LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "Producto"
                StrSql = StrSql + " AND P.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
        End Select

        StrSql = StrSql + _Ordenamiento()

        If _EsTransaccion = True Then
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC", Comando)
        ElseIf _ConConexion = True Then
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC", Conexion)
        Else
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC")
        End If

        _Err = Str.Err
        _ErrorStr = Str.ErrorStr

        Return Ds
    End Function

    ''' <summary>
    ''' Runs the key lookup and copies the first row into the key and name properties. After this,
    ''' NombreBodega, NombreCompania and NombreProducto are filled in.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet = _SeleccionaLlave()
        Dim Dt As DataTable

        ' A failed query leaves the properties unchanged, and the helper's error stays in _Err.
        If Not _Err Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                IDBodega = CLng(Dt.Rows(0).Item("IDBodega"))
                _NombreBodega = CStr(Dt.Rows(0).Item("NombreBodega"))
                IDCompania = CLng(Dt.Rows(0).Item("IDCompania"))
                _NombreCompania = CStr(Dt.Rows(0).Item("NombreCompania"))
                IDProducto = CStr(Dt.Rows(0).Item("IDProducto"))
                _NombreProducto = CStr(Dt.Rows(0).Item("NombreProducto"))
            Else
                ' An empty result is also treated as an error. The message ends with the key that
                ' was searched, for example "3,1,AB1".
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionSurtidoPC para el IDBodega,IDCompania,IDProducto "
                _ErrorStr += IDBodega.ToString() + "," + IDCompania.ToString() + "," + IDProducto
            End If
        End If

        ' The DataSet is released here because only the copied values are needed afterwards.
        If Not (Ds Is Nothing) Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not (Dt Is Nothing) Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Like Selecciona, but with an optional warehouse filter.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Str As Object = TipoDB("strConnSQL")
        Dim StrSql As String
        Dim Ds As DataSet

        StrSql = "SELECT CSPC.IDBodega, B.Nombre AS NombreBodega, CSPC.IDCompania, C.Nombre AS NombreCompania, CSPC.IDProducto, P.Nombre AS NombreProducto"
        StrSql = StrSql + " FROM ConfiguracionSurtidoPC AS CSPC INNER JOIN"
        StrSql = StrSql + " Bodega AS B ON CSPC.IDBodega = B.IDBodega INNER JOIN"
        StrSql = StrSql + " Compania AS C ON CSPC.IDCompania = C.IDCompania INNER JOIN"
        StrSql = StrSql + " Producto AS P ON CSPC.IDCompania = P.IDCompania AND CSPC.IDProducto = P.IDProducto"
        StrSql = StrSql + " WHERE CSPC.IDCompania = " + IDCompania.ToString
        StrSql = StrSql + " AND CSPC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania "
        StrSql = StrSql + " WHERE IDCompania = " + IDCompania.ToString
        StrSql = StrSql + " AND IDUsuario = '" + Replace(IDUsuario, "'", "''") + "')"
        ' An IDBodega of zero means no warehouse filter, so every warehouse the user may see is
        ' included.
        If IDBodega <> 0 Then
            StrSql = StrSql + " AND CSPC.IDBodega = " + IDBodega.ToString
        End If

        StrSql = StrSql + _Ordenamiento()

        If _EsTransaccion = True Then
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC", Comando)
        ElseIf _ConConexion = True Then
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC", Conexion)
        Else
            Ds = Str.SeleccionaDB(StrSql, "ConfiguracionSurtidoPC")
        End If

        _Err = Str.Err
        _ErrorStr = Str.ErrorStr

        Return Ds
    End Function

    ''' <summary>
    ''' Turns a search-type index into the field name that SeleccionaBusca expects in CampoBusca.
    ''' Any value outside 0 to 3 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Return "IDBodega"
            Case TipoBusqueda.Bodega
                Return "Bodega"
            Case TipoBusqueda.IDProducto
                Return "IDProducto"
            Case TipoBusqueda.Producto
                Return "Producto"
        End Select
        Return Nothing
    End Function

#End Region

#Region "Funciones y Procedimientos Publicos"

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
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

    ''' <summary>
    ''' The names are listed in the same order as the TipoBusqueda values. This lets an index chosen
    ''' in the dropdown map back through ComboSeleccion to the right field.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDProducto,Producto", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region

    ''' <summary>
    ''' These values must match the order of the names passed in ComboBusqueda and the Case labels
    ''' in SeleccionaBusca.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDBodega = 0
        Bodega = 1
        IDProducto = 2
        Producto = 3
    End Enum

End Class
