''' <summary>
''' Keeps one row of the ProductoConversion table in memory and moves it to and from the database
''' through SQL text built from the current property values. Callers set the key properties
''' (IDBodega, IDCompania, IDProductoOrigen, IDProductoDestino) before calling Agrega, Modifica,
''' Elimina, SeleccionaLlave or SeleccionaProceso, and set the other properties too when inserting
''' or updating. Each public method only forwards to a private twin that builds the SQL and runs it
''' through the object returned by TipoDB("strConnSQL"). Every database call then copies that
''' object's Err and ErrorStr into _Err and _ErrorStr, so callers check those after each call. When
''' Comando has been assigned, every statement except the search runs with that shared command.
''' </summary>
Public Class ProductoConversion_Class
    Inherits EntidadGenerica_Class

#Region "Variables Locales"
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and becomes True only through the Comando setter; nothing here sets it back, so
    ''' once a command is given, all later calls on this instance pass it along.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDCompania As Long
    Private _IDBodega As Long
    Private _IDProductoOrigen As String
    Private _IDProductoDestino As String
    Private _FactorConversion As String
    Private _Cantidad As Decimal
    Private _Prioridad As Integer


    ''' <summary>
    ''' The four name fields are filled only by SeleccionaProceso from the joined Bodega, Compania
    ''' and Producto rows; Agrega, Modifica and Elimina never write them.
    ''' </summary>
    Private _NombreProductoOrigen As String
    Private _NombreProductoDestino As String
    Private _NombreBodega As String
    Private _NombreCompania As String
#End Region

#Region "Enumeradores"
    ''' <summary>
    ''' AsignaExistencias is the only query option, so _CreaCadenaConsulta builds text only for this
    ''' value.
    ''' </summary>
    Enum TipoConsulta
        AsignaExistencias
    End Enum
    ''' <summary>
    ''' Chooses which count query CuentaPorCondicion runs: the full four-part key or company plus
    ''' source product only.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorConversion
        CuentaPorProductoOrigen
    End Enum
    Private Enum TipoBusqueda
        IDBodega
        IDProductoOrigen
        IDProductoDestino
        Prioridad
        FactorConversion
    End Enum
    Private Enum TipoOperacion
        Agrega
        Modifica
        Elimina
    End Enum
#End Region

#Region "Campos de la clase"

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Assigning Comando, even to Nothing, is what switches the class into transaction
            ' mode; a caller sharing one command across several entities must assign it before the
            ' first call.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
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

    Public Property IDProductoOrigen() As String
        Get
            Return _IDProductoOrigen
        End Get
        Set(ByVal value As String)
            _IDProductoOrigen = value
        End Set
    End Property

    Public Property IDProductoDestino() As String
        Get
            Return _IDProductoDestino
        End Get
        Set(ByVal value As String)
            _IDProductoDestino = value
        End Set
    End Property

    Public Property Prioridad() As Integer
        Get
            Return _Prioridad
        End Get
        Set(ByVal value As Integer)
            _Prioridad = value
        End Set
    End Property

    Public Property Cantidad() As Decimal
        Get
            Return _Cantidad
        End Get
        Set(ByVal value As Decimal)
            _Cantidad = value
        End Set
    End Property


    ''' <summary>
    ''' Held as text and written quoted, so the database receives the string exactly as given after
    ''' single quotes are doubled.
    ''' </summary>
    Public Property FactorConversion() As String
        Get
            Return _FactorConversion
        End Get
        Set(ByVal value As String)
            _FactorConversion = value
        End Set
    End Property

    Public Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
        Set(ByVal Value As String)
            _NombreBodega = Value
        End Set
    End Property

    Public Property NombreProductoDestino() As String
        Get
            Return _NombreProductoDestino
        End Get
        Set(ByVal Value As String)
            _NombreProductoDestino = Value
        End Set
    End Property

    Public Property NombreProductoOrigen() As String
        Get
            Return _NombreProductoOrigen
        End Get
        Set(ByVal Value As String)
            _NombreProductoOrigen = Value
        End Set
    End Property

    Public Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
        Set(ByVal Value As String)
            _NombreCompania = Value
        End Set
    End Property
