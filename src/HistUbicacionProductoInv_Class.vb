' Stores and reads rows of the HistUbicacionProductoInv table by building SQL text from the
' instance's properties and running it through the late-bound object returned by
' TipoDB("strConnSQL"). Callers set the key or filter properties first, then call a public method,
' which only delegates to its private twin. Each private method builds its statement, runs it, and
' copies the data layer's Err and ErrorStr into the inherited _Err and _ErrorStr, which callers
' must check afterwards because nothing is thrown. Assigning Comando makes every later statement
' of the instance run on that command, so several calls can share one transaction. The select
' builders differ in which properties act as filters and in whether quantities come back as detail
' rows or summed per location or per product, while the two copy methods snapshot
' UbicacionProductoInventario rows into this table.
Imports System.Data
Imports System.Text.RegularExpressions
Public Class HistUbicacionProductoInv_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object passed to the data layer as an extra argument, so statements run inside the
    ''' caller's transaction. It is typed Object and used late-bound, so its members are checked
    ''' only at run time.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Only the Comando setter changes this flag. No code here sets it back to False, and that
    ''' includes Reinicia, so once a command is assigned every later call on this instance uses it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' IDBodega and IDUbicacion together pick the location. Every statement filters on them, except
    ''' the optional-filter queries, where zero means no filter.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDCompania As Long
    Private _IDProducto As String
    ''' <summary>
    ''' This is the last part of the five-column key: IDBodega, IDUbicacion, IDCompania, IDProducto
    ''' and FechaHora. The single-row update, delete, select and count statements match on it
    ''' exactly, so it must hold the value stored in the row.
    ''' </summary>
    Private _FechaHora As DateTime
    Private _IDEstadoInventario As Integer
    Private _Cantidad As Double
    ''' <summary>
    ''' The DateTime default stands for "no date". The statements write it as SQL Null, and
    ''' SeleccionaProceso turns a Null column back into that default.
    ''' </summary>
    Private _FechaCaducidad As DateTime
    Private _LoteProveedor As String
    Private _LoteFabricante As String
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreEstadoInventario As String
    ''' <summary>
    ''' Kept as a Double read from the Ubicacion row and narrowed only when read through Capacidad.
    ''' </summary>
    Private _Capacidad As Double
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer
    Private _IDTipoProducto As Integer
    Private _IDDivisionProducto As Integer
    Private _IDGrupoProducto As Integer
    Private _IDFamiliaProducto As Integer
    Private _IDLineaVenta As Integer
    ''' <summary>
    ''' FechaInicial and FechaFinal filter only the grouped queries. Leaving either at its default
    ''' drops that bound.
    ''' </summary>
    Private _FechaInicial As DateTime
    Private _FechaFinal As DateTime
    ''' <summary>
    ''' Only CopiaAHistoricoInicializacion writes this value into rows. The grouped queries return
    ''' IDUsuario from the table, not from this field.
    ''' </summary>
    Private _IDUsuario As String

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment, including Nothing, turns on transactional execution for every later
            ' statement of this instance.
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

    Public Property FechaHora() As DateTime
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As DateTime)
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

    ''' <summary>
    ''' Cantidad is rounded to nDECIMALES places with Math.Round both when it is written and when it
    ''' is read. Math.Round sends exact halves to the even digit by default, so at zero places 2.5
    ''' gives 2 and 3.5 gives 4. Every statement and the Ajusta increment use this rounded value.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property FechaCaducidad() As DateTime
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As DateTime)
            _FechaCaducidad = Value
        End Set
    End Property

    ''' <summary>
    ''' This and the other read-only properties below are filled only by SeleccionaProceso, from the
    ''' joined Bodega, Compania, Producto, Ubicacion and EstadoInventario rows.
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

    Public ReadOnly Property NombreEstadoInventario() As String
        Get
            Return _NombreEstadoInventario
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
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
            ' CInt also rounds exact halves to even, so a stored 12.5 reads as 12 and 13.5 reads
            ' as 14.
            Return CInt(_Capacidad)
        End Get
    End Property

    ''' <summary>
    ''' This and the next four classification ids filter on the joined Producto row in the grouped
    ''' queries only. Zero leaves the filter out.
    ''' </summary>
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

    Public Property FechaInicial() As DateTime
        Get
            Return _FechaInicial
        End Get
        Set(ByVal Value As DateTime)
            _FechaInicial = Value
        End Set
    End Property

    Public Property FechaFinal() As DateTime
        Get
            Return _FechaFinal
        End Get
        Set(ByVal Value As DateTime)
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

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Private Enum TipoBusqueda
        IDBodega = 0
        IDCompania = 1
    End Enum

    ''' <summary>
    ''' Chooses the statement run by Selecciona(OpcionConsulta): detail rows for one location and
    ''' state, or quantities summed per location or per product.
    ''' </summary>
    Public Enum OpcionConsulta
        PorUbicacionEstadoInventario = 0
        PorUbicacionEstadoInventarioAgrupadoUbicacion = 1
        PorUbicacionEstadoInventarioAgrupadoProducto = 2
    End Enum

    ''' <summary>
    ''' Chooses the WHERE scope for CuentaPorCondicion: the full five-column key, a whole location,
    ''' or a location limited to one inventory state.
    ''' </summary>
    Public Enum OpcionCuenta
        PorLlave = 0
        PorUbicacion = 1
        PorUbicacionEstadoInventario = 2
    End Enum

    ''' <summary>
    ''' Of these values, only ConteoSinAplicar is referenced in this class.
    ''' CopiaAHistoricoInicializacion stamps it on the rows it copies.
    ''' </summary>
    Private Enum EstadoInventario
        ListaParaPrimerConteo = 1
        ListaParaSegundoConteo = 2
        InventariadaListaParaAjuste = 10
        EnProcesoDeAjuste = 11
        AjusteInventarioTerminado = 12
        ConteoSinAplicar = 13
    End Enum

    ''' <summary>
    ''' Ajusta adds Cantidad to one keyed row's quantity. EstadoInvPorUbicacion sets the state of
    ''' every row at the location. EstadoInvPorLlave sets the state of one keyed row.
    ''' </summary>
    Public Enum TipoModificacion
        Ajusta = 0
        EstadoInvPorUbicacion = 1
        EstadoInvPorLlave = 2
    End Enum

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal; for example AB'C
    ''' becomes AB''C.
    ''' </summary>
    Private Function _EscapaTexto(ByVal Texto As String) As String
        Return Replace(Texto, "'", "''")
    End Function

    Private Function _CreaOrden(ByVal OrdenPredeterminado As String) As String
        ' Or evaluates both sides. When either the sort column or the direction is unset, the
        ' caller's default column list is used as is.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Return " ORDER BY " & OrdenPredeterminado
        End If
        Dim sCampo As String = CStr(Me.CampoOrdena)
        Dim sTipo As String = CStr(Me.TipoOrdena).Trim()
        ' Any CampoOrdena or TipoOrdena that fails these patterns falls back to the default order
        ' with no error set. CampoOrdena may be a comma list of names made of letters, digits,
        ' underscores, dots and brackets, each with an optional ASC or DESC. TipoOrdena must be
        ' exactly ASC or DESC. TipoOrdena is appended once, so it applies only to the last column,
        ' and it is left out when that column already carries ASC or DESC.
        ' For example, "HUPI.IDProducto DESC, B.Nombre" with "ASC" gives " ORDER BY
        ' HUPI.IDProducto DESC, B.Nombre ASC".
        If Not Regex.IsMatch(sCampo, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) _
            OrElse Not Regex.IsMatch(sTipo, "^(ASC|DESC)$", RegexOptions.IgnoreCase) Then
            Return " ORDER BY " & OrdenPredeterminado
        End If
        ' For example, "B.Nombre DESC" with TipoOrdena "ASC" yields " ORDER BY B.Nombre DESC".
        If Regex.IsMatch(sCampo, "\s(ASC|DESC)\s*$", RegexOptions.IgnoreCase) Then
            Return " ORDER BY " & sCampo
        End If
        Return " ORDER BY " & sCampo & " " & sTipo
    End Function

    Private Sub _Agrega()
        ' TipoDB returns the data-access object untyped, so EjecutaDB, SeleccionaDB, Err and
        ' ErrorStr are resolved at run time.
        Dim oData As Object = TipoDB("strConnSQL")

        ' Values are embedded as literals. Numbers go in through ToString, IDProducto and the lots
        ' are escaped and quoted, and dates go through FormateaFechaHora or FormateaFecha.
        ' IDUsuario is not among the inserted columns.
        Dim sSQL As String = "INSERT INTO HistUbicacionProductoInv(IDBodega, IDUbicacion,"
        sSQL &= " IDCompania, IDProducto, FechaHora, IDEstadoInventario, Cantidad, FechaCaducidad, LoteProveedor, LoteFabricante)"
        sSQL &= " VALUES("
        sSQL &= Me.IDBodega.ToString & ","
        sSQL &= Me.IDUbicacion.ToString & ","
        sSQL &= Me.IDCompania.ToString & ",'"
        sSQL &= _EscapaTexto(Me.IDProducto) & "',"
        sSQL &= FormateaFechaHora(Me.FechaHora) & ","
        sSQL &= Me.IDEstadoInventario.ToString & ","
        sSQL &= Me.Cantidad.ToString & ","
        ' IIf evaluates both branches, so FormateaFecha also runs on the default date, but only
        ' the chosen result is used. An unset expiry date or lot is written as Null.
        sSQL &= IIf(Me.FechaCaducidad = Nothing, "Null", FormateaFecha(Me.FechaCaducidad)) & ", "
        sSQL &= IIf(Me.LoteProveedor = Nothing, "Null", "'" & _EscapaTexto(Me.LoteProveedor) & "'") & ", "
        sSQL &= IIf(Me.LoteFabricante = Nothing, "Null", "'" & _EscapaTexto(Me.LoteFabricante) & "'") & " "
        sSQL &= ")"

        ' With a command set, the statement joins the caller's transaction. Otherwise the data
        ' layer runs it by itself.
        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, Me.Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        ' Errors are reported by copying the data layer's flag and text into the inherited fields,
        ' replacing whatever an earlier call left there.
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim oData As Object = TipoDB("strConnSQL")

        ' Removes only rows that match all five key values. FechaHora must format to the stored
        ' value for a row to match.
        Dim sSQL As String = "DELETE FROM HistUbicacionProductoInv"
        sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND IDUbicacion = " & Me.IDUbicacion.ToString
        sSQL &= " AND IDCompania = " & Me.IDCompania.ToString
        sSQL &= " AND IDProducto = '" & _EscapaTexto(Me.IDProducto) & "'"
        sSQL &= " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)

        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, Me.Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub

    Private Sub _EliminaXUbicacion()
        Dim oData As Object = TipoDB("strConnSQL")

        ' Removes every history row of the location, whatever its company, product, date or state.
        Dim sSQL As String = "DELETE FROM HistUbicacionProductoInv"
        sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND IDUbicacion = " & Me.IDUbicacion.ToString

        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, Me.Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim oData As Object = TipoDB("strConnSQL")

        ' Overwrites the state, quantity and expiry of one keyed row. The lots and the key columns
        ' stay as they are.
        Dim sSQL As String = "UPDATE HistUbicacionProductoInv"
        sSQL &= " SET IDEstadoInventario = " & Me.IDEstadoInventario.ToString & ","
        sSQL &= " Cantidad = " & Me.Cantidad.ToString & ","
        sSQL &= " FechaCaducidad = " & IIf(Me.FechaCaducidad = Nothing, "Null", FormateaFecha(Me.FechaCaducidad))
        sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND IDUbicacion = " & Me.IDUbicacion.ToString
        sSQL &= " AND IDCompania = " & Me.IDCompania.ToString
        sSQL &= " AND IDProducto = '" & _EscapaTexto(Me.IDProducto) & "'"
        sSQL &= " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)

        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, Me.Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub

    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModificacion) As String
        Dim sSQL As String

        ' Every branch starts from this UPDATE ... SET prefix and appends its own SET list and
        ' WHERE clause.
        sSQL = "UPDATE HistUbicacionProductoInv SET "
        Select Case TipoMod
            Case TipoModificacion.Ajusta
                ' Adds to the stored quantity instead of replacing it: with 10 stored and Cantidad
                ' set to -3, the row ends at 7. The expiry date is overwritten, and becomes Null
                ' when unset.
                sSQL &= " Cantidad = Cantidad + " & Me.Cantidad.ToString & ","
                sSQL = sSQL & " FechaCaducidad = " & IIf(Me.FechaCaducidad = Nothing, "Null", FormateaFecha(Me.FechaCaducidad))
                sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
                sSQL &= " AND IDUbicacion = " & Me.IDUbicacion.ToString
                sSQL &= " AND IDCompania = " & Me.IDCompania.ToString
                sSQL &= " AND IDProducto = '" & _EscapaTexto(Me.IDProducto) & "'"
                sSQL &= " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)
            Case TipoModificacion.EstadoInvPorUbicacion
                ' Sets the state on all rows of the location, across every company, product and
                ' date.
                sSQL &= " IDEstadoInventario = " & Me.IDEstadoInventario.ToString
                sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
                sSQL &= " AND IDUbicacion = " & Me.IDUbicacion.ToString
            Case TipoModificacion.EstadoInvPorLlave
                ' Same SET as above, but restricted to the single row matching the full key.
                sSQL &= " IDEstadoInventario = " & Me.IDEstadoInventario.ToString
                sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
                sSQL &= " AND IDUbicacion = " & Me.IDUbicacion.ToString
                sSQL &= " AND IDCompania = " & Me.IDCompania.ToString
                sSQL &= " AND IDProducto = '" & _EscapaTexto(Me.IDProducto) & "'"
                sSQL &= " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)
        End Select
        Return sSQL
    End Function

    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim oData As Object = TipoDB("strConnSQL")

        ' Builds the statement for the chosen kind first, then runs it and reports errors the same
        ' way as the other writers.
        Dim sSQL As String = _CreaCadenaModificacion(TipoMod)
        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, Me.Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim oDataSet As DataSet

        ' Lists every row of one warehouse and company, with names and location details. The INNER
        ' JOINs drop rows whose related Compania, Producto, Bodega, Ubicacion or EstadoInventario
        ' row is absent.
        Dim sSQL As String = "SELECT  HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        sSQL &= " P.Nombre AS NombreProducto, HUPI.FechaHora, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, "
        sSQL &= " HUPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        sSQL &= " FROM HistUbicacionProductoInv AS HUPI INNER JOIN"
        sSQL &= " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"
        sSQL &= " WHERE HUPI.IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND HUPI.IDCompania = " & Me.IDCompania.ToString

        ' The default order follows the key, so the rows of one location and product come out in
        ' time order.
        sSQL &= _CreaOrden("HUPI.IDBodega,HUPI.IDUbicacion,HUPI.IDCompania,HUPI.IDProducto,HUPI.FechaHora")

        If _EsTransaccion Then
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv", Me.Comando)
        Else
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv")
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        Return oDataSet

    End Function

    '--------- Seleccion de datos
    Private Function _CreaPorUbicacionEstadoInventario() As String
        Dim sSQL As String

        ' Detail rows for one location and state. There is no Ubicacion join here, so no location
        ' columns are returned, and rows do not need a matching Ubicacion row.
        sSQL = "SELECT HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        sSQL &= " P.Nombre AS NombreProducto, HUPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        sSQL &= " FROM HistUbicacionProductoInv AS HUPI INNER JOIN"
        sSQL &= " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"
        sSQL &= " WHERE HUPI.IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND HUPI.IDUbicacion = " & Me.IDUbicacion.ToString
        ' All three filters are always applied, so an unset id becomes an equality on zero rather
        ' than a missing filter.
        sSQL &= " AND HUPI.IDEstadoInventario = " & Me.IDEstadoInventario.ToString
        sSQL &= _CreaOrden("HUPI.IDCompania, HUPI.IDProducto, HUPI.FechaHora")
        Return sSQL
    End Function

    Private Function _CreaAgrupadoEstadoInventario(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim sSQL As String

        ' Returns the GROUP BY clause for the two grouped options. It must list exactly the
        ' non-aggregated columns that _CreaProyeccionEstadoInventario selects for the same option.
        ' Any other option returns Nothing, which adds no text when appended.
        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion
                sSQL &= " GROUP BY HUPI.IDBodega, B.Nombre, HUPI.IDUbicacion, "
                sSQL &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                sSQL &= " HUPI.IDCompania, C.Nombre, HUPI.IDProducto, P.Nombre, HUPI.FechaHora,"
                sSQL &= " HUPI.IDEstadoInventario, EI.Nombre"
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto
                ' Grouping by product leaves out warehouse and location, so rows of one product,
                ' FechaHora and state at different locations add up. For example, 5 units at each
                ' of two locations give CantidadCC 10.
                sSQL &= " GROUP BY HUPI.IDCompania, C.Nombre, HUPI.IDProducto, P.Nombre, HUPI.FechaHora,"
                sSQL &= " HUPI.IDEstadoInventario, EI.Nombre"
        End Select
        Return sSQL
    End Function

    Private Function _CreaProyeccionEstadoInventario(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim sSQL As String
        ' Selects the columns for the grouped queries. Both options return the same column names
        ' in the same order.
        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion
                sSQL = "SELECT HUPI.IDBodega, B.Nombre NombreBodega, HUPI.IDUbicacion,"
                sSQL &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                sSQL &= " HUPI.IDCompania, C.Nombre NombreCompania,"
                sSQL &= " HUPI.IDProducto, P.Nombre NombreProducto, HUPI.FechaHora,"
                sSQL &= " HUPI.IDEstadoInventario, EI.Nombre As NombreEstadoInventario,"
                ' CantidadSis and Diferencia are constant zeros. FechaCaducidadCC and IDUsuario
                ' take the largest value within each group.
                sSQL &= " 0 CantidadSis, SUM(Cantidad) AS CantidadCC, 0 Diferencia, Max(HUPI.FechaCaducidad) FechaCaducidadCC, Max(HUPI.IDUsuario) IDUsuario"

            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto
                ' These NULL placeholders keep the columns equal to those of the per-location
                ' option, so code reading the DataSet can handle either option.
                sSQL = "SELECT NULL IDBodega, NULL NombreBodega, NULL IDUbicacion,"
                sSQL &= " NULL IDNave, NULL IDArea, NULL IDSector, NULL IDPasillo, NULL IDLado, NULL PosX, NULL PosY,"
                sSQL &= " HUPI.IDCompania, C.Nombre NombreCompania,"
                sSQL &= " HUPI.IDProducto, P.Nombre NombreProducto, HUPI.FechaHora,"
                sSQL &= " HUPI.IDEstadoInventario, EI.Nombre As NombreEstadoInventario,"
                sSQL &= " 0 CantidadSis, SUM(Cantidad) AS CantidadCC, 0 Diferencia, Max(HUPI.FechaCaducidad) FechaCaducidadCC, Max(HUPI.IDUsuario) IDUsuario"

        End Select
        Return sSQL
    End Function

    Private Function _CreaPorUbicacionEstadoInventarioAgrupado(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim sSQL As String
        ' The projection, joins, optional filters, GROUP BY and ORDER BY are joined in that order.
        ' The Ubicacion join is inner, so only rows whose location exists are summed.
        sSQL = _CreaProyeccionEstadoInventario(OpcionConsulta)

        sSQL &= " FROM HistUbicacionProductoInv AS HUPI INNER JOIN"
        sSQL &= " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"
        ' 1 = 1 lets each optional filter below start with AND whether or not an earlier one was
        ' added. A zero id, an unset IDProducto or a default date means that filter is left out.
        sSQL &= " WHERE 1 = 1"
        If Not Me.IDBodega = 0 Then
            sSQL &= " AND HUPI.IDBodega = " & Me.IDBodega.ToString
        End If
        If Not Me.IDUbicacion = 0 Then
            sSQL &= " AND HUPI.IDUbicacion = " & Me.IDUbicacion.ToString
        End If
        If Not Me.IDCompania = 0 Then
            sSQL &= " AND HUPI.IDCompania = " & Me.IDCompania.ToString
        End If
        If Not Me.IDProducto = Nothing Then
            sSQL &= " AND HUPI.IDProducto = '" & _EscapaTexto(Me.IDProducto) & "'"
        End If
        If Not Me.IDEstadoInventario = 0 Then
            sSQL &= " AND HUPI.IDEstadoInventario = " & Me.IDEstadoInventario.ToString
        End If
        If Not Me.FechaInicial = Nothing Then
            ' The lower bound is inclusive and the upper bound exclusive, so two ranges that share
            ' a boundary never count the same row twice.
            sSQL &= " AND HUPI.FechaHora >= " & FormateaFecha(Me.FechaInicial)
        End If
        If Not Me.FechaFinal = Nothing Then
            sSQL &= " AND HUPI.FechaHora < " & FormateaFecha(Me.FechaFinal)
        End If
        If Not Me.IDTipoProducto = 0 Then
            sSQL &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If
        If Not Me.IDDivisionProducto = 0 Then
            sSQL &= " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If
        If Not Me.IDGrupoProducto = 0 Then
            sSQL &= " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If
        If Not Me.IDFamiliaProducto = 0 Then
            sSQL &= " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If
        If Not Me.IDLineaVenta = 0 Then
            sSQL &= " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        sSQL &= _CreaAgrupadoEstadoInventario(OpcionConsulta)

        ' Per-product results carry no warehouse or location values, so they are ordered by
        ' company and product only.
        If OpcionConsulta = OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto Then
            sSQL &= _CreaOrden("HUPI.IDCompania, HUPI.IDProducto")
        Else
            sSQL &= _CreaOrden("HUPI.IDBodega, HUPI.IDUbicacion, HUPI.IDCompania, HUPI.IDProducto")
        End If

        Return sSQL
    End Function

    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim sSQL As String
        ' Dispatches on the option to the detail builder or the grouped builder. A value outside
        ' the enum leaves the statement as Nothing.
        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacionEstadoInventario
                sSQL = _CreaPorUbicacionEstadoInventario()
            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto,
                OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion
                sSQL = _CreaPorUbicacionEstadoInventarioAgrupado(OpcionConsulta)
        End Select

        Return sSQL

    End Function

    ''' <summary>
    ''' Takes the option as an Integer. The public Selecciona(OpcionConsulta) passes its enum
    ''' argument, which widens to Integer and reaches this overload rather than the parameterless
    ''' one.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim oDataSet As DataSet

        Dim sSQL As String

        Dim strOuter = CadenaOuter()
        sSQL = _CreaCondicion(OpcionConsulta, strOuter)

        If _EsTransaccion Then
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv", Me.Comando)
        Else
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv")
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        Return oDataSet
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim oDataSet As DataSet

        Dim sSQL As String

        ' Reads the row matching the full key, with names and location details. SeleccionaProceso
        ' relies on this lookup.
        sSQL = "SELECT  HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        sSQL &= " P.Nombre AS NombreProducto, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HUPI.IDEstadoInventario, "
        sSQL &= " EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        sSQL &= " FROM HistUbicacionProductoInv AS HUPI INNER JOIN"
        sSQL &= " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"
        sSQL &= " WHERE HUPI.IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND HUPI.IDUbicacion = " & Me.IDUbicacion.ToString
        sSQL &= " AND HUPI.IDCompania = " & Me.IDCompania.ToString
        sSQL &= " AND HUPI.IDProducto = '" & _EscapaTexto(Me.IDProducto) & "'"
        sSQL &= " AND HUPI.FechaHora = " & FormateaFechaHora(Me.FechaHora)

        If _EsTransaccion Then
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv", Me.Comando)
        Else
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv")
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        Return oDataSet
    End Function

    '--------- Búsqueda
    Private Function _SeleccionaBusca() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim oDataSet As DataSet

        Dim sSQL As String

        ' Returns the same rows, columns and default order as the parameterless Selecciona:
        ' everything for one warehouse and company.
        sSQL = "SELECT HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        sSQL &= " P.Nombre AS NombreProducto, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HUPI.IDEstadoInventario, "
        sSQL &= " EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        sSQL &= " FROM HistUbicacionProductoInv AS HUPI INNER JOIN"
        sSQL &= " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"
        sSQL &= " WHERE HUPI.IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND HUPI.IDCompania = " & Me.IDCompania.ToString

        sSQL &= _CreaOrden("HUPI.IDBodega,HUPI.IDUbicacion,HUPI.IDCompania,HUPI.IDProducto,HUPI.FechaHora")

        If _EsTransaccion Then
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv", Me.Comando)
        Else
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv")
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        Return oDataSet

    End Function

    Private Sub _SeleccionaProceso()
        ' Runs the key lookup. On success, it copies the first row into the properties, setting
        ' writable values through their setters and read-only values straight into their fields.
        Dim oDataSet As DataSet = Me._SeleccionaLlave()
        Dim oDataTable As DataTable
        If Not _Err Then
            oDataTable = oDataSet.Tables(0)
            If oDataTable.Rows.Count > 0 Then
                Me.IDBodega = oDataTable.Rows(0).Item("IDBodega")
                _NombreBodega = oDataTable.Rows(0).Item("NombreBodega")
                ' A Null column becomes Nothing, which converts to 0 for the numeric members and
                ' to Nothing for IDPasillo.
                Me.IDUbicacion = IIf(oDataTable.Rows(0).IsNull("IDUbicacion"), Nothing, oDataTable.Rows(0).Item("IDUbicacion"))
                Me.IDCompania = oDataTable.Rows(0).Item("IDCompania")
                _NombreCompania = oDataTable.Rows(0).Item("NombreCompania")
                Me.IDProducto = oDataTable.Rows(0).Item("IDProducto")
                _NombreProducto = oDataTable.Rows(0).Item("NombreProducto")
                Me.FechaHora = oDataTable.Rows(0).Item("FechaHora")
                _IDNave = IIf(oDataTable.Rows(0).IsNull("IDNave"), Nothing, oDataTable.Rows(0).Item("IDNave"))
                _IDArea = IIf(oDataTable.Rows(0).IsNull("IDArea"), Nothing, oDataTable.Rows(0).Item("IDArea"))
                _IDSector = IIf(oDataTable.Rows(0).IsNull("IDSector"), Nothing, oDataTable.Rows(0).Item("IDSector"))
                _IDPasillo = IIf(oDataTable.Rows(0).IsNull("IDPasillo"), Nothing, oDataTable.Rows(0).Item("IDPasillo"))
                _IDLado = IIf(oDataTable.Rows(0).IsNull("IDLado"), Nothing, oDataTable.Rows(0).Item("IDLado"))
                _PosX = IIf(oDataTable.Rows(0).IsNull("PosX"), Nothing, oDataTable.Rows(0).Item("PosX"))
                _PosY = IIf(oDataTable.Rows(0).IsNull("PosY"), Nothing, oDataTable.Rows(0).Item("PosY"))
                _Capacidad = IIf(oDataTable.Rows(0).IsNull("Capacidad"), Nothing, oDataTable.Rows(0).Item("Capacidad"))
                Me.IDEstadoInventario = oDataTable.Rows(0).Item("IDEstadoInventario")
                _NombreEstadoInventario = oDataTable.Rows(0).Item("NombreEstadoInventario")
                ' Assigned through the property, so the value is rounded to nDECIMALES.
                Me.Cantidad = oDataTable.Rows(0).Item("Cantidad")
                Me.FechaCaducidad = IIf(oDataTable.Rows(0).IsNull("FechaCaducidad"), Nothing, oDataTable.Rows(0).Item("FechaCaducidad"))
            Else
                ' A missing row is reported as an error whose message lists the five key values.
                ' In that case the properties keep whatever they held before.
                _Err = True
                _ErrorStr = "Falta información en la entidad HistUbicacionProductoInv "
                _ErrorStr &= " para el IDBodega,IDUbicacion,IDCompania,IDProducto,FechaHora "
                _ErrorStr &= Me.IDBodega.ToString & "," & Me.IDUbicacion.ToString & ","
                _ErrorStr &= Me.IDCompania.ToString & "," & Me.IDProducto & "," & Me.FechaHora
            End If
        End If

        ' The DataSet and the table are disposed on every path. oDataTable stays Nothing when the
        ' lookup failed, which is why it has its own check.
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

        If Not oDataTable Is Nothing Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If

    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim oDataSet As DataSet

        Dim sSQL As String

        ' Works like SeleccionaBusca, but every filter is optional. Zero ids and an unset
        ' IDProducto are skipped, so with nothing set it returns the whole table joined to its
        ' related rows.
        sSQL = "SELECT  HUPI.IDBodega, B.Nombre AS NombreBodega, HUPI.IDUbicacion, HUPI.IDCompania, C.Nombre AS NombreCompania, HUPI.IDProducto, HUPI.FechaHora, "
        sSQL &= " P.Nombre AS NombreProducto, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HUPI.IDEstadoInventario, "
        sSQL &= " EI.Nombre AS NombreEstadoInventario, HUPI.Cantidad, HUPI.FechaCaducidad"
        sSQL &= " FROM HistUbicacionProductoInv AS HUPI INNER JOIN"
        sSQL &= " Compania AS C ON HUPI.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON HUPI.IDCompania = P.IDCompania AND HUPI.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " Bodega AS B ON HUPI.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Ubicacion AS U ON HUPI.IDBodega = U.IDBodega AND HUPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        sSQL &= " EstadoInventario AS EI ON HUPI.IDEstadoInventario = EI.IDEstadoInventario"

        sSQL &= " WHERE 1 = 1"
        If Not Me.IDBodega = 0 Then
            sSQL &= " AND HUPI.IDBodega = " & Me.IDBodega.ToString
        End If
        If Not Me.IDCompania = 0 Then
            sSQL &= " AND HUPI.IDCompania = " & Me.IDCompania.ToString
        End If
        If Not Me.IDUbicacion = 0 Then
            sSQL &= " AND HUPI.IDUbicacion = " & Me.IDUbicacion.ToString
        End If
        If Not Me.IDProducto = Nothing Then
            sSQL &= " AND HUPI.IDProducto = '" & _EscapaTexto(Me.IDProducto) & "'"
        End If
        If Not Me.IDEstadoInventario = 0 Then
            sSQL &= " AND HUPI.IDEstadoInventario = " & Me.IDEstadoInventario.ToString
        End If

        ' FechaHora is not in the default order, so rows that share the other key values come back
        ' in whatever order the database chooses.
        sSQL &= _CreaOrden("HUPI.IDBodega,HUPI.IDUbicacion,HUPI.IDCompania,HUPI.IDProducto")

        If _EsTransaccion Then
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv", Me.Comando)
        Else
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv")
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        Return oDataSet
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
    End Function

    ''' <summary>
    ''' Clears the key, state, quantity and error. FechaCaducidad, the lots, IDUsuario, the filter
    ''' properties, the read-only values and the Comando setting keep their values on a reused
    ''' instance.
    ''' </summary>
    Private Sub _Reinicia()
        Me.IDBodega = Nothing
        Me.IDUbicacion = Nothing
        Me.IDCompania = Nothing
        Me.IDProducto = Nothing
        Me.FechaHora = Nothing
        Me.IDEstadoInventario = Nothing
        Me.Cantidad = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub

    ''' <summary>
    ''' Counts rows that match the full key, which is how a caller can tell whether a given history
    ''' row exists.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim sSQL As String
        sSQL = "SELECT Count(*) AS nRegistros" & _
            " FROM HistUbicacionProductoInv" & _
            " WHERE IDBodega = " & Me.IDBodega.ToString & _
            " AND IDUbicacion = " & Me.IDUbicacion.ToString & _
            " AND IDCompania = " & Me.IDCompania.ToString & _
            " AND IDProducto = '" & _EscapaTexto(Me.IDProducto) & "'" & _
            " AND FechaHora = " & FormateaFechaHora(Me.FechaHora)
        Return sSQL
    End Function

    Private Function _CreaCadenaCuentaPorUbicacion() As String
        Dim sSQL As String
        ' Counts all rows at the location, whatever their company, product, date or state.
        sSQL = "SELECT Count(*) AS nRegistros" & _
            " FROM HistUbicacionProductoInv" & _
            " WHERE IDBodega = " & Me.IDBodega.ToString & _
            " AND IDUbicacion = " & Me.IDUbicacion.ToString
        Return sSQL
    End Function

    Private Function _CreaCadenaCuentaPorUbicacionEstadoInventario() As String
        Dim sSQL As String
        ' Counts the rows at the location that are in the state held by IDEstadoInventario.
        sSQL = "SELECT Count(*) AS nRegistros" & _
            " FROM HistUbicacionProductoInv" & _
            " WHERE IDBodega = " & Me.IDBodega.ToString & _
            " AND IDUbicacion = " & Me.IDUbicacion.ToString & _
            " AND IDEstadoInventario = " & Me.IDEstadoInventario.ToString
        Return sSQL
    End Function

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        Dim sSQL As String

        ' Picks one of the three count statements. A value outside the enum gives Nothing.
        Select Case OpcionCuenta
            Case OpcionCuenta.PorLlave
                sSQL = _CreaCadenaCuentaPorLlave()
            Case OpcionCuenta.PorUbicacion
                sSQL = _CreaCadenaCuentaPorUbicacion()
            Case OpcionCuenta.PorUbicacionEstadoInventario
                sSQL = _CreaCadenaCuentaPorUbicacionEstadoInventario()
        End Select

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns the row count as a Double. On a failed query it copies the data layer's error; on
    ''' success it leaves _Err and _ErrorStr untouched.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim sSQL As String
        Dim oData As Object
        Dim oDataSet As DataSet
        Dim oDataTable As DataTable
        Dim nRegs As Integer = 0

        oData = TipoDB("strConnSQL")

        Dim strOuter = CadenaOuter()
        ' sSQL starts as Nothing, so += yields just the built statement.
        sSQL += _CreaCuentaCondicion(OpcionCuenta, strOuter)

        If _EsTransaccion Then
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv", Me.Comando)
        Else
            oDataSet = oData.SeleccionaDB(sSQL, "HistUbicacionProductoInv")
        End If

        If Not oData.err Then
            oDataTable = oDataSet.Tables(0)
            If oDataTable.Rows.Count > 0 Then
                ' A Null count becomes Nothing, which converts to 0 here.
                nRegs = IIf(oDataTable.Rows(0).IsNull("nRegistros"), Nothing, oDataTable.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = oData.Err
            _ErrorStr = oData.ErrorStr
        End If

        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        If Not oDataTable Is Nothing Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If

        Return nRegs

    End Function

    ''' <summary>
    ''' Copies every UbicacionProductoInventario row of one location, for all companies and
    ''' products, into this table. The FechaHora comes from Date.Now, read once while the statement
    ''' is built, so all rows copied by one call share that timestamp.
    ''' </summary>
    Private Sub _CopiaAHistorico()
        Dim oData As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "INSERT INTO HistUbicacionProductoInv(IDBodega, IDUbicacion,"
        sSQL &= " IDCompania, IDProducto, FechaHora, IDEstadoInventario,Cantidad, FechaCaducidad, CajaXConjunto,UnidadXCaja, LoteFabricante, LoteProveedor)"
        sSQL &= " SELECT IDBodega,IDUbicacion,IDCompania,IDProducto," & FormateaFechaHora(Date.Now) & ","
        sSQL &= " IDEstadoInventario,Cantidad, FechaCaducidad, CajaXConjunto,UnidadXCaja, LoteFabricante, LoteProveedor"
        sSQL &= " FROM UbicacionProductoInventario"
        sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND IDUbicacion = " & Me.IDUbicacion.ToString
        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, Me.Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Sub

    ''' <summary>
    ''' Takes the same snapshot as CopiaAHistorico, except that every copied row gets the state
    ''' ConteoSinAplicar instead of its current state, and IDUsuario is recorded.
    ''' </summary>
    Private Sub _CopiaAHistoricoInicializacion()
        Dim oData As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "INSERT INTO HistUbicacionProductoInv(IDBodega, IDUbicacion,"
        sSQL &= " IDCompania, IDProducto, FechaHora, IDEstadoInventario,Cantidad, FechaCaducidad, CajaXConjunto,UnidadXCaja, LoteFabricante, LoteProveedor,IDUsuario)"
        ' Concatenating the enum gives its number, so the state is written as the quoted text
        ' '13'.
        sSQL &= " SELECT IDBodega,IDUbicacion,IDCompania,IDProducto," & FormateaFechaHora(Date.Now) & ", '" & EstadoInventario.ConteoSinAplicar & "',"
        sSQL &= " Cantidad, FechaCaducidad, CajaXConjunto,UnidadXCaja, LoteFabricante, LoteProveedor,'" & _EscapaTexto(Me.IDUsuario) & "'"
        sSQL &= " FROM UbicacionProductoInventario"
        sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND IDUbicacion = " & Me.IDUbicacion.ToString
        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, Me.Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Sub

    ''' <summary>
    ''' The public members from here on only delegate to the private methods above. Callers set the
    ''' needed properties first and read Err and ErrorStr afterwards.
    ''' </summary>
    Public Sub Agrega()

        Me._Agrega()

    End Sub

    Public Sub Elimina()

        Me._Elimina()

    End Sub

    Public Sub EliminaXUbicacion()

        Me._EliminaXUbicacion()

    End Sub

    Public Sub Modifica()

        Me._Modifica()

    End Sub

    Public Sub Modifica(ByVal TipoMod As TipoModificacion)

        Me._Modifica(TipoMod)

    End Sub

    Public Function Selecciona() As DataSet

        Return Me._Selecciona()

    End Function

    ''' <summary>
    ''' The enum argument widens to Integer, so this call resolves to the private overload that
    ''' takes an option.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return Me._Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet

        Return Me._SeleccionaLlave()

    End Function

    Public Function SeleccionaBusca() As DataSet

        Return Me._SeleccionaBusca()

    End Function

    ''' <summary>
    ''' Fills this instance's properties from the row matching the key set beforehand, or sets an
    ''' error when there is no such row.
    ''' </summary>
    Public Sub SeleccionaProceso()
        Me._SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return Me._SeleccionaBuscaGeneral()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        Me._ComboBusqueda("IDConjunto", ddlBusqueda)

    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String

        Return Me._ComboSeleccion(Seleccion)

    End Function

    Public Sub Reinicia()

        Me._Reinicia()

    End Sub

    ''' <summary>
    ''' Runs the count chosen by OpcionCuenta, using the key or location properties already set.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return Me._CuentaPorCondicion(OpcionCuenta)
    End Function

    ''' <summary>
    ''' Needs IDBodega and IDUbicacion set; it copies every current row of that location.
    ''' </summary>
    Public Sub CopiaAHistorico()
        Me._CopiaAHistorico()
    End Sub

    ''' <summary>
    ''' Needs IDBodega, IDUbicacion and IDUsuario set before the call.
    ''' </summary>
    Public Sub CopiaAHistoricoInicializacion()
        Me._CopiaAHistoricoInicializacion()
    End Sub

End Class
