''' <summary>
''' Stores one label assignment per warehouse, company and inventory type in the
''' ConfiguracionInventarioEtiq table. It builds SQL text from the ID properties and runs it through
''' the object returned by TipoDB. Callers set the IDs, then call a public method that forwards to
''' its underscore-prefixed private twin; each of those copies DB.Err and DB.ErrorStr into _Err and
''' _ErrorStr, which the caller checks afterwards. Setting Comando moves every later call onto that
''' command, and SeleccionaProceso is the only path that fills the Nombre properties.
''' </summary>
Public Class ConfiguracionInventarioEtiq_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Untyped, so it holds whatever command object the caller supplies; it is handed unchanged to
    ''' EjecutaDB and SeleccionaDB as their last argument.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Becomes True only in the Comando setter and is never reset here, so once a command is
    ''' assigned, every later operation on this instance runs through it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoInventario As Integer
    Private _IDEtiqueta As Integer
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoInventario As String
    Private _NombreEtiqueta As String

    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoInventario
        TipoInventario
        IDEtiqueta
        Etiqueta
    End Enum

#Region "Métodos Get/Set"

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            ' Assigning any value, Nothing included, flips the instance into transaction mode.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal vIDBodega As Long)
            _IDBodega = vIDBodega
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal vIDCompania As Long)
            _IDCompania = vIDCompania
        End Set
    End Property

    Public Property IDTipoInventario() As Integer
        Get
            Return _IDTipoInventario
        End Get
        Set(ByVal vIDTipoInventario As Integer)
            _IDTipoInventario = vIDTipoInventario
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

    ''' <summary>
    ''' The four Nombre properties are read-only and stay unset until SeleccionaProceso finds a
    ''' matching row.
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

    Public ReadOnly Property NombreTipoInventario() As String
        Get
            Return _NombreTipoInventario
        End Get
    End Property

    Public ReadOnly Property NombreEtiqueta() As String
        Get
            Return _NombreEtiqueta
        End Get
    End Property

#End Region

#Region "Métodos Generales de la Clase"

    Private Sub _Agrega()
        Dim DB
        ' DB is late bound, so EjecutaDB, SeleccionaDB, Err and ErrorStr are resolved at run time
        ' on whatever TipoDB returns.
        DB = TipoDB("strConnSQL")

        ' The IDs are numeric, so their ToString output is written into the statement without
        ' quotes, for example VALUES (3,1,2,7).
        Dim Tabla As String = "INSERT INTO ConfiguracionInventarioEtiq(IDBodega,IDCompania,IDTipoInventario,IDEtiqueta)"

        Tabla &= " VALUES ("
        Tabla &= Me.IDBodega.ToString & ","
        Tabla &= Me.IDCompania.ToString & ","
        Tabla &= Me.IDTipoInventario.ToString & ","
        Tabla &= Me.IDEtiqueta.ToString & ")"

        If _EsTransaccion = True Then
            DB.EjecutaDB(Tabla, Comando)
        Else
            DB.EjecutaDB(Tabla)
        End If
        ' Copied right after execution so the caller can tell whether the insert succeeded;
        ' nothing is thrown from here.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim DB
        DB = TipoDB("strConnSQL")

        ' Matches on the three-part key only, so whichever label is stored for that warehouse,
        ' company and inventory type is removed.
        Dim Tabla As String = "DELETE FROM ConfiguracionInventarioEtiq"
        Tabla &= " WHERE IDBodega = " & Me.IDBodega.ToString
        Tabla &= " AND IDCompania = " & Me.IDCompania.ToString
        Tabla &= " AND IDTipoInventario = " & Me.IDTipoInventario.ToString

        If _EsTransaccion = True Then
            DB.EjecutaDB(Tabla, Comando)
        Else
            DB.EjecutaDB(Tabla)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim DB
        DB = TipoDB("strConnSQL")

        ' Only IDEtiqueta changes; the three key columns select the row. A key with no row updates
        ' nothing, and the code does not treat that as an error.
        Dim Tabla As String = "UPDATE ConfiguracionInventarioEtiq SET "
        Tabla &= " IDEtiqueta = " & Me.IDEtiqueta.ToString
        Tabla &= " WHERE IDBodega = " & Me.IDBodega.ToString
        Tabla &= " AND IDCompania = " & Me.IDCompania.ToString
        Tabla &= " AND IDTipoInventario = " & Me.IDTipoInventario.ToString

        If _EsTransaccion = True Then
            DB.EjecutaDB(Tabla, Comando)
        Else
            DB.EjecutaDB(Tabla)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim DB
        DB = TipoDB("strConnSQL")

        ' The inner joins drop any configuration row whose warehouse-company pair, inventory type
        ' or label has no matching row in its lookup table.
        Dim Tabla As String = "SELECT CEI.IDBodega, B.Nombre AS NombreBodega, CEI.IDCompania, C.Nombre AS NombreCompania, CEI.IDTipoInventario, TI.Nombre AS NombreTipoInventario, "
        Tabla &= " CEI.IDEtiqueta, E.Nombre AS NombreEtiqueta"
        Tabla &= " FROM ConfiguracionInventarioEtiq AS CEI INNER JOIN"
        Tabla &= " BodegaCompania AS BC ON CEI.IDBodega = BC.IDBodega AND CEI.IDCompania = BC.IDCompania INNER JOIN"
        Tabla &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Tabla &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Tabla &= " TipoInventario AS TI ON CEI.IDTipoInventario = TI.IDTipoInventario INNER JOIN"
        Tabla &= " Etiqueta AS E ON CEI.IDEtiqueta = E.IDEtiqueta"
        Tabla &= " WHERE 1 = 1"

        ' A Long used as a condition is True when nonzero, so IDCompania 0 lists every company,
        ' while 5 adds AND CEI.IDCompania = 5.
        If Me.IDCompania Then
            Tabla &= " AND CEI.IDCompania = " & Me.IDCompania.ToString
        End If

        ' Both sort values must be present, and OrElse calls _OrdenValido only in that case;
        ' otherwise rows sort by the three key columns.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _OrdenValido() Then
            Tabla &= " ORDER BY CEI.IDBodega,CEI.IDCompania,CEI.IDTipoInventario"
        Else
            ' The caller's column list and direction are placed into the SQL text only after
            ' _OrdenValido has matched them.
            Tabla &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim Ds
        If _EsTransaccion = True Then
            Ds = DB.SeleccionaDB(Tabla, "ConfiguracionInventarioEtiq", Comando)
        Else
            Ds = DB.SeleccionaDB(Tabla, "ConfiguracionInventarioEtiq")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Ds
    End Function

    ''' <summary>
    ''' Returns the joined row for the exact key held in IDBodega, IDCompania and IDTipoInventario;
    ''' SeleccionaProceso relies on it.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB
        DB = TipoDB("strConnSQL")

        Dim Tabla As String = "SELECT  CEI.IDBodega, B.Nombre AS NombreBodega, CEI.IDCompania, C.Nombre AS NombreCompania, CEI.IDTipoInventario, TI.Nombre AS NombreTipoInventario, "
        Tabla &= " CEI.IDEtiqueta, E.Nombre AS NombreEtiqueta"
        Tabla &= " FROM ConfiguracionInventarioEtiq AS CEI INNER JOIN"
        Tabla &= " BodegaCompania AS BC ON CEI.IDBodega = BC.IDBodega AND CEI.IDCompania = BC.IDCompania INNER JOIN"
        Tabla &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Tabla &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Tabla &= " TipoInventario AS TI ON CEI.IDTipoInventario = TI.IDTipoInventario INNER JOIN"
        Tabla &= " Etiqueta AS E ON CEI.IDEtiqueta = E.IDEtiqueta"
        Tabla &= " WHERE CEI.IDBodega = " & Me.IDBodega.ToString
        Tabla &= " AND CEI.IDCompania = " & Me.IDCompania.ToString
        Tabla &= " AND CEI.IDTipoInventario = " & Me.IDTipoInventario.ToString

        Dim Ds
        If _EsTransaccion = True Then
            Ds = DB.SeleccionaDB(Tabla, "ConfiguracionInventarioEtiq", Comando)
        Else
            Ds = DB.SeleccionaDB(Tabla, "ConfiguracionInventarioEtiq")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Ds
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim DB
        DB = TipoDB("strConnSQL")

        Dim Tabla As String = "SELECT  CEI.IDBodega, B.Nombre AS NombreBodega, CEI.IDCompania, C.Nombre AS NombreCompania, CEI.IDTipoInventario, TI.Nombre AS NombreTipoInventario, "
        Tabla &= " CEI.IDEtiqueta, E.Nombre AS NombreEtiqueta"
        Tabla &= " FROM ConfiguracionInventarioEtiq AS CEI INNER JOIN"
        Tabla &= " BodegaCompania AS BC ON CEI.IDBodega = BC.IDBodega AND CEI.IDCompania = BC.IDCompania INNER JOIN"
        Tabla &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Tabla &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Tabla &= " TipoInventario AS TI ON CEI.IDTipoInventario = TI.IDTipoInventario INNER JOIN"
        Tabla &= " Etiqueta AS E ON CEI.IDEtiqueta = E.IDEtiqueta"
        Tabla &= " WHERE 1 = 1"
        ' Same zero-means-all company rule as in _Selecciona; a matching CampoBusca adds its
        ' condition on top of this one.
        If Me.IDCompania Then Tabla &= " AND CEI.IDCompania = " & Me.IDCompania.ToString

        ' A CampoBusca value that matches no case adds no filter. IDCompania and Compania are
        ' handled here although ComboBusqueda does not offer them.
        Select Case CampoBusca
            ' Val keeps the leading numeric part, so "12abc" gives 12 and text with no leading
            ' number gives 0.
            Case "IDBodega" : Tabla &= " AND CEI.IDBodega = " & Val(ValorBusca).ToString
            ' Name searches are prefix matches; single quotes are doubled, so d'a becomes LIKE
            ' 'd''a%'.
            Case "Bodega" : Tabla &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDCompania" : Tabla &= " AND CEI.IDCompania = " & Val(ValorBusca).ToString
            Case "Compania" : Tabla &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoInventario" : Tabla &= " AND CEI.IDTipoInventario = " & Val(ValorBusca).ToString
            Case "TipoInventario" : Tabla &= " AND TI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            ' Unlike the other ID cases, the label ID is compared as a text prefix with LIKE, not
            ' with Val and =.
            Case "IDEtiqueta" : Tabla &= " AND CEI.IDEtiqueta LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Etiqueta" : Tabla &= " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _OrdenValido() Then
            Tabla &= " ORDER BY CEI.IDBodega,CEI.IDCompania,CEI.IDTipoInventario"
        Else
            Tabla &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim Ds
        If _EsTransaccion = True Then
            Ds = DB.SeleccionaDB(Tabla, "ConfiguracionInventarioEtiq", Comando)
        Else
            Ds = DB.SeleccionaDB(Tabla, "ConfiguracionInventarioEtiq")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Ds
    End Function

    ''' <summary>
    ''' Loads the key's row back into this object; callers set the three key IDs first, then read
    ''' the properties or _Err.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet = _SeleccionaLlave()
        Dim Dt As DataTable
        ' When the query itself failed, Dt stays Nothing and the error from DB is kept as is.
        If _Err = False Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                ' Only the first row is read; the key columns are written back with the values
                ' stored in the database.
                IDBodega = Dt.Rows(0).Item("IDBodega")
                _NombreBodega = Dt.Rows(0).Item("NombreBodega")
                IDCompania = Dt.Rows(0).Item("IDCompania")
                _NombreCompania = Dt.Rows(0).Item("NombreCompania")
                IDTipoInventario = Dt.Rows(0).Item("IDTipoInventario")
                _NombreTipoInventario = Dt.Rows(0).Item("NombreTipoInventario")
                IDEtiqueta = Dt.Rows(0).Item("IDEtiqueta")
                _NombreEtiqueta = Dt.Rows(0).Item("NombreEtiqueta")
            Else
                ' No row is treated as an error, which also happens when the configuration row
                ' exists but one of the joined lookup rows is missing.
                _Err = True
                ' The message ends with the key, for example 3,1,2 for warehouse 3, company 1 and
                ' inventory type 2.
                _ErrorStr = "Falta información en la entidad ConfiguracionInventarioEtiq para el IDBodega,IDCompania,IDTipoInventario "
                _ErrorStr &= Me.IDBodega.ToString & "," & Me.IDCompania.ToString & "," & Me.IDTipoInventario.ToString
            End If
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Differs from _Selecciona in that a nonzero IDBodega also filters; either ID at 0 leaves that
    ''' column unfiltered.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DB
        DB = TipoDB("strConnSQL")

        Dim Tabla As String = "SELECT CEI.IDBodega, B.Nombre AS NombreBodega, CEI.IDCompania, C.Nombre AS NombreCompania, CEI.IDTipoInventario, TI.Nombre AS NombreTipoInventario, "
        Tabla &= " CEI.IDEtiqueta, E.Nombre AS NombreEtiqueta"
        Tabla &= " FROM ConfiguracionInventarioEtiq AS CEI INNER JOIN"
        Tabla &= " BodegaCompania AS BC ON CEI.IDBodega = BC.IDBodega AND CEI.IDCompania = BC.IDCompania INNER JOIN"
        Tabla &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Tabla &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Tabla &= " TipoInventario AS TI ON CEI.IDTipoInventario = TI.IDTipoInventario INNER JOIN"
        Tabla &= " Etiqueta AS E ON CEI.IDEtiqueta = E.IDEtiqueta"
        Tabla &= " WHERE 1 = 1"

        ' Nothing for a Long is 0, so this is the same nonzero test as If Me.IDCompania.
        If Not Me.IDBodega = Nothing Then
            Tabla &= " AND CEI.IDBodega = " & Me.IDBodega.ToString
        End If

        If Not Me.IDCompania = Nothing Then
            Tabla &= " AND CEI.IDCompania = " & Me.IDCompania.ToString
        End If

        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _OrdenValido() Then
            Tabla &= " ORDER BY CEI.IDBodega,CEI.IDCompania,CEI.IDTipoInventario"
        Else
            Tabla &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim Ds
        If _EsTransaccion = True Then
            Ds = DB.SeleccionaDB(Tabla, "ConfiguracionInventarioEtiq", Comando)
        Else
            Ds = DB.SeleccionaDB(Tabla, "ConfiguracionInventarioEtiq")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Ds
    End Function

    ''' <summary>
    ''' Accepts the sort only if CampoOrdena is a comma-separated list of identifiers and TipoOrdena
    ''' is ASC or DESC in any case.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' One name of letters, digits and underscores that does not start with a digit, optionally
        ' in square brackets, with at most one dotted qualifier, such as CEI.IDBodega or
        ' [B].[Nombre].
        Dim Identificador As String = "\[?[A-Za-z_][A-Za-z0-9_]*\]?(\.\[?[A-Za-z_][A-Za-z0-9_]*\]?)?"
        Dim Campo As String = CStr(CampoOrdena).Trim()
        Dim Tipo As String = CStr(TipoOrdena).Trim()
        ' Whitespace is allowed only around commas, so "CEI.IDBodega, B.Nombre" passes but "Nombre
        ' DESC" fails, and the default order is used.
        If Not System.Text.RegularExpressions.Regex.IsMatch(Campo, "^" & Identificador & "(\s*,\s*" & Identificador & ")*$") Then
            Return False
        End If
        Return System.Text.RegularExpressions.Regex.IsMatch(Tipo, "^(ASC|DESC)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Turns a position into a search field name; the enum numbers them from 0, so 3 gives
    ''' "TipoInventario", and a value outside 0 to 5 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega : Return TipoBusqueda.IDBodega.ToString
            Case TipoBusqueda.Bodega : Return TipoBusqueda.Bodega.ToString
            Case TipoBusqueda.IDTipoInventario : Return TipoBusqueda.IDTipoInventario.ToString
            Case TipoBusqueda.TipoInventario : Return TipoBusqueda.TipoInventario.ToString
            Case TipoBusqueda.IDEtiqueta : Return TipoBusqueda.IDEtiqueta.ToString
            Case TipoBusqueda.Etiqueta : Return TipoBusqueda.Etiqueta.ToString
        End Select
    End Function

#End Region

#Region "Métodos Generales de las Clases a los que se Puede Acceder"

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

    Public Sub ComboBusqueda(ByRef ddlBusqueda)
        ' The names are joined in enum order
        ' (IDBodega,Bodega,IDTipoInventario,TipoInventario,IDEtiqueta,Etiqueta), so the positions
        ' line up with what ComboSeleccion maps back to names.
        _ComboBusqueda(ConfiguracionInventarioEtiq_Class.TipoBusqueda.IDBodega.ToString() & "," & _
                        ConfiguracionInventarioEtiq_Class.TipoBusqueda.Bodega.ToString() & "," & _
                        ConfiguracionInventarioEtiq_Class.TipoBusqueda.IDTipoInventario.ToString() & "," & _
                        ConfiguracionInventarioEtiq_Class.TipoBusqueda.TipoInventario.ToString() & "," & _
                        ConfiguracionInventarioEtiq_Class.TipoBusqueda.IDEtiqueta.ToString() & "," & _
                        ConfiguracionInventarioEtiq_Class.TipoBusqueda.Etiqueta.ToString(), ddlBusqueda)
    End Sub

    Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region

End Class
