' Maps one row of the CriterioAlmacenaje table, keyed by warehouse, company, location use,
' location type and product ID, onto properties, and builds SQL text to insert, update, delete and
' query those rows. Each data method gets a helper object from TipoDB("strConnSQL") and runs the
' statement either alone or with the object held in Comando. It then copies the helper's Err and
' ErrorStr into the inherited error fields, so callers must check them after every call. Sorting
' uses CampoOrdena and TipoOrdena only after _OrdenValido matches them against a fixed column
' list. The public methods only forward to the private ones.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Public Class CriterioAlmacenaje_Class : Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Ordinals 0 to 7 are turned back into CampoBusca names by _ComboSeleccion, in the same order
    ''' as the list that ComboBusqueda passes, so reordering either one breaks the mapping.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDUsoUbicacion
        UsoUbicacion
        IDTipoUbicacion
        TipoUbicacion
        IDProducto
        Producto
    End Enum

#Region " Propiedades "
    ''' <summary>
    ''' Holds qualified columns and their aliases in pairs. _OrdenValido accepts any entry
    ''' case-insensitively, so "B.Nombre" and "NombreBodega" are both allowed as sort fields for the
    ''' joined queries, which alias the tables CA, B, C, UU, TU and P.
    ''' </summary>
    Private Shared ReadOnly _ColumnasOrdena() As String = { _
        "CA.IDBodega", "IDBodega", "B.Nombre", "NombreBodega", _
        "CA.IDCompania", "IDCompania", "C.Nombre", "NombreCompania", _
        "CA.IDUsoUbicacion", "IDUsoUbicacion", "UU.Nombre", "NombreUsoUbicacion", _
        "CA.IDTipoUbicacion", "IDTipoUbicacion", "TU.Nombre", "NombreTipoUbicacion", _
        "CA.IDProducto", "IDProducto", "P.Nombre", "NombreProducto", _
        "CA.MezclarProducto", "MezclarProducto", "CA.MezclarLote", "MezclarLote", _
        "CA.MezclarArmado", "MezclarArmado", "CA.MezclarCaducidad", "MezclarCaducidad", _
        "CA.MezclarEstadoCalidad", "MezclarEstadoCalidad", "CA.MezclarTipoContenedor", "MezclarTipoContenedor"}

    ''' <summary>
    ''' Holds unqualified names only, because _SeleccionaBuscaGeneral reads CriterioAlmacenaje
    ''' alone, with no joins or table aliases to qualify against.
    ''' </summary>
    Private Shared ReadOnly _ColumnasOrdenaGeneral() As String = { _
        "IDBodega", "IDCompania", "IDUsoUbicacion", "IDTipoUbicacion", "IDProducto", _
        "MezclarProducto", "MezclarLote", "MezclarArmado", "MezclarCaducidad", _
        "MezclarEstadoCalidad", "MezclarTipoContenedor"}

    Private _Comando As Object
    ''' <summary>
    ''' Any assignment, even Nothing, sets _EsTransaccion for good, so every later call on this
    ''' instance uses the overloads that take Comando; _Reinicia does not undo this.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Private _EsTransaccion As Boolean = False

    Private _IDBodega As Integer
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Integer)
            _IDBodega = value
        End Set
    End Property

    Private _IDCompania As Integer
    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Integer)
            _IDCompania = value
        End Set
    End Property

    Private _IDUsoUbicacion As Integer
    Public Property IDUsoUbicacion() As Integer
        Get
            Return _IDUsoUbicacion
        End Get
        Set(ByVal value As Integer)
            _IDUsoUbicacion = value
        End Set
    End Property

    Private _IDTipoUbicacion As Integer
    Public Property IDTipoUbicacion() As Integer
        Get
            Return _IDTipoUbicacion
        End Get
        Set(ByVal value As Integer)
            _IDTipoUbicacion = value
        End Set
    End Property

    ''' <summary>
    ''' The product key is text, so every statement quotes it; an unset value ends up as an empty
    ''' quoted literal '' in INSERT, UPDATE, DELETE and the key lookup.
    ''' </summary>
    Private _IDProducto As String
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property

    ''' <summary>
    ''' The six Mezclar values are stored and compared as quoted text; this class gives them no
    ''' format or range.
    ''' </summary>
    Private _MezclarProducto As String
    Public Property MezclarProducto() As String
        Get
            Return _MezclarProducto
        End Get
        Set(ByVal value As String)
            _MezclarProducto = value
        End Set
    End Property

    Private _MezclarLote As String
    Public Property MezclarLote() As String
        Get
            Return _MezclarLote
        End Get
        Set(ByVal value As String)
            _MezclarLote = value
        End Set
    End Property

    Private _MezclarArmado As String
    Public Property MezclarArmado() As String
        Get
            Return _MezclarArmado
        End Get
        Set(ByVal value As String)
            _MezclarArmado = value
        End Set
    End Property

    Private _MezclarCaducidad As String
    Public Property MezclarCaducidad() As String
        Get
            Return _MezclarCaducidad
        End Get
        Set(ByVal value As String)
            _MezclarCaducidad = value
        End Set
    End Property

    Private _MezclarEstadoCalidad As String
    Public Property MezclarEstadoCalidad() As String
        Get
            Return _MezclarEstadoCalidad
        End Get
        Set(ByVal value As String)
            _MezclarEstadoCalidad = value
        End Set
    End Property

    Private _MezclarTipoContenedor As String
    Public Property MezclarTipoContenedor() As String
        Get
            Return _MezclarTipoContenedor
        End Get
        Set(ByVal value As String)
            _MezclarTipoContenedor = value
        End Set
    End Property

    ''' <summary>
    ''' The five name fields are filled only by _SeleccionaProceso from the joined lookup, and
    ''' _Reinicia does not clear them, so they can still hold an earlier record's names.
    ''' </summary>
    Private _NombreBodega As String
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Private _NombreCompania As String
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Private _NombreUsoUbicacion As String
    Public ReadOnly Property NombreUsoUbicacion() As String
        Get
            Return _NombreUsoUbicacion
        End Get
    End Property

    Private _NombreTipoUbicacion As String
    Public ReadOnly Property NombreTipoUbicacion() As String
        Get
            Return _NombreTipoUbicacion
        End Get
    End Property

    Private _NombreProducto As String
    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property
#End Region

#Region " Metodos Generador "

    ''' <summary>
    ''' Inserts one row with all eleven columns in a fixed order. Integers go in through ToString
    ''' and strings go in quoted, with each single quote doubled, so IDProducto O'Neil is written as
    ''' 'O''Neil'.
    ''' </summary>
    Private Sub _Agrega()
        'Se definen variables
        Dim CA As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        'Se arma el query de la inserción
        strSQL = "INSERT INTO CriterioAlmacenaje(IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion,"
        strSQL += "IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad,"
        strSQL += "MezclarEstadoCalidad, MezclarTipoContenedor)"
        ' Worked example: IDBodega 3, IDCompania 1, IDUsoUbicacion 2, IDTipoUbicacion 5 produce "
        ' VALUES (3,1,2,5,'" before the first quoted string.
        strSQL += " VALUES (" & IDBodega.ToString() & "," & IDCompania.ToString() & ","
        strSQL += IDUsoUbicacion.ToString() & "," & IDTipoUbicacion.ToString() & ",'"
        strSQL += Replace(IDProducto, "'", "''") & "','" & Replace(MezclarProducto, "'", "''") & "','" & Replace(MezclarLote, "'", "''") & "','"
        strSQL += Replace(MezclarArmado, "'", "''") & "','" & Replace(MezclarCaducidad, "'", "''") & "','" & Replace(MezclarEstadoCalidad, "'", "''") & "','"
        strSQL += Replace(MezclarTipoContenedor, "'", "''") & "')"

        'Se ejecuta sql
        If _EsTransaccion Then
            CA.EjecutaDB(strSQL, Comando)
        Else
            CA.EjecutaDB(strSQL)
        End If
        ' Err and ErrorStr are overwritten on every call, so an earlier failure is lost unless the
        ' caller reads it first.
        _Err = CA.Err
        _ErrorStr = CA.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by the full five-part key. A zero or empty key part stays in the WHERE as 0 or '',
    ''' and is not dropped as it is in _SeleccionaBuscaGeneral, so every key property must be set
    ''' first.
    ''' </summary>
    Private Sub _Elimina()
        'Se definen variables
        Dim CA As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        'Se arma el query de la eliminación
        strSQL = "DELETE FROM CriterioAlmacenaje"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString()
        strSQL += " AND IDCompania = " & IDCompania.ToString()
        strSQL += " AND IDUsoUbicacion = " & IDUsoUbicacion.ToString()
        strSQL += " AND IDTipoUbicacion = " & IDTipoUbicacion.ToString()
        strSQL += " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        'Se ejecuta sql
        If _EsTransaccion Then
            CA.EjecutaDB(strSQL, Comando)
        Else
            CA.EjecutaDB(strSQL)
        End If
        _Err = CA.Err
        _ErrorStr = CA.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites only the six Mezclar columns. The five key properties appear only in the WHERE
    ''' clause and pick the row, so a key cannot be changed through this method.
    ''' </summary>
    Private Sub _Modifica()
        'Se definen variables
        Dim CA As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        'Se arma el query de la modificación
        strSQL = "UPDATE CriterioAlmacenaje"
        strSQL += " SET MezclarProducto   = '" & Replace(MezclarProducto, "'", "''") & "',"
        strSQL += " MezclarLote           = '" & Replace(MezclarLote, "'", "''") & "',"
        strSQL += " MezclarArmado         = '" & Replace(MezclarArmado, "'", "''") & "',"
        strSQL += " MezclarCaducidad      = '" & Replace(MezclarCaducidad, "'", "''") & "',"
        strSQL += " MezclarEstadoCalidad  = '" & Replace(MezclarEstadoCalidad, "'", "''") & "',"
        strSQL += " MezclarTipoContenedor = '" & Replace(MezclarTipoContenedor, "'", "''") & "'"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString()
        strSQL += " AND IDCompania = " & IDCompania.ToString()
        strSQL += " AND IDUsoUbicacion = " & IDUsoUbicacion.ToString()
        strSQL += " AND IDTipoUbicacion = " & IDTipoUbicacion.ToString()
        strSQL += " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        'Se ejecuta sql
        If _EsTransaccion Then
            CA.EjecutaDB(strSQL, Comando)
        Else
            CA.EjecutaDB(strSQL)
        End If
        _Err = CA.Err
        _ErrorStr = CA.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists criteria with their related names. Because every join is INNER, a row whose warehouse,
    ''' company, use, type or product has no match is left out. Product is matched on both company
    ''' and product ID.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        'Se definen variables
        Dim CA As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsGeneral As DataSet

        'Se arma el query de la consulta
        strSQL = "SELECT  CA.IDBodega, B.Nombre AS NombreBodega, CA.IDCompania, C.Nombre AS NombreCompania,"
        strSQL += " CA.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion,"
        strSQL += " CA.IDTipoUbicacion, TU.Nombre AS NombreTipoUbicacion, CA.IDProducto,"
        strSQL += " P.Nombre AS NombreProducto, CA.MezclarProducto, CA.MezclarLote, CA.MezclarArmado,"
        strSQL += " CA.MezclarCaducidad, CA.MezclarEstadoCalidad, CA.MezclarTipoContenedor"
        strSQL += " FROM CriterioAlmacenaje AS CA INNER JOIN"
        strSQL += " Bodega AS B ON CA.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON CA.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " UsoUbicacion AS UU ON CA.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        strSQL += " TipoUbicacion AS TU ON CA.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        strSQL += " Producto AS P ON CA.IDCompania = P.IDCompania AND CA.IDProducto = P.IDProducto"
        ' The always-true condition lets each optional filter be added with a leading AND.
        strSQL += " WHERE 1 = 1"
        ' A company of 0 means no company filter, so all companies are returned.
        If IDCompania <> 0 Then
            strSQL += " AND CA.IDCompania = " & IDCompania.ToString()
        End If
        ' When the sort settings fail validation, no ORDER BY is added and row order is whatever
        ' the database returns.
        If _OrdenValido(_ColumnasOrdena) Then
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        'Se ejecuta sql y se obtienen los datos
        If _EsTransaccion Then
            dsGeneral = CA.SeleccionaDB(strSQL, "CriterioAlmacenaje", Comando)
        Else
            dsGeneral = CA.SeleccionaDB(strSQL, "CriterioAlmacenaje")
        End If
        _Err = CA.Err
        _ErrorStr = CA.ErrorStr

        Return dsGeneral
    End Function

    ''' <summary>
    ''' Uses the same joins as _Selecciona but filters by all five key parts; _SeleccionaProceso
    ''' reads only the first row returned.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        'Se definen variables
        Dim CA As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsGeneral As DataSet

        'Se arma el query de la consulta
        strSQL = "SELECT  CA.IDBodega, B.Nombre AS NombreBodega, CA.IDCompania,"
        strSQL += " C.Nombre AS NombreCompania, CA.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, "
        strSQL += " CA.IDTipoUbicacion, TU.Nombre AS NombreTipoUbicacion,"
        strSQL += " CA.IDProducto, P.Nombre AS NombreProducto, CA.MezclarProducto, CA.MezclarLote, CA.MezclarArmado, "
        strSQL += " CA.MezclarCaducidad, CA.MezclarEstadoCalidad, CA.MezclarTipoContenedor"
        strSQL += " FROM CriterioAlmacenaje AS CA INNER JOIN"
        strSQL += " Bodega AS B ON CA.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON CA.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " UsoUbicacion AS UU ON CA.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        strSQL += " TipoUbicacion AS TU ON CA.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        strSQL += " Producto AS P ON CA.IDCompania = P.IDCompania AND CA.IDProducto = P.IDProducto"
        strSQL += " WHERE CA.IDBodega = " & IDBodega.ToString()
        strSQL += " AND CA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND CA.IDUsoUbicacion = " & IDUsoUbicacion.ToString()
        strSQL += " AND CA.IDTipoUbicacion = " & IDTipoUbicacion.ToString()
        strSQL += " AND CA.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        'Se ejecuta sql y se obtienen los datos
        If _EsTransaccion Then
            dsGeneral = CA.SeleccionaDB(strSQL, "CriterioAlmacenaje", Comando)
        Else
            dsGeneral = CA.SeleccionaDB(strSQL, "CriterioAlmacenaje")
        End If
        _Err = CA.Err
        _ErrorStr = CA.ErrorStr

        Return dsGeneral
    End Function

    ''' <summary>
    ''' Combines the optional company filter with at most one condition picked by CampoBusca. An
    ''' empty or unrecognised CampoBusca adds nothing, so every row for the company comes back.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        'Se definen variables
        Dim CA As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsGeneral As DataSet

        'Se arma el query de la consulta
        strSQL = "SELECT  CA.IDBodega, B.Nombre AS NombreBodega, CA.IDCompania,"
        strSQL += " C.Nombre AS NombreCompania, CA.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, "
        strSQL += " CA.IDTipoUbicacion, TU.Nombre AS NombreTipoUbicacion, CA.IDProducto,"
        strSQL += " P.Nombre AS NombreProducto, CA.MezclarProducto, CA.MezclarLote, CA.MezclarArmado, "
        strSQL += " CA.MezclarCaducidad, CA.MezclarEstadoCalidad, CA.MezclarTipoContenedor"
        strSQL += " FROM CriterioAlmacenaje AS CA INNER JOIN"
        strSQL += " Bodega AS B ON CA.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON CA.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " UsoUbicacion AS UU ON CA.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        strSQL += " TipoUbicacion AS TU ON CA.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        strSQL += " Producto AS P ON CA.IDCompania = P.IDCompania AND CA.IDProducto = P.IDProducto"
        strSQL += " WHERE 1 = 1"
        If IDCompania <> 0 Then
            strSQL += " AND CA.IDCompania = " & IDCompania.ToString()
        End If

        'Condiciones para campos de entidades relacionadas
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads the leading number of the text, so "12abc" filters on 12 and "abc"
                ' filters on 0.
                strSQL += " AND CA.IDBodega = " & Val(ValorBusca)
            Case "Bodega"
                ' Name searches are prefix matches: "Cen" becomes LIKE 'Cen%'. Any % or _ inside
                ' ValorBusca keeps its LIKE meaning.
                strSQL += " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDCompania"
                strSQL += " AND CA.IDCompania = " & Val(ValorBusca)
            Case "Compania"
                strSQL += " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDUsoUbicacion"
                strSQL += " AND CA.IDUsoUbicacion = " & Val(ValorBusca)
            Case "UsoUbicacion"
                strSQL += " AND UU.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoUbicacion"
                strSQL += " AND CA.IDTipoUbicacion = " & Val(ValorBusca)
            Case "TipoUbicacion"
                strSQL += " AND TU.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDProducto"
                ' The product key is matched by prefix like a name, not by equality like the
                ' numeric IDs, because it is text.
                strSQL += " AND CA.IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Producto"
                strSQL += " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        If _OrdenValido(_ColumnasOrdena) Then
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        'Se ejecuta sql y se obtienen los datos
        If _EsTransaccion Then
            dsGeneral = CA.SeleccionaDB(strSQL, "CriterioAlmacenaje", Comando)
        Else
            dsGeneral = CA.SeleccionaDB(strSQL, "CriterioAlmacenaje")
        End If
        _Err = CA.Err
        _ErrorStr = CA.ErrorStr

        Return dsGeneral
    End Function

    ''' <summary>
    ''' Loads a record into this instance by its key properties, which must be set before the call.
    ''' On success it overwrites them with the stored values and fills the read-only names. When no
    ''' row matches, it sets _Err and a message that lists the key that was searched.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        'Se definen variables
        Dim dsGeneral As DataSet
        Dim dtSeleccion As DataTable

        'Se obtienen datos del elemento
        dsGeneral = _SeleccionaLlave()
        ' When the query failed, nothing is loaded and the error from _SeleccionaLlave stays in
        ' place.
        If Not _Err Then
            'Se carga info del elemento
            dtSeleccion = dsGeneral.Tables(0)
            If dtSeleccion.Rows.Count > 0 Then
                IDBodega = dtSeleccion.Rows(0).Item("IDBodega")
                _NombreBodega = dtSeleccion.Rows(0).Item("NombreBodega")
                IDCompania = dtSeleccion.Rows(0).Item("IDCompania")
                _NombreCompania = dtSeleccion.Rows(0).Item("NombreCompania")
                IDUsoUbicacion = dtSeleccion.Rows(0).Item("IDUsoUbicacion")
                _NombreUsoUbicacion = dtSeleccion.Rows(0).Item("NombreUsoUbicacion")
                IDTipoUbicacion = dtSeleccion.Rows(0).Item("IDTipoUbicacion")
                _NombreTipoUbicacion = dtSeleccion.Rows(0).Item("NombreTipoUbicacion")
                ' Key properties are reassigned from the row, so their values now come from the
                ' database rather than from the caller.
                IDProducto = dtSeleccion.Rows(0).Item("IDProducto")
                _NombreProducto = dtSeleccion.Rows(0).Item("NombreProducto")
                MezclarProducto = dtSeleccion.Rows(0).Item("MezclarProducto")
                MezclarLote = dtSeleccion.Rows(0).Item("MezclarLote")
                MezclarArmado = dtSeleccion.Rows(0).Item("MezclarArmado")
                MezclarCaducidad = dtSeleccion.Rows(0).Item("MezclarCaducidad")
                MezclarEstadoCalidad = dtSeleccion.Rows(0).Item("MezclarEstadoCalidad")
                MezclarTipoContenedor = dtSeleccion.Rows(0).Item("MezclarTipoContenedor")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CriterioAlmacenaje para el IDBodega " & IDBodega.ToString() & _
                    " IDCompania " & IDCompania.ToString() & " IDUsoUbicacion " & IDUsoUbicacion.ToString() & _
                    " IDTipoUbicacion " & IDTipoUbicacion.ToString() & " IDProducto " & IDProducto
            End If
        End If

        'Se liberan recursos
        If dsGeneral IsNot Nothing Then
            dsGeneral.Dispose()
            dsGeneral = Nothing
        End If

        If dtSeleccion IsNot Nothing Then
            dtSeleccion.Dispose()
            dtSeleccion = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Queries the table alone, without joins or names. Each key property that is nonzero, or
    ''' non-empty for the product, becomes an equality filter, and an unset one means any value.
    ''' Example: IDBodega 2, IDProducto "A1" and the other keys 0 give WHERE 1 = 1 AND IDBodega = 2
    ''' AND IDProducto = 'A1'.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        'Se definen variables
        Dim CA As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsGeneral As DataSet

        'Se arma el query de la consulta
        strSQL = "SELECT IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto,"
        strSQL += " MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor"
        strSQL += " FROM CriterioAlmacenaje"
        strSQL += " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL += " AND IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            strSQL += " AND IDCompania = " & IDCompania.ToString()
        End If
        If IDUsoUbicacion <> 0 Then
            strSQL += " AND IDUsoUbicacion = " & IDUsoUbicacion.ToString()
        End If
        If IDTipoUbicacion <> 0 Then
            strSQL += " AND IDTipoUbicacion = " & IDTipoUbicacion.ToString()
        End If
        ' In Visual Basic, comparing a String with Nothing treats Nothing as "", so both an unset
        ' and an empty IDProducto skip this filter.
        If IDProducto <> Nothing Then
            strSQL += " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End If
        ' If either sort setting is missing or fails validation, it falls back to ordering by use,
        ' type and product, so the result always has a fixed order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(_ColumnasOrdenaGeneral) Then
            strSQL += " ORDER BY IDUsoUbicacion, IDTipoUbicacion, IDProducto"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        'Se ejecuta sql y se obtienen los datos
        If _EsTransaccion Then
            dsGeneral = CA.SeleccionaDB(strSQL, "CriterioAlmacenaje", Comando)
        Else
            dsGeneral = CA.SeleccionaDB(strSQL, "CriterioAlmacenaje")
        End If
        _Err = CA.Err
        _ErrorStr = CA.ErrorStr

        Return dsGeneral
    End Function

    ''' <summary>
    ''' Returns True only when CampoOrdena is set, TipoOrdena is blank or ASC or DESC after trimming
    ''' and ignoring case, and each comma-separated field matches an entry of Columnas. Example:
    ''' "IDBodega, B.Nombre" with "desc" passes, while "IDBodega DESC" fails because the direction
    ''' is not a column name.
    ''' </summary>
    Private Function _OrdenValido(ByVal Columnas() As String) As Boolean
        If CampoOrdena Is Nothing Then Return False
        Dim Tipo As String = If(TipoOrdena Is Nothing, "", TipoOrdena.ToString().Trim())
        If Tipo <> "" AndAlso Not String.Equals(Tipo, "ASC", StringComparison.OrdinalIgnoreCase) _
            AndAlso Not String.Equals(Tipo, "DESC", StringComparison.OrdinalIgnoreCase) Then
            Return False
        End If
        ' Several fields are allowed, but TipoOrdena is appended once at the end, so in ORDER BY
        ' a, b DESC the direction applies only to b.
        For Each Campo As String In CampoOrdena.ToString().Split(","c)
            Dim Encontrado As Boolean = False
            For Each Columna As String In Columnas
                ' Each field is trimmed before the comparison, so a space after a comma does not
                ' reject it; the whitelist entries themselves contain no spaces.
                If String.Equals(Campo.Trim(), Columna, StringComparison.OrdinalIgnoreCase) Then
                    Encontrado = True
                    Exit For
                End If
            Next
            If Not Encontrado Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Turns a search-combo position into the CampoBusca name that _SeleccionaBusca understands;
    ''' for example, 3 gives "UsoUbicacion". A value outside 0 to 7 matches no case and returns
    ''' Nothing, which makes _SeleccionaBusca add no search condition.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim ComboCampo As String

        Select Case CType(Seleccion, TipoBusqueda)
            Case TipoBusqueda.IDBodega
                ComboCampo = "IDBodega"
            Case TipoBusqueda.Bodega
                ComboCampo = "Bodega"
            Case TipoBusqueda.IDUsoUbicacion
                ComboCampo = "IDUsoUbicacion"
            Case TipoBusqueda.UsoUbicacion
                ComboCampo = "UsoUbicacion"
            Case TipoBusqueda.IDTipoUbicacion
                ComboCampo = "IDTipoUbicacion"
            Case TipoBusqueda.TipoUbicacion
                ComboCampo = "TipoUbicacion"
            Case TipoBusqueda.IDProducto
                ComboCampo = "IDProducto"
            Case TipoBusqueda.Producto
                ComboCampo = "Producto"
        End Select

        Return ComboCampo
    End Function

    ''' <summary>
    ''' Clears the editable properties and the error state before a new record is used. Setting an
    ''' Integer property to Nothing stores 0, which the optional filters treat as unset. Names,
    ''' Comando and _EsTransaccion are kept.
    ''' </summary>
    Private Sub _Reinicia()
        IDBodega = Nothing
        IDCompania = Nothing
        IDUsoUbicacion = Nothing
        IDTipoUbicacion = Nothing
        IDProducto = Nothing
        MezclarProducto = Nothing
        MezclarLote = Nothing
        MezclarArmado = Nothing
        MezclarCaducidad = Nothing
        MezclarEstadoCalidad = Nothing
        MezclarTipoContenedor = Nothing

        ' The error flag must be cleared here, because _SeleccionaProceso reads _Err right after
        ' its query to decide whether to load the row.
        _Err = False
        _ErrorStr = Nothing
    End Sub

#End Region

#Region " Metodos Motor "

    ''' <summary>
    ''' The public methods add no logic of their own; behaviour and error reporting come entirely
    ''' from the private method each one calls.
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

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' The names are listed in the same order as TipoBusqueda, so the position chosen in the combo
    ''' maps back through ComboSeleccion to the matching CampoBusca value.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDUsoUbicacion, UsoUbicacion, IDTipoUbicacion, TipoUbicacion, IDProducto, Producto", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub
#End Region

End Class