#End Region

#Region "Métodos Privados (Publicos para el General)"
    ''' <summary>
    ''' Inserts a new row from the current properties. No existence check is made here; callers can
    ''' use CuentaPorCondicion(CuentaPorConversion) first to see whether the key is already present.
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO ProductoConversion (IDCompania, IDBodega, IDProductoOrigen,"
        strSQL &= " IDProductoDestino, FactorConversion,Cantidad,Prioridad)"
        strSQL &= " VALUES('" & IDCompania.ToString & "'," & _
                    IDBodega.ToString & ",'" & _
                    _TextoSQL(IDProductoOrigen) & "','" & _
                    _TextoSQL(IDProductoDestino) & "','" & _
                    _TextoSQL(FactorConversion) & "'," & _
                    Cantidad.ToString & "," & _
                    Me.Prioridad.ToString & ")"

        ' With a command set, the insert goes through Comando so it commits or rolls back with the
        ' caller's other statements; otherwise EjecutaDB runs it on its own.
        If Me._EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        ' Error state is overwritten on every call, so an earlier failure is lost unless the
        ' caller reads it before the next operation.
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes the single row identified by the four-part key; FactorConversion, Cantidad and
    ''' Prioridad play no part in matching.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM ProductoConversion"
        strSQL &= " WHERE IDBodega = '" & IDBodega.ToString & "'"
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDProductoOrigen = '" & _TextoSQL(IDProductoOrigen) & "'"
        strSQL &= " AND IDProductoDestino = '" & _TextoSQL(IDProductoDestino) & "'"

        If Me._EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Updates only Prioridad, FactorConversion and Cantidad; the four key columns cannot be
    ''' changed here, so moving a rule to another product or warehouse means Elimina followed by
    ''' Agrega.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE ProductoConversion SET "
        strSQL &= " Prioridad = " & Me.Prioridad.ToString & ","
        strSQL &= " FactorConversion = '" & _TextoSQL(FactorConversion) & "',"
        strSQL &= " Cantidad = " & Cantidad.ToString
        strSQL &= " WHERE IDBodega = '" & IDBodega.ToString & "'"
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDProductoOrigen = '" & _TextoSQL(IDProductoOrigen) & "'"
        strSQL &= " AND IDProductoDestino= '" & _TextoSQL(IDProductoDestino) & "'"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every conversion row across all companies and warehouses, with names joined in, as a
    ''' DataSet whose table is named ProductoConversion.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim lData As DataSet

        'En caso de incluir JOIN en el Comando
        strSQL = "SELECT PC.IDBodega, B.Nombre as NombreBodega,"
        strSQL &= " PC.IDCompania, C.Nombre as NombreCompania,"
        strSQL &= " PC.IDProductoOrigen, PB.Nombre as NombreProductoOrigen,"
        strSQL &= " PC.IDProductoDestino, PST.Nombre as NombreProductoDestino,"
        strSQL &= " PC.FactorConversion,PC.Cantidad,PC.Prioridad"
        ' Joins through the WHERE clause, so a row whose warehouse, company or either product has
        ' no match in its master table is left out of the result.
        strSQL &= " FROM ProductoConversion PC, Bodega B, Compania C,Producto PB, Producto PST"
        strSQL &= " WHERE PC.IDBodega = B.IDBodega"
        strSQL &= " AND PC.IDCompania = C.IDCompania"
        strSQL &= " AND (PC.IDCompania = PB.IDCompania"
        strSQL &= " AND PC.IDProductoOrigen = PB.IDProducto)"
        strSQL &= " AND (PC.IDCompania = PST.IDCompania"
        strSQL &= " AND PC.IDProductoDestino = PST.IDProducto)"

        'Agrega Campo de Ordenamiento
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            ' The default order is used when either CampoOrdena or TipoOrdena is Nothing or empty;
            ' both must be set for a custom order such as "PC.Prioridad DESC".
            strSQL &= " ORDER BY PC.IDBodega,PC.IDCompania, PC.IDProductoOrigen,PC.IDProductoDestino"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If
        If _EsTransaccion Then
            lData = objDB.SeleccionaDB(strSQL, "ProductoConversion", Comando)
        Else
            lData = objDB.SeleccionaDB(strSQL, "ProductoConversion")
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
        Return lData
    End Function
    ''' <summary>
    ''' Builds the filtered query for a TipoConsulta value; for any value other than
    ''' AsignaExistencias the function returns Nothing.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String

        Select Case OpcionConsulta
            Case TipoConsulta.AsignaExistencias
                _CreaCadenaConsulta = "SELECT PC.IDBodega, B.Nombre as NombreBodega,"
                _CreaCadenaConsulta &= " PC.IDCompania, C.Nombre as NombreCompania,"
                _CreaCadenaConsulta &= " PC.IDProductoOrigen, PB.Nombre as NombreProductoOrigen,"
                _CreaCadenaConsulta &= " PC.IDProductoDestino, PST.Nombre as NombreProductoDestino,"
                _CreaCadenaConsulta &= " PC.FactorConversion,PC.Cantidad,PC.Prioridad"
                _CreaCadenaConsulta &= " FROM ProductoConversion PC, Bodega B, Compania C,Producto PB, Producto PST"
                _CreaCadenaConsulta &= " WHERE PC.IDBodega = B.IDBodega"
                _CreaCadenaConsulta &= " AND PC.IDCompania = C.IDCompania"
                _CreaCadenaConsulta &= " AND (PC.IDCompania = PB.IDCompania"
                _CreaCadenaConsulta &= " AND PC.IDProductoOrigen = PB.IDProducto)"
                _CreaCadenaConsulta &= " AND (PC.IDCompania = PST.IDCompania"
                _CreaCadenaConsulta &= " AND PC.IDProductoDestino = PST.IDProducto)"
                ' Limits the result to rules for the current warehouse, company and source
                ' product, returning every destination product for that source.
                _CreaCadenaConsulta &= " AND PC.IDBodega = '" & Me.IDBodega.ToString & "'"
                _CreaCadenaConsulta &= " AND PC.IDCompania = " & Me.IDCompania.ToString
                _CreaCadenaConsulta &= " AND PC.IDProductoOrigen = '" & _TextoSQL(Me.IDProductoOrigen) & "'"
                ' Keeps only rows whose FechaInicio to FechaFin window contains the current
                ' moment, as formatted by FormateaFecha; a row whose FechaFin is already past
                ' drops out.
                _CreaCadenaConsulta &= " AND PC.FechaInicio <= " & FormateaFecha(Now)
                _CreaCadenaConsulta &= " AND PC.FechaFin >= " & FormateaFecha(Now)
                ' Ascending priority puts the rule with the lowest Prioridad number first, e.g.
                ' rows with 2, 1, 3 come back ordered 1, 2, 3.
                _CreaCadenaConsulta &= " ORDER BY PC.Prioridad"
        End Select


    End Function
    ''' <summary>
    ''' Same execution and error handling as the unfiltered Selecciona, but the SQL comes from
    ''' _CreaCadenaConsulta, so the option chosen decides the filter.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim lData As DataSet

        strSQL = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            lData = objDB.SeleccionaDB(strSQL, "ProductoConversion", Comando)
        Else
            lData = objDB.SeleccionaDB(strSQL, "ProductoConversion")
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
        Return lData
    End Function

    ''' <summary>
    ''' Reads the single row matching the four-part key from the current properties; an empty table
    ''' means the key is not stored, and _Err stays False in that case.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim lData As DataSet

        'En caso de incluir JOIN en el Comando
        strSQL = "SELECT PC.IDBodega, B.Nombre as NombreBodega,"
        strSQL &= " PC.IDCompania, C.Nombre as NombreCompania,"
        strSQL &= " PC.IDProductoOrigen, PB.Nombre as NombreProductoOrigen,"
        strSQL &= " PC.IDProductoDestino, PST.Nombre as NombreProductoDestino,"
        strSQL &= " PC.Prioridad,PC.FactorConversion,PC.Cantidad"
        strSQL &= " FROM ProductoConversion PC, Bodega B, Compania C,Producto PB, Producto PST"
        strSQL &= " WHERE PC.IDBodega = B.IDBodega"
        strSQL &= " AND PC.IDCompania = C.IDCompania"
        strSQL &= " AND (PC.IDCompania = PB.IDCompania"
        strSQL &= " AND PC.IDProductoOrigen = PB.IDProducto)"
        strSQL &= " AND (PC.IDCompania = PST.IDCompania"
        strSQL &= " AND PC.IDProductoDestino = PST.IDProducto)"

        strSQL &= " AND PC.IDBodega = '" & IDBodega.ToString & "'"
        strSQL &= " AND PC.IDCompania = " & IDCompania.ToString
        strSQL &= " AND PC.IDProductoOrigen = '" & _TextoSQL(IDProductoOrigen) & "'"
        strSQL &= " AND PC.IDProductoDestino = '" & _TextoSQL(IDProductoDestino) & "'"

        If _EsTransaccion Then
            lData = objDB.SeleccionaDB(strSQL, "ProductoConversion", Comando)
        Else
            lData = objDB.SeleccionaDB(strSQL, "ProductoConversion")
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
        Return lData
    End Function

    ''' <summary>
    ''' Counts every row for a source product in the company, across all warehouses and
    ''' destinations, which shows whether the product is used as a conversion source anywhere.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorProductoOrigen() As String
        _CreaCadenaCuentaPorProductoOrigen = "SELECT Count(*) AS nRegistros" & _
                " FROM ProductoConversion " & _
                " WHERE IDCompania= " & Me.IDCompania.ToString & _
                " AND IDProductoOrigen = '" & _TextoSQL(Me.IDProductoOrigen) & "'"
    End Function

    ''' <summary>
    ''' Doubles single quotes so text can sit inside a quoted SQL literal, e.g. O'Neil becomes
    ''' O''Neil; Nothing becomes an empty string, so an unset key matches only an empty value.
    ''' </summary>
    Private Function _TextoSQL(ByVal Valor As String) As String
        If Valor Is Nothing Then
            Return String.Empty
        End If
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Counts rows for the exact four-part key; the result is 0 or 1 when the table holds one row
    ''' per key, useful as an existence check before Agrega.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorProductoConversion() As String
        _CreaCadenaCuentaPorProductoConversion = "SELECT Count(*) AS nRegistros" & _
                " FROM ProductoConversion " & _
                " WHERE IDCompania= " & Me.IDCompania.ToString & _
                " AND IDBodega = " & Me.IDBodega.ToString & _
                " AND IDProductoOrigen = '" & _TextoSQL(Me.IDProductoOrigen) & "'" & _
                " AND IDProductoDestino = '" & _TextoSQL(Me.IDProductoDestino) & "'"
    End Function

    ''' <summary>
    ''' Picks the count query for the option; the cadOuter argument does not change the text for
    ''' either option.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorConversion
                _CreaCuentaCondicion = _CreaCadenaCuentaPorProductoConversion()
            Case OpcionCuenta.CuentaPorProductoOrigen
                _CreaCuentaCondicion = _CreaCadenaCuentaPorProductoOrigen()
        End Select
    End Function

    ''' <summary>
    ''' Runs the chosen count query and reads nRegistros from the first row; the result is 0 when
    ''' the query fails or returns no rows.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim objDB As Object
        Dim strSQL As String
        Dim lData As DataSet
        Dim dTable As DataTable
        Dim CadenaOuter As String
        Dim nRegistros As Integer = 0

        objDB = TipoDB("strConnSQL")
        CadenaOuter = General_Module.CadenaOuter()
        strSQL = _CreaCuentaCondicion(OpcionCuenta, CadenaOuter)

        If _EsTransaccion Then
            lData = objDB.SeleccionaDB(strSQL, "ProductoConversion", Comando)
        Else
            lData = objDB.SeleccionaDB(strSQL, "ProductoConversion")
        End If

        ' On success _Err and _ErrorStr are left as they were, so a failure from an earlier call
        ' on this instance still shows after a successful count.
        If Not objDB.err Then
            dTable = lData.Tables(0)
            If dTable.Rows.Count > 0 Then
                ' IIf evaluates both branches, then a null count gives Nothing, which becomes 0 in
                ' the Integer variable; a count of 3 becomes 3, returned as the Double 3.0.
                nRegistros = IIf(dTable.Rows(0).IsNull("nRegistros"), _
                                   Nothing, dTable.Rows(0).Item("nRegistros"))
            End If
        Else
            Me._Err = objDB.Err
            Me._ErrorStr = objDB.ErrorStr
        End If
        ' Both the DataSet and the table are disposed before returning, so only the plain number
        ' leaves this method.
        If Not lData Is Nothing Then
            lData.Dispose()
            lData = Nothing
        End If
        If Not dTable Is Nothing Then
            dTable.Dispose()
            dTable = Nothing
        End If

        Return nRegistros
    End Function

    ''' <summary>
    ''' Fills this instance from the database row matching the four-part key, overwriting every
    ''' property including the four names, so afterwards the object mirrors the stored row.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim lData As DataSet
        Dim dTable As DataTable

        lData = _SeleccionaLlave()
        ' The read result is only used when _SeleccionaLlave reported no error; on failure the
        ' properties are left unchanged.
        If Not Me._Err Then
            dTable = lData.Tables(0)
            ' Only the first row is read; with the full key in the WHERE clause at most one row is
            ' expected.
            If dTable.Rows.Count > 0 Then
                Me._IDBodega = dTable.Rows(0).Item("IDBodega")
                Me.IDCompania = dTable.Rows(0).Item("IDCompania")
                Me.IDProductoOrigen = dTable.Rows(0).Item("IDProductoOrigen")
                Me.IDProductoDestino = dTable.Rows(0).Item("IDProductoDestino")
                Me._NombreBodega = dTable.Rows(0).Item("NombreBodega")
                Me._NombreCompania = dTable.Rows(0).Item("NombreCompania")
                Me._NombreProductoOrigen = dTable.Rows(0).Item("NombreProductoOrigen")
                Me._NombreProductoDestino = dTable.Rows(0).Item("NombreProductoDestino")
                Me.Prioridad = dTable.Rows(0).Item("Prioridad")
                Me.FactorConversion = dTable.Rows(0).Item("FactorConversion")
                Me.Cantidad = dTable.Rows(0).Item("Cantidad")
            Else
                ' A missing row is reported through _Err and _ErrorStr rather than an exception,
                ' so callers must check _Err after SeleccionaProceso before trusting the
                ' properties.
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad ProductoOrigen" & _
                                " para el IDBodega " & Me.IDBodega.ToString & _
                                ", IDCompania " & Me.IDCompania.ToString & ", "
                Me._ErrorStr &= " IDProductoOrigen " & Me.IDProductoOrigen & _
                                ", IDProductoDestino " & Me.IDProductoDestino
            End If
        End If

        If Not lData Is Nothing Then
            lData.Dispose()
            lData = Nothing
        End If

        If Not dTable Is Nothing Then
            dTable.Dispose()
            dTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps a selection index to a column name: 1 gives IDProductoOrigen, 4 gives Factor; any index
    ''' outside 1 to 4 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion

            Case 1
                _ComboSeleccion = "IDProductoOrigen"
            Case 2
                _ComboSeleccion = "IDProductoDestino"
            Case 3
                _ComboSeleccion = "Prioridad"
            Case 4
                _ComboSeleccion = "Factor"
        End Select
    End Function
    ''' <summary>
    ''' Search with optional company filter and a prefix match on the field named by CampoBusca; it
    ''' always runs without Comando, even when transaction mode is on.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim lData As DataSet

        strSQL = "SELECT PC.IDBodega, B.Nombre as NombreBodega, PC.IDCompania, C.Nombre AS NombreCompania, "
        strSQL &= "PC.IDProductoOrigen,PO.Nombre AS NombreProductoOrigen, PC.IDProductoDestino, PD.Nombre AS NombreProductoDestino, "
        strSQL &= "PC.FactorConversion, PC.Cantidad "
        strSQL &= " FROM ProductoConversion AS PC INNER JOIN "
        strSQL &= " Bodega AS B ON PC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON PC.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Producto AS PO ON PC.IDCompania = PO.IDCompania AND PC.IDProductoOrigen = PO.IDProducto INNER JOIN"
        strSQL &= " Producto AS PD ON PC.IDCompania = PD.IDCompania AND PC.IDProductoDestino = PD.IDProducto"
        strSQL &= " WHERE 1 = 1"
        ' A company of 0, the default for Long, compares equal to Nothing, so no company filter is
        ' added and all companies are searched.
        If IDCompania <> Nothing Then
            strSQL &= " AND PC.IDCompania = " & IDCompania.ToString
        End If
        ' The four accepted CampoBusca values are the same names ComboBusqueda passes to
        ' _ComboBusqueda; any other value adds no search filter and every row is returned.
        Select Case CampoBusca
            Case "IDProductoOrigen"
                ' Prefix match: ValorBusca "AB" produces LIKE 'AB%', matching AB1 and ABC but not
                ' XAB.
                strSQL &= " AND IDProductoOrigen LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "IDProductoDestino"
                strSQL &= " AND PC.IDProductoDestino LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "ProductoOrigen"
                strSQL &= " AND PO.Nombre LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "ProductoDestino"
                strSQL &= " AND PD.Nombre LIKE '" & _TextoSQL(ValorBusca) & "%'"
        End Select
        'Agrega Campo de Ordenamiento
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            ' The default search order sorts by company, then source product, which differs from
            ' the default in _Selecciona.
            strSQL &= " ORDER BY PC.IDCompania, IDProductoOrigen "
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If
        ' No Prioridad column is selected here, unlike the other reads, so code consuming this
        ' DataSet cannot sort or show by priority.
        lData = objDB.SeleccionaDB(strSQL, "ProductoConversion")
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
        Return lData
    End Function
#End Region

#Region "Funciones que llaman a los métodos privados (Públicos)"
    ''' <summary>
    ''' Agrega, Elimina, Modifica and the Selecciona overloads just forward to their private twins;
    ''' the caller reads the outcome from the error fields afterwards.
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
        Selecciona = _Selecciona()
    End Function
    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Overload taking a TipoConsulta; passing AsignaExistencias gives the date-filtered,
    ''' priority-ordered rules for one source product.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' The count comes back as a Double although it is built from an Integer, so whole-number
    ''' comparisons such as &gt; 0 still work.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
    ''' <summary>
    ''' The comma-separated list passed here fixes the choices offered for searching, and each name
    ''' must match a Case in _SeleccionaBusca for the filter to take effect.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDProductoOrigen,IDProductoDestino,ProductoOrigen,ProductoDestino", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

#End Region

End Class
