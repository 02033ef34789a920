' Reads and writes the inventory-by-location history table HistUbicacionProductoInvSis. Its rows
' are keyed by warehouse, location, company, product and timestamp. Each operation builds SQL text
' from the instance's property values and hands it to a late-bound database helper returned by
' TipoDB. Callers set the key or filter properties first and then call a public method, which
' delegates to a private worker. Every worker copies the helper's Err and ErrorStr into _Err and
' _ErrorStr, so callers check those after each call. Report queries are assembled in pieces
' (projection, FROM, optional filters, GROUP BY, ORDER BY) chosen by OpcionConsulta, and assigning
' Comando moves every later statement onto that shared command.
Option Explicit On
Public Class HistUbicacionProductoInvSis_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object passed as the extra argument to EjecutaDB and SeleccionaDB whenever
    ''' _EsTransaccion is True. It is typed Object and only handed through to the helper, never used
    ''' directly here.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Flips to True the first time Comando is assigned, even when the assigned value is Nothing.
    ''' Nothing in this class sets it back, not even Reinicia, so from then on every statement runs
    ''' through Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' IDBodega, IDUbicacion, IDCompania, IDProducto and FechaHora together form the row key.
    ''' Elimina, Modifica, the Ajusta and EstadoInvPorLlave updates, SeleccionaLlave and the
    ''' PorLlave count all match on all five of them.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _FechaHora As Date
    Private _IDEstadoInventario As Integer
    ''' <summary>
    ''' Kept already rounded to nDECIMALES places by the Cantidad property, so the value written
    ''' into SQL text is the rounded one.
    ''' </summary>
    Private _Cantidad As Double
    Private _FechaCaducidad As Date
    Private _LoteProveedor As String
    Private _LoteFabricante As String

    ''' <summary>
    ''' These lookup values have no setters. Only SeleccionaProceso fills them from the joined
    ''' Bodega, Compania, Producto, Ubicacion and EstadoInventario rows, so they reflect the last
    ''' successful key load.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreEstadoInventario As String
    Private _Capacidad As Double
    Private _IDNave, _IDArea, _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX, _PosY As Integer
    ''' <summary>
    ''' Product classification filters. Only the grouped report queries read them, adding a
    ''' condition on the joined Producto row when the value is nonzero.
    ''' </summary>
    Private _IDTipoProducto As Integer
    Private _IDDivisionProducto As Integer
    Private _IDGrupoProducto As Integer
    Private _IDFamiliaProducto As Integer
    Private _IDLineaVenta As Integer

    ''' <summary>
    ''' Report date range. The start is inclusive and the end is exclusive, so back-to-back ranges
    ''' never count the same row twice. A default Date adds no date condition.
    ''' </summary>
    Private _FechaInicial As Date
    Private _FechaFinal As Date

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Assigning the command is what switches this entity into transactional mode; see
            ' _EsTransaccion.
            _Comando = Value
            _EsTransaccion = True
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

    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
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

    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    Public Property IDEstadoInventario() As Integer
        Get
            Return _IDEstadoInventario
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInventario = Value
        End Set
    End Property

    Public Property Cantidad() As Double
        Get
            ' Rounded on read as well as on write, so even a value placed in _Cantidad directly
            ' comes back at nDECIMALES places. Math.Round defaults to round-half-to-even, so at
            ' one place 0.25 becomes 0.2 and 0.75 becomes 0.8.
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property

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

    Public ReadOnly Property NombreEstadoInventario() As String
        Get
            Return _NombreEstadoInventario
        End Get
    End Property

    Public ReadOnly Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
    End Property

    Public ReadOnly Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
    End Property

    Public ReadOnly Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
    End Property

    Public ReadOnly Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
    End Property

    Public ReadOnly Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
    End Property

    Public ReadOnly Property PosX() As Integer
        Get
            Return _PosX
        End Get
    End Property

    Public ReadOnly Property PosY() As Integer
        Get
            Return _PosY
        End Get
    End Property

    Public ReadOnly Property Capacidad() As Integer
        Get
            ' Capacidad is held as a Double but exposed as an Integer. CInt also rounds half to
            ' even, so 6.5 gives 6 and 7.5 gives 8.
            Return CInt(_Capacidad)
        End Get
    End Property

    Public Property IDTipoProducto() As Integer
        Get
            Return _IDTipoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProducto = Value
        End Set
    End Property

    Public Property IDDivisionProducto() As Integer
        Get
            Return _IDDivisionProducto
        End Get
        Set(ByVal Value As Integer)
            _IDDivisionProducto = Value
        End Set
    End Property

    Public Property IDGrupoProducto() As Integer
        Get
            Return _IDGrupoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDGrupoProducto = Value
        End Set
    End Property

    Public Property IDFamiliaProducto() As Integer
        Get
            Return _IDFamiliaProducto
        End Get
        Set(ByVal Value As Integer)
            _IDFamiliaProducto = Value
        End Set
    End Property

    Public Property IDLineaVenta() As Integer
        Get
            Return _IDLineaVenta
        End Get
        Set(ByVal Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property

    Public Property FechaInicial() As Date
        Get
            Return _FechaInicial
        End Get
        Set(ByVal Value As Date)
            _FechaInicial = Value
        End Set
    End Property

    Public Property FechaFinal() As Date
        Get
            Return _FechaFinal
        End Get
        Set(ByVal Value As Date)
            _FechaFinal = Value
        End Set
    End Property

    Public Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property

    Public Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property
    Private Enum TipoBusqueda
        IDBodega
        IDCompania
    End Enum

    ''' <summary>
    ''' _CreaCondicion routes on this value. Option 0 lists raw rows for one location and inventory
    ''' state, 1 and 2 sum the base table by location or by product, and 3 and 4 compare system
    ''' quantities with cycle-count quantities taken from a view or a table function.
    ''' </summary>
    Public Enum OpcionConsulta
        PorUbicacionEstadoInventario = 0
        PorUbicacionEstadoInventarioAgrupadoUbicacion = 1
        PorUbicacionEstadoInventarioAgrupadoProducto = 2
        DiferenciaSistemaConteoCiclicoAgrupadoUbicacion = 3
        DiferenciaSistemaConteoCiclicoAgrupadoProducto = 4
    End Enum

    Private Function _TextoSQL(ByVal Valor As String) As String
        ' Doubles every single quote so text can sit inside a quoted SQL literal. A product code
        ' A'1 is written as 'A''1', which the database reads back as A'1.
        Return Replace(Valor, "'", "''")
    End Function

    Private Function _OrdenValido() As Boolean
        Dim Campo As String = CStr(CampoOrdena)
        Dim Tipo As String = CStr(TipoOrdena)
        ' If either the sort field or the sort direction is empty, the custom order is rejected,
        ' and each query builder falls back to its own default ORDER BY.
        If String.IsNullOrEmpty(Campo) OrElse String.IsNullOrEmpty(Tipo) Then
            Return False
        End If
        ' CampoOrdena may be one or more comma-separated names, optionally dotted and each
        ' optionally followed by ASC or DESC, except the last, which takes TipoOrdena.
        ' "HUPI.IDProducto, P.Nombre" passes, while "P.Nombre (x)" fails. TipoOrdena must be
        ' exactly ASC or DESC, ignoring case and surrounding spaces.
        Return System.Text.RegularExpressions.Regex.IsMatch(Campo, "^\s*(\w+(\.\w+)*(\s+(ASC|DESC))?\s*,\s*)*\w+(\.\w+)*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) _
            AndAlso System.Text.RegularExpressions.Regex.IsMatch(Tipo, "^\s*(ASC|DESC)\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Inserts one history row from the current property values. Numbers go in as their ToString
    ''' text, and text goes through _TextoSQL and is wrapped in quotes.
    ''' </summary>
    Private Sub _Agrega()
        Dim strSQL As String
        Dim dbTipoSql As Object
        ' Each worker asks TipoDB for its own helper per call, so no connection state is kept in
        ' this object apart from Comando.
        dbTipoSql = TipoDB("strConnSQL")
        strSQL = "INSERT INTO HistUbicacionProductoInvSis(IDBodega, IDUbicacion," & _
                    " IDCompania, IDProducto, FechaHora, IDEstadoInventario, Cantidad, FechaCaducidad, LoteProveedor, LoteFabricante)" & _
                    " VALUES(" & _
                    Me.IDBodega.ToString & "," & _
                    Me.IDUbicacion.ToString & "," & _
                    Me.IDCompania.ToString & ",'" & _
                    _TextoSQL(Me.IDProducto) & "'," & _
                    FormateaFechaHora(Me.FechaHora) & "," & _
                    Me.IDEstadoInventario.ToString & "," & _
                    Me.Cantidad.ToString & "," & _
                    IIf(Me.FechaCaducidad = Nothing, "Null", FormateaFecha(Me.FechaCaducidad)) & ", " & _
                    IIf(Me.LoteProveedor = Nothing, "Null", "'" & _TextoSQL(Me.LoteProveedor) & "'") & ", " & _
                    IIf(Me.LoteFabricante = Nothing, "Null", "'" & _TextoSQL(Me.LoteFabricante) & "'") & " " & _
                    ")"

        ' The same branch appears in every worker: with a command the statement joins the caller's
        ' transaction, and without one the helper runs it on its own.
        If _EsTransaccion = True Then
            dbTipoSql.EjecutaDB(strSQL, Comando)
        Else
            dbTipoSql.EjecutaDB(strSQL)
        End If

        ' Copied on success as well as on failure, so a clean call clears any error left by an
        ' earlier call.
        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by the full five-part key. FechaHora must equal the stored timestamp as
    ''' FormateaFechaHora renders it, or no row matches and nothing is deleted.
    ''' </summary>
    Private Sub _Elimina()
        Dim strSQL As String
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        strSQL = "DELETE FROM HistUbicacionProductoInvSis"
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        strSQL = strSQL & " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)

        If _EsTransaccion = True Then
            dbTipoSql.EjecutaDB(strSQL, Comando)
        Else
            dbTipoSql.EjecutaDB(strSQL)
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr
    End Sub

    ''' <summary>
    ''' Removes every history row at one location, across all companies, products and timestamps. A
    ''' zero IDBodega or IDUbicacion still goes into the WHERE clause as the literal 0.
    ''' </summary>
    Private Sub _EliminaXUbicacion()
        Dim strSQL As String
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        strSQL = "DELETE FROM HistUbicacionProductoInvSis"

        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString

        If _EsTransaccion = True Then
            dbTipoSql.EjecutaDB(strSQL, Comando)
        Else
            dbTipoSql.EjecutaDB(strSQL)
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr
    End Sub

    ''' <summary>
    ''' Overwrites state, quantity and expiry on the one keyed row. Unlike Modifica(Ajusta), it
    ''' replaces the quantity instead of adding to it.
    ''' </summary>
    Private Sub _Modifica()
        Dim strSQL As String
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        strSQL = "UPDATE HistUbicacionProductoInvSis"
        strSQL = strSQL & " SET IDEstadoInventario = " & Me.IDEstadoInventario.ToString & ","
        strSQL = strSQL & " Cantidad = " & Me.Cantidad.ToString & ","
        strSQL = strSQL & " FechaCaducidad = " & IIf(Me.FechaCaducidad = Nothing, "Null", FormateaFecha(Me.FechaCaducidad))
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        strSQL = strSQL & " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)

        If _EsTransaccion = True Then
            dbTipoSql.EjecutaDB(strSQL, Comando)
        Else
            dbTipoSql.EjecutaDB(strSQL)
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds the UPDATE for the typed variants of Modifica. Only the SET list and how much of the
    ''' key goes into the WHERE clause change between the cases.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoMod As HistUbicacionProductoInvSis_Class.TipoModificacion) As String
        Dim strSQL As String

        strSQL = "UPDATE HistUbicacionProductoInvSis SET "
        Select Case TipoMod
            Case TipoModificacion.Ajusta
                ' Adds the signed Cantidad to the stored value. For example, a stored 10 with
                ' Cantidad = -3 leaves 7. The same statement also replaces FechaCaducidad, writing
                ' Null when it is unset.
                strSQL = strSQL & " Cantidad = Cantidad + " & Me.Cantidad.ToString & ","
                strSQL = strSQL & " FechaCaducidad = " & IIf(Me.FechaCaducidad = Nothing, "Null", FormateaFecha(Me.FechaCaducidad))
                strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
                strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString
                strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
                strSQL = strSQL & " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)
            Case TipoModificacion.EstadoInvPorUbicacion
                ' Changes the state of every row at the warehouse and location, whatever their
                ' company, product or timestamp.
                strSQL = strSQL & " IDEstadoInventario = " & Me.IDEstadoInventario.ToString
                strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
                strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString
            Case TipoModificacion.EstadoInvPorLlave
                ' Changes the state of one keyed row only.
                strSQL = strSQL & " IDEstadoInventario = " & Me.IDEstadoInventario.ToString
                strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
                strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString
                strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
                strSQL = strSQL & " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)
        End Select

        Return strSQL
    End Function

    Public Enum TipoModificacion
        Ajusta
        EstadoInvPorUbicacion
        EstadoInvPorLlave
    End Enum

    ''' <summary>
    ''' Same execution path as the other writers; only the SQL text comes from
    ''' _CreaCadenaModificacion.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As HistUbicacionProductoInvSis_Class.TipoModificacion)
        Dim strSQL As String
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        strSQL = _CreaCadenaModificacion(TipoMod)

        If _EsTransaccion = True Then
            dbTipoSql.EjecutaDB(strSQL, Comando)
        Else
            dbTipoSql.EjecutaDB(strSQL)
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim dts As DataSet
        Dim strSQL As String
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        ' Joined listing for one warehouse and company. The inner joins drop any history row whose
        ' company, product, warehouse, location or state has no match in its lookup table.
        strSQL = "SELECT  HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        strSQL = strSQL & " P.Nombre AS NombreProducto, HUPI.FechaHora, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, "
        strSQL = strSQL & " HUPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        strSQL = strSQL & " FROM HistUbicacionProductoInvSis AS HUPI INNER JOIN"
        strSQL = strSQL & " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        strSQL = strSQL & " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"

        ' Both filters are always applied, so a zero IDBodega or IDCompania matches rows whose
        ' value is literally 0.
        strSQL = strSQL & " WHERE HUPI.IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND HUPI.IDCompania = " & Me.IDCompania.ToString

        ' Or and OrElse share one precedence level and group left to right, so this reads as
        ' (either value empty) OrElse (order invalid). For example, CampoOrdena "P.Nombre" with
        ' TipoOrdena "DESC" passes and yields " ORDER BY P.Nombre DESC".
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            'Coloca el orden por default
            strSQL = strSQL & " ORDER BY HUPI.IDBodega,HUPI.IDUbicacion,HUPI.IDCompania,HUPI.IDProducto,HUPI.FechaHora"
        Else
            'Ordena por el campo seleccionado
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            ' The second argument names the DataTable created inside the returned DataSet.
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis", Comando)
        Else
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis")
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr

        _Selecciona = dts
    End Function

    ''' <summary>
    ''' Detailed rows for one warehouse, location and inventory state. It skips the Ubicacion join,
    ''' so no location coordinates or capacity are returned here.
    ''' </summary>
    Private Function _CreaPorUbicacionEstadoInventario() As String
        Dim strSQL As String

        strSQL = "SELECT  HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        strSQL = strSQL & " P.Nombre AS NombreProducto, HUPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        strSQL = strSQL & " FROM HistUbicacionProductoInvSis AS HUPI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"
        strSQL = strSQL & " WHERE HUPI.IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND HUPI.IDUbicacion = " & Me.IDUbicacion.ToString
        ' All three filters are always applied, even when zero.
        strSQL = strSQL & " AND HUPI.IDEstadoInventario = " & Me.IDEstadoInventario.ToString

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            'Coloca el orden por default
            strSQL = strSQL & " ORDER BY HUPI.IDCompania, HUPI.IDProducto, HUPI.FechaHora"
        Else
            'Ordena por el campo seleccionado
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Supplies the GROUP BY clause that matches _CreaProyeccionEstadoInventario. strSQL starts as
    ''' Nothing, which VB concatenation treats as empty, and any other option returns Nothing, which
    ''' adds nothing when appended.
    ''' </summary>
    Private Function _CreaAgrupadoEstadoInventario(ByVal OpcionConsulta As HistUbicacionProductoInvSis_Class.OpcionConsulta) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion
                ' FechaHora is part of the group, so each snapshot timestamp stays a separate row
                ' and quantities are summed only within one snapshot.
                strSQL = strSQL & " GROUP BY HUPI.IDBodega, B.Nombre, HUPI.IDUbicacion, "
                strSQL = strSQL & " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                strSQL = strSQL & " HUPI.IDCompania, C.Nombre, HUPI.IDProducto, P.Nombre, HUPI.FechaHora,"
                strSQL = strSQL & " HUPI.IDEstadoInventario, EI.Nombre"
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto
                ' Leaves out warehouse and location, so quantities are summed across every
                ' location that shares the company, product, timestamp and state.
                strSQL = strSQL & " GROUP BY HUPI.IDCompania, C.Nombre, HUPI.IDProducto, P.Nombre, HUPI.FechaHora,"
                strSQL = strSQL & " HUPI.IDEstadoInventario, EI.Nombre"
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Chooses the SELECT list for the grouped system-stock reports. Both variants return the same
    ''' columns, so one grid can show either layout.
    ''' </summary>
    Private Function _CreaProyeccionEstadoInventario(ByVal OpcionConsulta As HistUbicacionProductoInvSis_Class.OpcionConsulta) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion
                strSQL = "SELECT HUPI.IDBodega, B.Nombre NombreBodega, HUPI.IDUbicacion,"
                strSQL = strSQL & " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                strSQL = strSQL & " HUPI.IDCompania, C.Nombre NombreCompania,"
                strSQL = strSQL & " HUPI.IDProducto, P.Nombre NombreProducto, HUPI.FechaHora, HUPI.IDEstadoInventario,"
                ' CantidadCC and Diferencia are fixed at 0 so the column set lines up with the
                ' cycle-count comparison. For example, two rows of 10 and 4 at one location and
                ' snapshot give CantidadSis 14, and FechaCaducidadSis is the later of their expiry
                ' dates.
                strSQL = strSQL & " EI.Nombre As NombreEstadoInventario, SUM(Cantidad) CantidadSis, 0 CantidadCC, 0 Diferencia, Max(HUPI.FechaCaducidad) FechaCaducidadSis"
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto
                ' The location columns are returned as NULL because this variant groups by product
                ' only and has no single location to report.
                strSQL = "SELECT NULL IDBodega, NULL NombreBodega, NULL IDUbicacion,"
                strSQL = strSQL & " NULL IDNave, NULL IDArea, NULL IDSector, NULL IDPasillo, NULL IDLado, NULL PosX, NULL PosY,"
                strSQL = strSQL & " HUPI.IDCompania, C.Nombre NombreCompania,"
                strSQL = strSQL & " HUPI.IDProducto, P.Nombre NombreProducto, HUPI.FechaHora, HUPI.IDEstadoInventario,"
                strSQL = strSQL & " EI.Nombre As NombreEstadoInventario, SUM(Cantidad) CantidadSis, 0 CantidadCC, 0 Diferencia, Max(HUPI.FechaCaducidad) FechaCaducidadSis"
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Joins the projection, FROM, optional filters, GROUP BY and ORDER BY in that order. SQL
    ''' requires this order, so moving any piece breaks the statement.
    ''' </summary>
    Private Function _CreaPorUbicacionEstadoInventarioAgrupado(ByVal OpcionConsulta As HistUbicacionProductoInvSis_Class.OpcionConsulta) As String
        Dim strSQL As String

        '' Obtiene la proyeccion beses en la consulta
        strSQL = _CreaProyeccionEstadoInventario(OpcionConsulta)
        '' Obtiene el from 
        strSQL = strSQL & " FROM HistUbicacionProductoInvSis AS HUPI INNER JOIN"
        ' Inner joins, including Ubicacion, so only rows whose warehouse, location, company,
        ' product and state all exist in their lookup tables are counted.
        strSQL = strSQL & " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        strSQL = strSQL & " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"

        '' Obtiene las condiciones de la consulta 
        strSQL = strSQL & " WHERE 1 = 1"
        ' Comparing a number with Nothing compares it with 0, so a zero ID means "no filter on
        ' this column".
        If Me.IDBodega <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDUbicacion <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDUbicacion = " & Me.IDUbicacion.ToString
        End If
        If Me.IDCompania <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDCompania = " & Me.IDCompania.ToString
        End If
        ' Both a Nothing and an empty product code skip this filter.
        If Me.IDProducto <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        End If
        If Me.IDEstadoInventario <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDEstadoInventario = " & Me.IDEstadoInventario.ToString
        End If
        If Me.FechaInicial <> Nothing Then
            ' The start bound is inclusive and the end bound exclusive. Both are formatted with
            ' FormateaFecha, not with FormateaFechaHora as the key lookups are.
            strSQL = strSQL & " AND HUPI.FechaHora >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            strSQL = strSQL & " AND HUPI.FechaHora < " & FormateaFecha(Me.FechaFinal)
        End If
        If Me.IDTipoProducto <> Nothing Then
            ' The classification filters test the joined Producto row, not the history row.
            strSQL = strSQL & " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If
        If Me.IDDivisionProducto <> Nothing Then
            strSQL = strSQL & " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If
        If Me.IDGrupoProducto <> Nothing Then
            strSQL = strSQL & " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If
        If Me.IDFamiliaProducto <> Nothing Then
            strSQL = strSQL & " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If
        If Me.IDLineaVenta <> Nothing Then
            strSQL = strSQL & " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        ''Obtine el grupo 
        strSQL = strSQL & _CreaAgrupadoEstadoInventario(OpcionConsulta)
        '' Ordena 
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            'Coloca el orden por default
            strSQL = strSQL & IIf(OpcionConsulta = OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto, " ORDER BY HUPI.IDCompania, HUPI.IDProducto", " ORDER BY HUPI.IDBodega, HUPI.IDUbicacion, HUPI.IDCompania, HUPI.IDProducto")
        Else
            'Ordena por el campo seleccionado
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' GROUP BY for the cycle-count comparison. Warehouse, company and product names come from the
    ''' HUPI source itself, while the coordinates come from the Ubicacion join.
    ''' </summary>
    Private Function _CreaAgrupadoSistemaConteoCiclico(ByVal OpcionConsulta As HistUbicacionProductoInvSis_Class.OpcionConsulta) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoUbicacion
                ' This list must match the non-aggregated columns in
                ' _CreaProyeccionSistemaConteoCiclico, or the database rejects the query.
                strSQL = strSQL & " GROUP BY HUPI.IDBodega, HUPI.NombreBodega, HUPI.IDUbicacion, "
                strSQL = strSQL & " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                strSQL = strSQL & " HUPI.IDCompania, HUPI.NombreCompania, HUPI.IDProducto, HUPI.NombreProducto,"
                strSQL = strSQL & " HUPI.FechaHora, HUPI.IDEstadoInventario, EI.Nombre"
            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoProducto
                strSQL = strSQL & " GROUP BY HUPI.IDCompania, HUPI.NombreCompania, HUPI.IDProducto, HUPI.NombreProducto,"
                strSQL = strSQL & " HUPI.FechaHora, HUPI.IDEstadoInventario, EI.Nombre"
        End Select

        Return strSQL
    End Function

    Private Function _CreaProyeccionSistemaConteoCiclico(ByVal OpcionConsulta As HistUbicacionProductoInvSis_Class.OpcionConsulta) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoUbicacion
                ' Sums system and counted quantities separately and subtracts the totals. For
                ' example, CantidadSis 14 and CantidadCC 12 give Diferencia 2, and a negative
                ' Diferencia means more was counted than the system holds.
                strSQL = "SELECT HUPI.IDBodega, HUPI.NombreBodega, HUPI.IDUbicacion,"
                strSQL = strSQL & " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                strSQL = strSQL & " HUPI.IDCompania, HUPI.NombreCompania, HUPI.IDProducto, HUPI.NombreProducto, HUPI.FechaHora,"
                strSQL = strSQL & " HUPI.IDEstadoInventario, EI.Nombre As NombreEstadoInventario, SUM(CantidadSis) CantidadSis, SUM(CantidadCC) CantidadCC,"
                strSQL = strSQL & " SUM(CantidadSis) - SUM(CantidadCC) Diferencia, "
                strSQL = strSQL & " Max(FechaCaducidadSis) FechaCaducidadSis, Max(FechaCaducidadCC) FechaCaducidadCC"

            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoProducto
                ' As in the system-stock report, the product variant returns NULL location columns
                ' so both variants share one column set.
                strSQL = "SELECT NULL IDBodega, NULL NombreBodega, NULL IDUbicacion,"
                strSQL = strSQL & " NULL IDNave, NULL IDArea, NULL IDSector, NULL IDPasillo, NULL IDLado, NULL PosX, NULL PosY,"
                strSQL = strSQL & " HUPI.IDCompania, HUPI.NombreCompania, HUPI.IDProducto, HUPI.NombreProducto, HUPI.FechaHora,"
                strSQL = strSQL & " HUPI.IDEstadoInventario, EI.Nombre As NombreEstadoInventario, SUM(CantidadSis) CantidadSis, SUM(CantidadCC) CantidadCC,"
                strSQL = strSQL & " SUM(CantidadSis) - SUM(CantidadCC) Diferencia, "
                strSQL = strSQL & " Max(FechaCaducidadSis) FechaCaducidadSis, Max(FechaCaducidadCC) FechaCaducidadCC"
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Builds the system-versus-cycle-count comparison. It reads its rows from a view or a
    ''' table-valued function instead of the base table, then applies the same optional filters as
    ''' the system-stock reports.
    ''' </summary>
    Private Function _CreaDiferenciaSistemaConteoCiclicoAgrupado(ByVal OpcionConsulta As HistUbicacionProductoInvSis_Class.OpcionConsulta) As String
        Dim strSQL As String

        '' Obtiene la proyeccion beses en la consulta
        strSQL = _CreaProyeccionSistemaConteoCiclico(OpcionConsulta)

        '' Obtiene el from 
        '  usa  vHistUbicacionProductoInventario o el fHistUbicacionProductoInventario dependiendo de la fecha

        If Me.FechaInicial = Nothing And Me.FechaFinal = Nothing Then  '' si no hay fechas usa la vista 
            strSQL = strSQL & " FROM vHistUbicacionProductoInventario AS HUPI"
        Else  ''  si se dan las fechas se utiliza la funcion 
            ' When at least one bound is set, both are passed to the function. A bound left unset
            ' is still formatted from the default Date value, and the WHERE clause below repeats
            ' only the bounds that are set.
            strSQL = strSQL & " FROM fHistUbicacionProductoInventario("
            strSQL = strSQL & FormateaFecha(Me.FechaInicial) & "," & FormateaFecha(Me.FechaFinal) & ") AS HUPI"
        End If

        ' No Bodega or Compania join is made here, because their names come from the HUPI source.
        strSQL = strSQL & " INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        strSQL = strSQL & " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"

        '' Obtiene las condiciones de la consulta 
        strSQL = strSQL & " WHERE 1 = 1"
        If Me.IDBodega <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDUbicacion <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDUbicacion = " & Me.IDUbicacion.ToString
        End If
        If Me.IDCompania <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.IDProducto <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        End If
        If Me.IDEstadoInventario <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDEstadoInventario = " & Me.IDEstadoInventario.ToString
        End If
        If Me.FechaInicial <> Nothing Then
            strSQL = strSQL & " AND HUPI.FechaHora >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Me.FechaFinal <> Nothing Then
            strSQL = strSQL & " AND HUPI.FechaHora < " & FormateaFecha(Me.FechaFinal)
        End If
        If Me.IDTipoProducto <> Nothing Then
            strSQL = strSQL & " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If
        If Me.IDDivisionProducto <> Nothing Then
            strSQL = strSQL & " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If
        If Me.IDGrupoProducto <> Nothing Then
            strSQL = strSQL & " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If
        If Me.IDFamiliaProducto <> Nothing Then
            strSQL = strSQL & " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If
        If Me.IDLineaVenta <> Nothing Then
            strSQL = strSQL & " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        ''Obtine el grupo 
        strSQL = strSQL & _CreaAgrupadoSistemaConteoCiclico(OpcionConsulta)
        '' Ordena 
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            'Coloca el orden por default
            strSQL = strSQL & IIf(OpcionConsulta = OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoProducto, " ORDER BY HUPI.IDCompania, HUPI.IDProducto", " ORDER BY HUPI.IDBodega, HUPI.IDUbicacion, HUPI.IDCompania, HUPI.IDProducto")
        Else
            'Ordena por el campo seleccionado
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' Dispatches to the builder for the chosen report. An option outside the enum returns Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As HistUbicacionProductoInvSis_Class.OpcionConsulta, ByVal cadOuter As String) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacionEstadoInventario
                strSQL = _CreaPorUbicacionEstadoInventario()

            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion, OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto
                strSQL = _CreaPorUbicacionEstadoInventarioAgrupado(OpcionConsulta)
            Case OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoUbicacion, OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoProducto
                strSQL = _CreaDiferenciaSistemaConteoCiclicoAgrupado(OpcionConsulta)
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Takes the option as an Integer and hands it to _CreaCondicion, which accepts the enum,
    ''' relying on implicit conversion between the two.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim dts As DataSet
        Dim strSQL As String
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()

        strSQL = _CreaCondicion(OpcionConsulta, cadOuter)

        If _EsTransaccion = True Then
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis", Comando)
        Else
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis")
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr

        _Selecciona = dts
    End Function
    ''' <summary>
    ''' Fetches the one row whose five-part key matches the current properties, joined to its lookup
    ''' names and location details. SeleccionaProceso reads its columns by name.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim dts As DataSet
        Dim strSQL As String
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        strSQL = "SELECT  HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        strSQL = strSQL & " P.Nombre AS NombreProducto, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HUPI.IDEstadoInventario, "
        strSQL = strSQL & " EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        strSQL = strSQL & " FROM HistUbicacionProductoInvSis AS HUPI INNER JOIN"
        strSQL = strSQL & " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        strSQL = strSQL & " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"

        strSQL = strSQL & " WHERE HUPI.IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND HUPI.IDUbicacion = " & Me.IDUbicacion.ToString
        strSQL = strSQL & " AND HUPI.IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND HUPI.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        strSQL = strSQL & " AND HUPI.FechaHora = " & FormateaFechaHora(Me.FechaHora)

        If _EsTransaccion = True Then
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis", Comando)
        Else
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis")
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr

        _SeleccionaLlave = dts
    End Function

    ''' <summary>
    ''' Returns the same column list as _SeleccionaLlave, for every row of one warehouse and
    ''' company, with the same default ordering as Selecciona.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim dts As DataSet
        Dim strSQL As String
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        strSQL = "SELECT HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        strSQL = strSQL & " P.Nombre AS NombreProducto, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HUPI.IDEstadoInventario, "
        strSQL = strSQL & " EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        strSQL = strSQL & " FROM HistUbicacionProductoInvSis AS HUPI INNER JOIN"
        strSQL = strSQL & " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        strSQL = strSQL & " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"

        strSQL = strSQL & " WHERE HUPI.IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND HUPI.IDCompania = " & Me.IDCompania.ToString

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            'Coloca el orden por default
            strSQL = strSQL & " ORDER BY HUPI.IDBodega,HUPI.IDUbicacion,HUPI.IDCompania,HUPI.IDProducto,HUPI.FechaHora"
        Else
            'Ordena por el campo seleccionado
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis", Comando)
        Else
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis")
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr

        _SeleccionaBusca = dts
    End Function

    ''' <summary>
    ''' Loads the keyed row into this instance: key and value properties through their setters, so
    ''' Cantidad gets rounded, and lookup values straight into the read-only fields. If the query
    ''' itself fails, nothing is loaded and the helper's error stays in _Err.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        Dim dt As DataTable

        ds = _SeleccionaLlave()
        If _Err = False Then
            dt = ds.Tables(0)
            ' Only the first row is read, which assumes the key picks out at most one row.
            If dt.Rows.Count > 0 Then
                Me.IDBodega = dt.Rows(0)("IDBodega")
                ' Names, the key columns, state and quantity are read without a null check, so
                ' they are expected to be non-null.
                _NombreBodega = dt.Rows(0)("NombreBodega")
                ' A DBNull column becomes the type's default. For example, a NULL PosX is stored
                ' as 0 and a NULL FechaCaducidad as the default Date.
                Me.IDUbicacion = IIf(dt.Rows(0).IsNull("IDUbicacion"), Nothing, dt.Rows(0)("IDUbicacion"))
                Me.IDCompania = dt.Rows(0)("IDCompania")
                _NombreCompania = dt.Rows(0)("NombreCompania")
                Me.IDProducto = dt.Rows(0)("IDProducto")
                _NombreProducto = dt.Rows(0)("NombreProducto")
                Me.FechaHora = dt.Rows(0)("FechaHora")
                _IDNave = IIf(dt.Rows(0).IsNull("IDNave"), Nothing, dt.Rows(0)("IDNave"))
                _IDArea = IIf(dt.Rows(0).IsNull("IDArea"), Nothing, dt.Rows(0)("IDArea"))
                _IDSector = IIf(dt.Rows(0).IsNull("IDSector"), Nothing, dt.Rows(0)("IDSector"))
                _IDPasillo = IIf(dt.Rows(0).IsNull("IDPasillo"), Nothing, dt.Rows(0)("IDPasillo"))
                _IDLado = IIf(dt.Rows(0).IsNull("IDLado"), Nothing, dt.Rows(0)("IDLado"))
                _PosX = IIf(dt.Rows(0).IsNull("PosX"), Nothing, dt.Rows(0)("PosX"))
                _PosY = IIf(dt.Rows(0).IsNull("PosY"), Nothing, dt.Rows(0)("PosY"))
                _Capacidad = IIf(dt.Rows(0).IsNull("Capacidad"), Nothing, dt.Rows(0)("Capacidad"))
                Me.IDEstadoInventario = dt.Rows(0)("IDEstadoInventario")
                _NombreEstadoInventario = dt.Rows(0)("NombreEstadoInventario")
                Me.Cantidad = dt.Rows(0)("Cantidad")
                Me.FechaCaducidad = IIf(dt.Rows(0).IsNull("FechaCaducidad"), Nothing, dt.Rows(0)("FechaCaducidad"))
            Else
                ' An empty result counts as an error, and the message ends with the five key
                ' values that were searched.
                _Err = True
                _ErrorStr = "Falta información en la entidad HistUbicacionProductoInvSis "
                _ErrorStr &= " para el IDBodega,IDUbicacion,IDCompania,IDProducto,FechaHora "
                _ErrorStr &= Me.IDBodega.ToString & "," & Me.IDUbicacion.ToString & ","
                _ErrorStr &= Me.IDCompania.ToString & "," & Me.IDProducto & "," & Me.FechaHora
            End If
        End If

        ' The DataSet and its table are disposed on every path, so a caller must use the loaded
        ' properties and not keep references into the result.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Filtered listing in which each of warehouse, company, location, product and state applies
    ''' only when it is nonzero or non-empty. With none set it returns every history row.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim dts As DataSet
        Dim strSQL As String
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        strSQL = "SELECT HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        strSQL = strSQL & " P.Nombre AS NombreProducto, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HUPI.IDEstadoInventario, "
        strSQL = strSQL & " EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        strSQL = strSQL & " FROM HistUbicacionProductoInvSis AS HUPI INNER JOIN"
        strSQL = strSQL & " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        strSQL = strSQL & " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"
        strSQL = strSQL & " WHERE 1 = 1"

        If Me.IDBodega <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.IDUbicacion <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDUbicacion = " & Me.IDUbicacion.ToString
        End If
        If Me.IDProducto <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        End If
        If Me.IDEstadoInventario <> Nothing Then
            strSQL = strSQL & " AND HUPI.IDEstadoInventario = " & Me.IDEstadoInventario.ToString
        End If
        ' This default order leaves out FechaHora, so rows for the same location and product can
        ' come back in any timestamp order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            'Coloca el orden por default
            strSQL = strSQL & " ORDER BY HUPI.IDBodega,HUPI.IDUbicacion,HUPI.IDCompania,HUPI.IDProducto"
        Else
            'Ordena por el campo seleccionado
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis", Comando)
        Else
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis")
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr

        _SeleccionaBuscaGeneral = dts
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strSQL As String

        Return strSQL
    End Function

    ''' <summary>
    ''' Clears the key, state, quantity, expiry and error state. Lots, lookup fields, report filters
    ''' and the transaction command keep their values, so reset those separately before reusing the
    ''' object for another report.
    ''' </summary>
    Private Sub _Reinicia()
        Me.IDBodega = Nothing
        Me.IDUbicacion = Nothing
        Me.IDCompania = Nothing
        Me.IDProducto = Nothing
        Me.FechaHora = Nothing
        Me.IDEstadoInventario = Nothing
        ' Goes through the setter, so Nothing becomes 0 after rounding.
        Me.Cantidad = Nothing
        Me.FechaCaducidad = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub

    ''' <summary>
    ''' Selects which WHERE clause _CreaCuentaCondicion builds for the row count.
    ''' </summary>
    Public Enum OpcionCuenta
        PorLlave
        PorUbicacion
        PorUbicacionEstadoInventario
    End Enum

    ''' <summary>
    ''' Counts rows with the full five-part key. A result of 0 or 1 tells a caller whether Agrega or
    ''' Modifica fits.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL = strSQL & " FROM HistUbicacionProductoInvSis"
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        strSQL = strSQL & " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)

        Return strSQL
    End Function

    ''' <summary>
    ''' Counts every history row at one location, whatever the company, product or timestamp.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacion() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL = strSQL & " FROM HistUbicacionProductoInvSis"
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString

        Return strSQL
    End Function

    ''' <summary>
    ''' Counts the rows at one location that are in the current inventory state.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacionEstadoInventario() As String
        Dim strSQL As String
        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL = strSQL & " FROM HistUbicacionProductoInvSis"
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        strSQL = strSQL & " AND IDEstadoInventario = " & Me.IDEstadoInventario.ToString

        Return strSQL
    End Function

    ''' <summary>
    ''' An option outside the enum leaves strSQL as Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As HistUbicacionProductoInvSis_Class.OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String

        Select Case OpcionCuenta
            Case OpcionCuenta.PorLlave
                strSQL = _CreaCadenaCuentaPorLlave()

            Case OpcionCuenta.PorUbicacion
                strSQL = _CreaCadenaCuentaPorUbicacion()

            Case OpcionCuenta.PorUbicacionEstadoInventario
                strSQL = _CreaCadenaCuentaPorUbicacionEstadoInventario()
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Runs the chosen COUNT query and returns the count, widened from Integer to Double. It
    ''' returns 0 when there is no row, when the value is NULL, or when the query fails.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As HistUbicacionProductoInvSis_Class.OpcionCuenta) As Double
        Dim strSQL As String
        Dim dts As DataSet
        Dim dt As DataTable
        Dim nRegistros As Integer = Nothing
        Dim dbTipoSql As Object
        dbTipoSql = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()

        ' strSQL starts as Nothing, so appending to it just yields the built query text.
        strSQL &= _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion = True Then
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis", Comando)
        Else
            dts = dbTipoSql.SeleccionaDB(strSQL, "HistUbicacionProductoInvSis")
        End If

        ' On success _Err and _ErrorStr are left as they were, unlike the other workers, which
        ' always overwrite them.
        If Not dbTipoSql.err Then
            ' The query returns a single row with the nRegistros column.
            dt = dts.Tables(0)
            If dt.Rows.Count > 0 Then
                nRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0)("nRegistros"))
            End If
        Else
            _Err = dbTipoSql.Err
            _ErrorStr = dbTipoSql.ErrorStr
        End If

        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        ' Returns 0 when the count could not be read.
        Return nRegistros
    End Function

    ''' <summary>
    ''' Snapshots every current row for one warehouse and location from
    ''' UbicacionProductoInventarioSis into the history table. All copied rows share one FechaHora,
    ''' taken from this machine's clock at the moment the SQL text is built.
    ''' </summary>
    Private Sub _CopiaAHistorico()
        Dim strSQL As String
        Dim dbTipoSql As Object

        dbTipoSql = TipoDB("strConnSQL")
        strSQL = "INSERT INTO HistUbicacionProductoInvSis(IDBodega, IDUbicacion,"
        ' This column list includes CajaXConjunto and UnidadXCaja, which this class has no
        ' properties for. The SELECT below lists the same columns in the same order, so the two
        ' lists must change together.
        strSQL = strSQL & " IDCompania, IDProducto, FechaHora, IDEstadoInventario,Cantidad, FechaCaducidad, CajaXConjunto, UnidadXCaja, LoteFabricante, LoteProveedor)"
        ' The timestamp is embedded as a literal, so calling this twice within the precision
        ' FormateaFechaHora writes gives both snapshots the same FechaHora.
        strSQL = strSQL & " SELECT IDBodega,IDUbicacion,IDCompania,IDProducto," & FormateaFechaHora(Date.Now) & ","
        strSQL = strSQL & " IDEstadoInventario,Cantidad, FechaCaducidad, CajaXConjunto, UnidadXCaja, LoteFabricante, LoteProveedor"
        strSQL = strSQL & " FROM UbicacionProductoInventarioSis "
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString

        If _EsTransaccion = True Then
            dbTipoSql.EjecutaDB(strSQL, Comando)
        Else
            dbTipoSql.EjecutaDB(strSQL)
        End If

        _Err = dbTipoSql.Err
        _ErrorStr = dbTipoSql.ErrorStr
    End Sub

    ''' <summary>
    ''' The public members below only forward to the private workers, so callers see errors through
    ''' _Err and _ErrorStr rather than through exceptions raised here.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub EliminaXUbicacion()
        _EliminaXUbicacion()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub Modifica(ByVal TipoMod As HistUbicacionProductoInvSis_Class.TipoModificacion)
        _Modifica(TipoMod)
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As HistUbicacionProductoInvSis_Class.OpcionConsulta) As DataSet
        ' The enum is passed on as its Integer value, and _Selecciona(Integer) converts it back
        ' for _CreaCondicion.
        Return _Selecciona(CType(OpcionConsulta, Integer))
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        ' Sub with no return value; read the loaded properties or the error fields afterwards.
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDConjunto", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As HistUbicacionProductoInvSis_Class.OpcionCuenta) As Double
        ' Returns the count from _CuentaPorCondicion, or 0 when it could not be read.
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    Public Sub CopiaAHistorico()
        ' Should run before the current stock rows at the location are changed, so the history
        ' keeps their earlier state.
        _CopiaAHistorico()
    End Sub

End Class
