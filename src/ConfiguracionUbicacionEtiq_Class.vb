''' <summary>
''' Stores one row of the ConfiguracionUbicacionEtiq table, which assigns a label to each
''' combination of warehouse, location use and location type, and builds the SQL to insert, update,
''' delete and query those rows. Each operation writes its statement from the current ID properties,
''' runs it through the object returned by TipoDB("strConnSQL"), and copies that object's Err and
''' ErrorStr into the inherited _Err and _ErrorStr, so callers should check those after every call.
''' Setting Comando makes every later statement on the instance run with that command. Queries join
''' Bodega, UsoUbicacion, TipoUbicacion and Etiqueta to return display names, SeleccionaProceso
''' loads one keyed row into the properties, and _OrdenCampos supplies the sort for the list
''' queries.
''' </summary>
Public Class ConfiguracionUbicacionEtiq_Class
    Inherits EntidadGenerica_Class

#Region "Propiedades"

    ''' <summary>
    ''' Untyped holder for the command passed to EjecutaDB and SeleccionaDB when _EsTransaccion is
    ''' True.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Starts False and is set only by the Comando setter, and nothing here clears it. Once Comando
    ''' has been assigned, even to Nothing, every later call on this instance takes the branch that
    ''' passes Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' IDBodega, IDUsoUbicacion and IDTipoUbicacion together form the WHERE clause of delete,
    ''' update and the keyed select. IDEtiqueta is the only column that _Modifica changes.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDUsoUbicacion As Integer
    Private _IDTipoUbicacion As Integer
    Private _IDEtiqueta As Integer

    ''' <summary>
    ''' The name fields are filled only by _SeleccionaProceso from the joined tables. They have
    ''' read-only properties, so they always show what was last loaded, not what was set.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreTipoUbicacion As String
    Private _NombreUsoUbicacion As String
    Private _NombreEtiqueta As String

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    Public Property IDUsoUbicacion() As Integer
        Get
            Return _IDUsoUbicacion
        End Get
        Set(ByVal value As Integer)
            _IDUsoUbicacion = value
        End Set
    End Property

    Public Property IDTipoUbicacion() As Integer
        Get
            Return _IDTipoUbicacion
        End Get
        Set(ByVal value As Integer)
            _IDTipoUbicacion = value
        End Set
    End Property

    Public Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
        Set(ByVal value As Integer)
            _IDEtiqueta = value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreUsoUbicacion() As String
        Get
            Return _NombreUsoUbicacion
        End Get
    End Property

    Public ReadOnly Property NombreTipoUbicacion() As String
        Get
            Return _NombreTipoUbicacion
        End Get
    End Property
    Public ReadOnly Property NombreEtiqueta() As String
        Get
            Return _NombreEtiqueta
        End Get
    End Property

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Inserts the four IDs as numeric literals in column order. For example, IDs 3, 1, 2, 7 give
    ''' VALUES (3,1,2,7).
    ''' </summary>
    Private Sub _Agrega()
        Dim dbParam = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "INSERT INTO ConfiguracionUbicacionEtiq(IDBodega,IDUsoUbicacion,IDTipoUbicacion,IDEtiqueta)"
        strSQL &= " VALUES ("
        strSQL &= IDBodega.ToString & ","
        strSQL &= IDUsoUbicacion.ToString & ","
        strSQL &= IDTipoUbicacion.ToString & ","
        strSQL &= IDEtiqueta.ToString & ")"
        ' The same branch appears in every query method. The transactional overload receives
        ' Comando so the statement runs on the caller's command.
        If _EsTransaccion Then
            dbParam.EjecutaDB(strSQL, Comando)
        Else
            dbParam.EjecutaDB(strSQL)
        End If
        ' Copying the data object's status after each statement is what lets callers test _Err and
        ' _ErrorStr.
        _Err = dbParam.Err
        _ErrorStr = dbParam.ErrorStr
    End Sub

    ''' <summary>
    ''' Matches only the three key columns, so IDEtiqueta plays no part in which row is deleted.
    ''' </summary>
    Private Sub _Elimina()
        Dim dbParam = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "DELETE FROM ConfiguracionUbicacionEtiq"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDUsoUbicacion = " & IDUsoUbicacion.ToString
        strSQL &= " AND IDTipoUbicacion = " & IDTipoUbicacion.ToString
        If _EsTransaccion Then
            dbParam.EjecutaDB(strSQL, Comando)
        Else
            dbParam.EjecutaDB(strSQL)
        End If
        _Err = dbParam.Err
        _ErrorStr = dbParam.ErrorStr
    End Sub

    ''' <summary>
    ''' Only IDEtiqueta is updated. The key columns select the row and cannot be changed here, so
    ''' moving a configuration to another key means _Elimina followed by _Agrega.
    ''' </summary>
    Private Sub _Modifica()
        Dim dbParam = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "UPDATE ConfiguracionUbicacionEtiq SET "
        strSQL &= " IDEtiqueta = " & IDEtiqueta.ToString
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDUsoUbicacion = " & IDUsoUbicacion.ToString
        strSQL &= " AND IDTipoUbicacion = " & IDTipoUbicacion.ToString
        If _EsTransaccion Then
            dbParam.EjecutaDB(strSQL, Comando)
        Else
            dbParam.EjecutaDB(strSQL)
        End If
        _Err = dbParam.Err
        _ErrorStr = dbParam.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every configuration row with its four names, in a table named
    ''' ConfiguracionUbicacionEtiq. The inner joins leave out any row whose ID has no match in
    ''' Bodega, UsoUbicacion, TipoUbicacion or Etiqueta.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim dbParam = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim ds As DataSet
        strSQL = "SELECT CUE.IDBodega, B.Nombre AS NombreBodega, CUE.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CUE.IDTipoUbicacion, "
        strSQL &= " TU.Nombre AS NombreTipoUbicacion, CUE.IDEtiqueta, E.Nombre AS NombreEtiqueta"
        strSQL &= " FROM ConfiguracionUbicacionEtiq AS CUE INNER JOIN"
        strSQL &= " Bodega AS B ON CUE.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " UsoUbicacion AS UU ON CUE.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        strSQL &= " TipoUbicacion AS TU ON CUE.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        strSQL &= " Etiqueta AS E ON CUE.IDEtiqueta = E.IDEtiqueta"
        ' The ORDER BY is appended last because it must follow the FROM and joins.
        strSQL &= _OrdenCampos()
        If _EsTransaccion Then
            ds = dbParam.SeleccionaDB(strSQL, "ConfiguracionUbicacionEtiq", Comando)
        Else
            ds = dbParam.SeleccionaDB(strSQL, "ConfiguracionUbicacionEtiq")
        End If
        _Err = dbParam.Err
        _ErrorStr = dbParam.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' Uses the same join as _Selecciona, filtered by the three key properties and without ORDER
    ''' BY. _SeleccionaProceso reads only the first row of the result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim dbParam = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim ds As DataSet
        strSQL = "SELECT CUE.IDBodega, B.Nombre AS NombreBodega, CUE.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CUE.IDTipoUbicacion, "
        strSQL &= " TU.Nombre AS NombreTipoUbicacion, CUE.IDEtiqueta, E.Nombre AS NombreEtiqueta"
        strSQL &= " FROM ConfiguracionUbicacionEtiq AS CUE INNER JOIN"
        strSQL &= " Bodega AS B ON CUE.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " UsoUbicacion AS UU ON CUE.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        strSQL &= " TipoUbicacion AS TU ON CUE.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        strSQL &= " Etiqueta AS E ON CUE.IDEtiqueta = E.IDEtiqueta"
        strSQL &= " WHERE CUE.IDBodega = " & IDBodega.ToString
        strSQL &= " AND CUE.IDUsoUbicacion = " & IDUsoUbicacion.ToString
        strSQL &= " AND CUE.IDTipoUbicacion = " & IDTipoUbicacion.ToString
        If _EsTransaccion Then
            ds = dbParam.SeleccionaDB(strSQL, "ConfiguracionUbicacionEtiq", Comando)
        Else
            ds = dbParam.SeleccionaDB(strSQL, "ConfiguracionUbicacionEtiq")
        End If
        _Err = dbParam.Err
        _ErrorStr = dbParam.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' Filters by the inherited CampoBusca and ValorBusca. "WHERE 1 = 1" lets each optional clause
    ''' start with AND. A CampoBusca that matches no Case adds no filter, so all rows are returned.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim dbParam = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim ds As DataSet
        strSQL = "SELECT CUE.IDBodega, B.Nombre AS NombreBodega, CUE.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CUE.IDTipoUbicacion, "
        strSQL &= " TU.Nombre AS NombreTipoUbicacion, CUE.IDEtiqueta, E.Nombre AS NombreEtiqueta"
        strSQL &= " FROM ConfiguracionUbicacionEtiq AS CUE INNER JOIN"
        strSQL &= " Bodega AS B ON CUE.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " UsoUbicacion AS UU ON CUE.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        strSQL &= " TipoUbicacion AS TU ON CUE.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        strSQL &= " Etiqueta AS E ON CUE.IDEtiqueta = E.IDEtiqueta"
        strSQL &= " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads only the leading numeric part of ValorBusca, so "12abc" becomes 12 and
                ' "abc" becomes 0. InvariantCulture keeps a fraction such as 1.5 written with a
                ' dot in the SQL.
                strSQL &= " AND CUE.IDBodega = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "Bodega"
                ' Name searches are prefix matches. Each single quote is doubled, so the text ab'c
                ' becomes LIKE 'ab''c%'.
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDUsoUbicacion"
                strSQL &= " AND CUE.IDUsoUbicacion = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "UsoUbicacion"
                strSQL &= " AND UU.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoUbicacion"
                strSQL &= " AND CUE.IDTipoUbicacion = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "TipoUbicacion"
                strSQL &= " AND TU.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEtiqueta"
                strSQL &= " AND CUE.IDEtiqueta = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "Etiqueta"
                strSQL &= " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL &= _OrdenCampos()
        If _EsTransaccion Then
            ds = dbParam.SeleccionaDB(strSQL, "ConfiguracionUbicacionEtiq", Comando)
        Else
            ds = dbParam.SeleccionaDB(strSQL, "ConfiguracionUbicacionEtiq")
        End If
        _Err = dbParam.Err
        _ErrorStr = dbParam.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' Loads the row whose key matches the current IDs and copies all eight columns, including the
    ''' names, into the instance. If the query itself fails, the properties stay as they were and
    ''' _Err keeps the data object's error.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        ds = _SeleccionaLlave()
        Dim dtTable As DataTable
        If Not _Err Then
            dtTable = ds.Tables(0)
            If dtTable.Rows.Count > 0 Then
                ' Each assignment converts a column value typed as Object to the property's type.
                ' IDs are written back as well, so they end up holding the stored values.
                IDBodega = dtTable.Rows(0).Item("IDBodega")
                _NombreBodega = dtTable.Rows(0).Item("NombreBodega")
                IDUsoUbicacion = dtTable.Rows(0).Item("IDUsoUbicacion")
                _NombreUsoUbicacion = dtTable.Rows(0).Item("NombreUsoUbicacion")
                IDTipoUbicacion = dtTable.Rows(0).Item("IDTipoUbicacion")
                _NombreTipoUbicacion = dtTable.Rows(0).Item("NombreTipoUbicacion")
                IDEtiqueta = dtTable.Rows(0).Item("IDEtiqueta")
                _NombreEtiqueta = dtTable.Rows(0).Item("NombreEtiqueta")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionUbicacionEtiq para el IDBodega,IDUsoUbicacion,IDTipoUbicacion "
                _ErrorStr &= IDBodega.ToString & "," & IDUsoUbicacion.ToString & "," & IDTipoUbicacion.ToString
            End If
        End If
        ' Both the DataSet and its table are disposed once the values have been copied, because
        ' the loaded values live in the fields.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dtTable Is Nothing Then
            dtTable.Dispose()
            dtTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Lists configurations, limited to one warehouse when IDBodega is set. For a Long, "&lt;&gt;
    ''' Nothing" means "&lt;&gt; 0", so IDBodega 0 returns every warehouse.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim dbParam = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim ds As DataSet
        strSQL = "SELECT CUE.IDBodega, B.Nombre AS NombreBodega, CUE.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CUE.IDTipoUbicacion, "
        strSQL &= " TU.Nombre AS NombreTipoUbicacion, CUE.IDEtiqueta, E.Nombre AS NombreEtiqueta"
        strSQL &= " FROM ConfiguracionUbicacionEtiq AS CUE INNER JOIN"
        strSQL &= " Bodega AS B ON CUE.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " UsoUbicacion AS UU ON CUE.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        strSQL &= " TipoUbicacion AS TU ON CUE.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        strSQL &= " Etiqueta AS E ON CUE.IDEtiqueta = E.IDEtiqueta"
        strSQL &= " WHERE 1 = 1"
        If IDBodega <> Nothing Then
            strSQL &= " AND CUE.IDBodega = " & IDBodega.ToString
        End If
        strSQL &= _OrdenCampos()
        If _EsTransaccion Then
            ds = dbParam.SeleccionaDB(strSQL, "ConfiguracionUbicacionEtiq", Comando)
        Else
            ds = dbParam.SeleccionaDB(strSQL, "ConfiguracionUbicacionEtiq")
        End If
        _Err = dbParam.Err
        _ErrorStr = dbParam.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' Returns an ORDER BY clause that starts with a space so it can be appended directly. If
    ''' CampoOrdena or TipoOrdena is Nothing, the default key order is used. In VB an empty string
    ''' also equals Nothing.
    ''' </summary>
    Private Function _OrdenCampos() As String
        Const OrdenDefecto As String = " ORDER BY CUE.IDBodega,CUE.IDUsoUbicacion,CUE.IDTipoUbicacion"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return OrdenDefecto
        End If
        Dim campo As String = CStr(CampoOrdena).Trim()
        Dim tipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        ' The field must be word characters, optionally bracketed and joined by dots, such as
        ' "B.Nombre" or "[CUE].[IDEtiqueta]". The direction must be ASC or DESC in any case after
        ' trimming, so " desc " becomes "DESC". Anything else falls back to the default order.
        If Not System.Text.RegularExpressions.Regex.IsMatch(campo, "^\[?\w+\]?(\.\[?\w+\]?)*$") OrElse (tipo <> "ASC" AndAlso tipo <> "DESC") Then
            Return OrdenDefecto
        End If
        Return " ORDER BY " & campo & " " & tipo
    End Function

    ''' <summary>
    ''' Turns a dropdown index into the CampoBusca name that _SeleccionaBusca recognises. For
    ''' example, 3 becomes "UsoUbicacion". An index outside 0 to 7 matches no Case and returns
    ''' Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strRet As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                strRet = "IDBodega"
            Case TipoBusqueda.Bodega
                strRet = "Bodega"
            Case TipoBusqueda.IDUsoUbicacion
                strRet = "IDUsoUbicacion"
            Case TipoBusqueda.UsoUbicacion
                strRet = "UsoUbicacion"
            Case TipoBusqueda.IDTipoUbicacion
                strRet = "IDTipoUbicacion"
            Case TipoBusqueda.TipoUbicacion
                strRet = "TipoUbicacion"
            Case TipoBusqueda.IDEtiqueta
                strRet = "IDEtiqueta"
            Case TipoBusqueda.Etiqueta
                strRet = "Etiqueta"
        End Select
        Return strRet
    End Function

    ''' <summary>
    ''' The implicit values 0 to 7 follow the order of the names passed by ComboBusqueda. The enum,
    ''' that list and the Cases in _SeleccionaBusca must stay in step.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDUsoUbicacion
        UsoUbicacion
        IDTipoUbicacion
        TipoUbicacion
        IDEtiqueta
        Etiqueta
    End Enum

    ''' <summary>
    ''' The public members only forward to their private versions, adding no checks of their own.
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
    ''' The result is returned by assigning to the function name.
    ''' </summary>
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

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes the eight search field names, comma-separated and in TipoBusqueda order, along with
    ''' the caller's list control, to the inherited _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDUsoUbicacion,UsoUbicacion,IDTipoUbicacion,TipoUbicacion,IDEtiqueta,Etiqueta", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' Callers use this after a selection in the list built by ComboBusqueda to get the value to
    ''' place in CampoBusca.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

#End Region

End Class
