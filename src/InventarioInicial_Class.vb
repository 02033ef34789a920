' Reads and writes rows of the InventarioInicial table, and for the "ConteoUno" queries and the
' counts also the CuentaInventario table, through one object whose properties hold a single row's
' key and values. Each public method forwards to a private one that builds a SQL string from those
' properties and runs it through the object returned by TipoDB("strConnSQL"). It then copies that
' object's Err and ErrorStr into _Err and _ErrorStr, which callers check afterwards. Assigning
' Comando makes every later statement run with that command object, so several calls can share one
' transaction. Callers set the properties a method reads before calling it: IDConjunto for the
' key-based methods, and IDBodega plus IDCompania for the list queries. Text values go into the
' SQL as quoted literals with doubled apostrophes, and sort requests pass a pattern check first.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data
Imports System.Text.RegularExpressions
Public Class InventarioInicial_Class
    Inherits EntidadGenerica_Class


    ''' <summary>
    ''' Command object supplied by the caller; it is passed as the extra argument to EjecutaDB or
    ''' SeleccionaDB whenever _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and becomes True on the first assignment to Comando, even if Nothing is
    ''' assigned; nothing in the class sets it back, so Reinicia leaves an instance bound to its
    ''' command.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Key of the row: Elimina, Modifica, SeleccionaLlave and SeleccionaProceso all select or
    ''' change rows by this value alone.
    ''' </summary>
    Private _IDConjunto As String
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _IDTipoContenedor As Integer
    Private _IDContenedor As String
    Private _IDEstadoCalidad As String
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    Private _CajaXConjunto As Integer
    ''' <summary>
    ''' Kept rounded to nDECIMALES, because the property setter rounds before storing.
    ''' </summary>
    Private _UnidadXCaja As Double
    Private _Cantidad As Double
    Private _FechaReanalisis As Date
    Private _FechaCaducidad As Date
    Private _FechaFabricacion As Date


    ''' <summary>
    ''' Display names and location details below are filled only by SeleccionaProceso from the
    ''' joined tables; they are read-only and never written back by Agrega or Modifica.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreTipoContenedor As String
    Private _NombreEstadoCalidad As String

    ''' <summary>
    ''' Held as Double as read from Ubicacion.Capacidad, and exposed as Integer by the Capacidad
    ''' property.
    ''' </summary>
    Private _Capacidad As Double

    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer
    ''' <summary>
    ''' Picks the query that _CreaCondicion builds; the ConteoUno members read CuentaInventario
    ''' instead of InventarioInicial and do not filter on IDEstadoInventario.
    ''' </summary>
    Public Enum OpcionConsulta
        AgrupadoPorProducto
        PorProducto
        CierreInventario
        CierreInventarioConteoUno
        AgrupadoPorProductoConteoUno
        PorProductoConteoUno
    End Enum

    ''' <summary>
    ''' Picks the filter for the Count(*) query; both members count rows of CuentaInventario.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorBodega
    End Enum
    ''' <summary>
    ''' Members take the values 0, 1 and 2 in order, and ComboSeleccion compares its integer
    ''' argument against them.
    ''' </summary>
    Private Enum TipoBusqueda
        IDConjunto
        IDBodega
        IDCompania
    End Enum
    ''' <summary>
    ''' Selector passed through Modifica(TipoMod) to _CreaCadenaModificacion, which turns it into
    ''' the statement to run.
    ''' </summary>
    Public Enum TipoModificacion
        x
    End Enum
    ''' <summary>
    ''' Assigning this property also switches the instance into transaction mode for every later
    ''' statement.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal vNewValue As Object)
            _Comando = vNewValue
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDConjunto() As String
        Get
            Return _IDConjunto
        End Get
        Set(ByVal vNewValue As String)
            _IDConjunto = vNewValue
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal vNewValue As Long)
            _IDCompania = vNewValue
        End Set
    End Property
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal vNewValue As String)
            _IDProducto = vNewValue
        End Set
    End Property
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal vNewValue As Integer)
            _IDTipoContenedor = vNewValue
        End Set
    End Property
    Public Property IDContenedor() As String
        Get
            Return _IDContenedor
        End Get
        Set(ByVal vNewValue As String)
            _IDContenedor = vNewValue
        End Set
    End Property
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal vNewValue As String)
            _IDEstadoCalidad = vNewValue
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal vNewValue As Long)
            _IDBodega = vNewValue
        End Set
    End Property
    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal vNewValue As Long)
            _IDUbicacion = vNewValue
        End Set
    End Property
    Public Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal vNewValue As String)
            _LoteFabricante = vNewValue
        End Set
    End Property
    Public Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal vNewValue As String)
            _LoteProveedor = vNewValue
        End Set
    End Property
    Public Property CajaXConjunto() As Integer
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal vNewValue As Integer)
            _CajaXConjunto = vNewValue
        End Set
    End Property
    ''' <summary>
    ''' Rounds on both get and set with Math.Round, which rounds halves to even by default; with
    ''' zero decimals, 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Public Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal vNewValue As Double)
            _UnidadXCaja = Math.Round(vNewValue, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Same rounding as UnidadXCaja; with nDECIMALES at 2, a value of 3.14159 is stored and
    ''' returned as 3.14.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal vNewValue As Double)
            _Cantidad = Math.Round(vNewValue, nDECIMALES)
        End Set
    End Property
    Public Property FechaReanalisis() As Date
        Get
            Return _FechaReanalisis
        End Get
        Set(ByVal vNewValue As Date)
            _FechaReanalisis = vNewValue
        End Set
    End Property
    Public Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal vNewValue As Date)
            _FechaCaducidad = vNewValue
        End Set
    End Property
    Public Property FechaFabricacion() As Date
        Get
            Return _FechaFabricacion
        End Get
        Set(ByVal vNewValue As Date)
            _FechaFabricacion = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' Comes from Bodega.Nombre through the join in _SeleccionaLlave.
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
    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property
    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property
    ''' <summary>
    ''' Location coordinates from the Ubicacion row that matches IDBodega and IDUbicacion; they are
    ''' 0 or Nothing when that column is NULL.
    ''' </summary>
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

    ''' <summary>
    ''' CInt rounds halves to even, so a stored capacity of 2.5 reads as 2 and 3.5 reads as 4;
    ''' values beyond the Integer range raise an overflow.
    ''' </summary>
    Public ReadOnly Property Capacidad() As Integer
        Get
            Return CInt(_Capacidad)
        End Get
    End Property
    ''' <summary>
    ''' Doubles every apostrophe so the value stays inside its single-quoted SQL literal; for
    ''' example A'B becomes A''B, which SQL reads back as A'B.
    ''' </summary>
    Private Function _EscapaTexto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function
    ''' <summary>
    ''' Builds the ORDER BY text from the inherited CampoOrdena and TipoOrdena settings. When either
    ''' setting is unset, or the check below fails, it falls back to the default column that the
    ''' caller passes in.
    ''' </summary>
    Private Function _ClausulaOrden(ByVal CampoDefecto As String) As String
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return " ORDER BY " & CampoDefecto
        End If
        ' Surrounding spaces are trimmed, and the direction is upper-cased with the invariant
        ' culture, so "desc " is accepted as DESC.
        Dim strCampo As String = CStr(CampoOrdena).Trim()
        Dim strTipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        ' Accepts one or more comma-separated column names. Each name is a word or a bracketed
        ' word, with at most one qualifier, so "II.Cantidad, [P].Nombre" passes and anything with
        ' a semicolon, a space inside a name or a trailing newline (\z) fails. The direction is
        ' appended once at the end, so only the last listed column receives it.
        If (strTipo = "ASC" Or strTipo = "DESC") AndAlso Regex.IsMatch(strCampo, "^(\[\w+\]|\w+)(\.(\[\w+\]|\w+))?(\s*,\s*(\[\w+\]|\w+)(\.(\[\w+\]|\w+))?)*\z") Then
            Return " ORDER BY " & strCampo & " " & strTipo
        End If
        ' Reached when the direction is not ASC or DESC, or when the column list fails the
        ' pattern.
        Return " ORDER BY " & CampoDefecto
    End Function
    ''' <summary>
    ''' Inserts one row with all 16 columns taken from the current properties. Text keys are quoted
    ''' and escaped, numbers are written unquoted, and optional lots and dates become NULL when
    ''' unset.
    ''' </summary>
    Private Sub _Agrega()

        Dim db As Object
        Dim strSQL As String

        db = TipoDB("strConnSQL")

        ' The column list and the VALUES list must stay in the same order, because values are
        ' matched to columns by position.
        strSQL = "INSERT INTO InventarioInicial(IDConjunto,IDCompania, IDProducto,"
        strSQL = strSQL & " IDTipoContenedor, IDContenedor, IDEstadoCalidad, IDBodega, IDUbicacion,"
        strSQL = strSQL & " LoteFabricante, LoteProveedor, CajaXConjunto, UnidadXCaja,Cantidad, FechaReanalisis,"
        strSQL = strSQL & " FechaCaducidad,FechaFabricacion)"
        ' IDConjunto is supplied by the caller; no key is generated here.
        strSQL = strSQL & " VALUES('" & _EscapaTexto(IDConjunto) & "',"
        strSQL = strSQL & "" & IDCompania.ToString & ",'"
        strSQL = strSQL & _EscapaTexto(IDProducto) & "',"
        strSQL = strSQL & "" & IDTipoContenedor.ToString & ",'"
        strSQL = strSQL & _EscapaTexto(IDContenedor) & "','"
        strSQL = strSQL & _EscapaTexto(IDEstadoCalidad) & "',"
        strSQL = strSQL & "" & IDBodega.ToString & ","
        strSQL = strSQL & "" & IDUbicacion.ToString & ","
        ' IIf evaluates both branch expressions before choosing one, so the escaped text is
        ' computed even when NULL is written.
        strSQL = strSQL & "" & IIf(LoteFabricante = Nothing, "NULL", "'" & _EscapaTexto(LoteFabricante) & "'") & ","
        strSQL = strSQL & "" & IIf(LoteProveedor = Nothing, "NULL", "'" & _EscapaTexto(LoteProveedor) & "'") & ","
        strSQL = strSQL & "" & CajaXConjunto.ToString & ","
        strSQL = strSQL & "" & UnidadXCaja.ToString & ","
        strSQL = strSQL & "" & Cantidad.ToString & ","
        ' A reanalysis or fabrication date left at its default Date value is stored as NULL;
        ' otherwise FormateaFecha supplies the SQL literal.
        strSQL = strSQL & "" & IIf(FechaReanalisis = Nothing, "NULL", FormateaFecha(FechaReanalisis)) & ","
        ' FechaCaducidad has no NULL branch and is always passed through FormateaFecha, so callers
        ' must set it before adding.
        strSQL = strSQL & "" & FormateaFecha(FechaCaducidad) & ","
        strSQL = strSQL & "" & IIf(FechaFabricacion = Nothing, "NULL", FormateaFecha(FechaFabricacion)) & ")"


        ' Every statement in the class uses this branch: the shared command when Comando was set,
        ' and the object's own execution otherwise.
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        ' The error state is copied on success too, so a successful call clears any earlier error
        ' held in _Err.
        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub
    ''' <summary>
    ''' Deletes every row whose IDConjunto equals the current property; a key with no matching row
    ''' deletes nothing.
    ''' </summary>
    Private Sub _Elimina()

        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = "DELETE FROM InventarioInicial"
        strSQL = strSQL & " WHERE IDConjunto = '" & _EscapaTexto(IDConjunto) & "'"

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes every row of the warehouse held in IDBodega, whatever its company; an unset IDBodega
    ''' is 0 and targets rows with IDBodega 0.
    ''' </summary>
    Private Sub _EliminaXBodega()

        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = "DELETE FROM InventarioInicial"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row matched by IDConjunto, writing NULL or 0 for any
    ''' property left unset. To change only some values, load the row first with SeleccionaProceso.
    ''' IDConjunto itself is never changed here.
    ''' </summary>
    Private Sub _Modifica()

        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = "UPDATE InventarioInicial"
        strSQL = strSQL & " SET IDCompania = " & IDCompania.ToString & ","
        strSQL = strSQL & " IDProducto = '" & _EscapaTexto(IDProducto) & "',"
        strSQL = strSQL & " IDTipoContenedor = " & IDTipoContenedor.ToString & ","
        strSQL = strSQL & " IDContenedor = '" & _EscapaTexto(IDContenedor) & "',"
        strSQL = strSQL & " IDEstadoCalidad = '" & _EscapaTexto(IDEstadoCalidad) & "',"
        strSQL = strSQL & " IDBodega = " & IDBodega.ToString & ","
        strSQL = strSQL & " IDUbicacion = " & IDUbicacion.ToString & ","
        strSQL = strSQL & " LoteFabricante = " & IIf(LoteFabricante = Nothing, "NULL", "'" & _EscapaTexto(LoteFabricante) & "'") & ","
        strSQL = strSQL & " LoteProveedor = " & IIf(LoteProveedor = Nothing, "NULL", "'" & _EscapaTexto(LoteProveedor) & "'") & ","
        strSQL = strSQL & " CajaXConjunto = " & CajaXConjunto.ToString & ","
        strSQL = strSQL & " UnidadXCaja = " & UnidadXCaja.ToString & ","
        strSQL = strSQL & " Cantidad = " & Cantidad.ToString & ","
        ' Same NULL rules as _Agrega: optional dates left at the default become NULL, while
        ' FechaCaducidad is always formatted.
        strSQL = strSQL & " FechaReanalisis = " & IIf(FechaReanalisis = Nothing, "NULL", FormateaFecha(FechaReanalisis)) & ","
        strSQL = strSQL & " FechaCaducidad = " & FormateaFecha(FechaCaducidad) & ","
        strSQL = strSQL & " FechaFabricacion = " & IIf(FechaFabricacion = Nothing, "NULL", FormateaFecha(FechaFabricacion))
        strSQL = strSQL & " WHERE IDConjunto = '" & _EscapaTexto(IDConjunto) & "'"

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub
    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModificacion) As String


    End Function
    ''' <summary>
    ''' Runs whatever statement _CreaCadenaModificacion returns for the selector, with the same
    ''' transaction choice and error copying as the other writers.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)

        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")

        strSQL = _CreaCadenaModificacion(TipoMod)

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub
    ''' <summary>
    ''' Returns every row for the warehouse and company in IDBodega and IDCompania, with names and
    ''' location details. The six INNER JOINs drop any row that lacks a match in Compania, Producto,
    ''' TipoContenedor, EstadoCalidad, Bodega or Ubicacion.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim db As Object, strSQL As String
        Dim cds As DataSet

        db = TipoDB("strConnSQL")

        strSQL = "SELECT  II.IDConjunto, II.IDCompania, C.Nombre AS NombreCompania, II.IDProducto, P.Nombre AS NombreProducto, II.IDTipoContenedor, "
        strSQL = strSQL & " TC.Nombre AS NombreTipoContenedor, II.IDContenedor, II.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, II.IDBodega, B.Nombre AS NombreBodega, "
        strSQL = strSQL & " II.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, II.LoteFabricante, II.LoteProveedor, II.CajaXConjunto, "
        strSQL = strSQL & " II.UnidadXCaja, II.Cantidad, II.FechaReanalisis, II.FechaCaducidad, II.FechaFabricacion"
        strSQL = strSQL & " FROM InventarioInicial AS II INNER JOIN"
        strSQL = strSQL & " Compania AS C ON II.IDCompania = C.IDCompania INNER JOIN"
        ' Products are matched on both company and product, so the same IDProducto under two
        ' companies resolves to two different Producto rows.
        strSQL = strSQL & " Producto AS P ON II.IDCompania = P.IDCompania AND II.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON II.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON II.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON II.IDBodega = B.IDBodega INNER JOIN"
        ' Locations are matched per warehouse, so an IDUbicacion is read only together with its
        ' IDBodega.
        strSQL = strSQL & " Ubicacion AS U ON II.IDBodega = U.IDBodega AND II.IDUbicacion = U.IDUbicacion"
        strSQL = strSQL & " WHERE II.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND II.IDCompania = " & IDCompania.ToString
        ' Sorted by II.IDConjunto unless a valid CampoOrdena and TipoOrdena pair is set.
        strSQL = strSQL & _ClausulaOrden("II.IDConjunto")

        If _EsTransaccion Then
            cds = db.SeleccionaDB(strSQL, "InventarioInicial", Comando)
        Else
            cds = db.SeleccionaDB(strSQL, "InventarioInicial")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

        Return cds

    End Function

    ''' <summary>
    ''' Returns the SQL text for the chosen option; a value outside the six enum members matches no
    ''' Case, and the function then returns Nothing. The warehouse and company filters come from
    ''' IDBodega and IDCompania in every case.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim strSQL As String

        Select Case OpcionConsulta

            ' Lists each product once for the warehouse and company. GROUP BY acts as a distinct,
            ' so three rows of product P1 produce a single P1 row, sorted by product.
            Case OpcionConsulta.AgrupadoPorProducto
                strSQL = "SELECT II.IDProducto"
                ' Joining UbicacionInventario on warehouse and location restricts results to
                ' locations that have an entry there with IDEstadoInventario 10.
                strSQL = strSQL & " FROM InventarioInicial AS II INNER JOIN UbicacionInventario AS UI ON II.IDBodega = UI.IDBodega AND II.IDUbicacion = UI.IDUbicacion"
                strSQL = strSQL & " WHERE UI.IDEstadoInventario = 10"
                strSQL = strSQL & " AND II.IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND II.IDCompania = " & IDCompania.ToString
                strSQL = strSQL & " GROUP BY IDProducto"
                strSQL = strSQL & " ORDER BY IDProducto"

            ' Detail rows for the single product in IDProducto, without location coordinates and
            ' without an ORDER BY, so the row order is not fixed.
            Case OpcionConsulta.PorProducto
                strSQL = "SELECT II.IDConjunto, II.IDCompania, C.Nombre AS NombreCompania, II.IDProducto, P.Nombre AS NombreProducto, II.IDTipoContenedor, "
                strSQL = strSQL & " TC.Nombre AS NombreTipoContenedor, II.IDContenedor, II.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, II.IDBodega, B.Nombre AS NombreBodega, "
                strSQL = strSQL & " II.IDUbicacion, II.LoteFabricante, II.LoteProveedor, II.CajaXConjunto, II.UnidadXCaja, II.Cantidad, II.FechaReanalisis, II.FechaCaducidad, II.FechaFabricacion"
                strSQL = strSQL & " FROM InventarioInicial AS II INNER JOIN"
                strSQL = strSQL & " Compania AS C ON II.IDCompania = C.IDCompania INNER JOIN"
                strSQL = strSQL & " Producto AS P ON II.IDCompania = P.IDCompania AND II.IDProducto = P.IDProducto INNER JOIN"
                strSQL = strSQL & " TipoContenedor AS TC ON II.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
                strSQL = strSQL & " EstadoCalidad AS EC ON II.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
                strSQL = strSQL & " Bodega AS B ON II.IDBodega = B.IDBodega INNER JOIN"
                strSQL = strSQL & " UbicacionInventario AS UI ON II.IDBodega = UI.IDBodega AND II.IDUbicacion = UI.IDUbicacion"
                strSQL = strSQL & " WHERE UI.IDEstadoInventario = 10"
                strSQL = strSQL & " AND II.IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND II.IDCompania = " & IDCompania.ToString
                strSQL = strSQL & " AND II.IDProducto = '" & _EscapaTexto(IDProducto) & "'"


            ' Same columns as _Selecciona, but only for locations whose UbicacionInventario entry
            ' has IDEstadoInventario 10; sorted by _ClausulaOrden.
            Case OpcionConsulta.CierreInventario
                strSQL = "SELECT II.IDConjunto, II.IDCompania, C.Nombre AS NombreCompania, II.IDProducto, P.Nombre AS NombreProducto, II.IDTipoContenedor, "
                strSQL = strSQL & " TC.Nombre AS NombreTipoContenedor, II.IDContenedor, II.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, II.IDBodega, B.Nombre AS NombreBodega, "
                strSQL = strSQL & " II.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, II.LoteFabricante, II.LoteProveedor, II.CajaXConjunto, "
                strSQL = strSQL & " II.UnidadXCaja, II.Cantidad, II.FechaReanalisis, II.FechaCaducidad, II.FechaFabricacion"
                strSQL = strSQL & " FROM InventarioInicial AS II INNER JOIN"
                strSQL = strSQL & " Compania AS C ON II.IDCompania = C.IDCompania INNER JOIN"
                strSQL = strSQL & " Producto AS P ON II.IDCompania = P.IDCompania AND II.IDProducto = P.IDProducto INNER JOIN"
                strSQL = strSQL & " TipoContenedor AS TC ON II.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
                strSQL = strSQL & " EstadoCalidad AS EC ON II.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
                strSQL = strSQL & " Bodega AS B ON II.IDBodega = B.IDBodega INNER JOIN"
                strSQL = strSQL & " Ubicacion AS U ON II.IDBodega = U.IDBodega AND II.IDUbicacion = U.IDUbicacion INNER JOIN"
                strSQL = strSQL & " UbicacionInventario AS UI ON II.IDBodega = UI.IDBodega AND II.IDUbicacion = UI.IDUbicacion"
                strSQL = strSQL & " WHERE UI.IDEstadoInventario = 10"
                strSQL = strSQL & " AND II.IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND II.IDCompania = " & IDCompania.ToString
                strSQL = strSQL & _ClausulaOrden("II.IDConjunto")

            ' Same shape as CierreInventario but read from CuentaInventario under the alias II,
            ' with no IDEstadoInventario filter. The INNER JOIN to UbicacionInventario still
            ' requires a matching entry for each location.
            Case OpcionConsulta.CierreInventarioConteoUno
                strSQL = "SELECT  II.IDConjunto, II.IDCompania, C.Nombre AS NombreCompania, II.IDProducto, P.Nombre AS NombreProducto, II.IDTipoContenedor, "
                strSQL = strSQL & " TC.Nombre AS NombreTipoContenedor, II.IDContenedor, II.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, II.IDBodega, B.Nombre AS NombreBodega, "
                strSQL = strSQL & " II.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, II.LoteFabricante, II.LoteProveedor, II.CajaXConjunto, "
                strSQL = strSQL & " II.UnidadXCaja, II.Cantidad, II.FechaReanalisis, II.FechaCaducidad, II.FechaFabricacion"
                strSQL = strSQL & " FROM CuentaInventario AS II INNER JOIN"
                strSQL = strSQL & " Compania AS C ON II.IDCompania = C.IDCompania INNER JOIN"
                strSQL = strSQL & " Producto AS P ON II.IDCompania = P.IDCompania AND II.IDProducto = P.IDProducto INNER JOIN"
                strSQL = strSQL & " TipoContenedor AS TC ON II.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
                strSQL = strSQL & " EstadoCalidad AS EC ON II.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
                strSQL = strSQL & " Bodega AS B ON II.IDBodega = B.IDBodega INNER JOIN"
                strSQL = strSQL & " Ubicacion AS U ON II.IDBodega = U.IDBodega AND II.IDUbicacion = U.IDUbicacion INNER JOIN"
                strSQL = strSQL & " UbicacionInventario AS UI ON II.IDBodega = UI.IDBodega AND II.IDUbicacion = UI.IDUbicacion"
                strSQL = strSQL & " WHERE II.IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND II.IDCompania = " & IDCompania.ToString
                strSQL = strSQL & _ClausulaOrden("II.IDConjunto")

            ' Distinct products of CuentaInventario for the warehouse and company, limited to
            ' locations that have a UbicacionInventario entry in any state.
            Case OpcionConsulta.AgrupadoPorProductoConteoUno
                strSQL = "SELECT II.IDProducto"
                strSQL = strSQL & " FROM CuentaInventario AS II INNER JOIN"
                strSQL = strSQL & " UbicacionInventario AS UI ON II.IDBodega = UI.IDBodega AND II.IDUbicacion = UI.IDUbicacion"
                strSQL = strSQL & " WHERE II.IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND II.IDCompania = " & IDCompania.ToString
                strSQL = strSQL & " GROUP BY IDProducto"
                strSQL = strSQL & " ORDER BY IDProducto"

            ' Detail rows of CuentaInventario for one product, without coordinates or a fixed
            ' order.
            Case OpcionConsulta.PorProductoConteoUno
                strSQL = "SELECT  II.IDConjunto, II.IDCompania, C.Nombre AS NombreCompania, II.IDProducto, P.Nombre AS NombreProducto, II.IDTipoContenedor, "
                strSQL = strSQL & " TC.Nombre AS NombreTipoContenedor, II.IDContenedor, II.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, II.IDBodega, B.Nombre AS NombreBodega, "
                strSQL = strSQL & " II.IDUbicacion, II.LoteFabricante, II.LoteProveedor, II.CajaXConjunto, II.UnidadXCaja, II.Cantidad, II.FechaReanalisis, II.FechaCaducidad, II.FechaFabricacion"
                strSQL = strSQL & " FROM CuentaInventario AS II INNER JOIN"
                strSQL = strSQL & " Compania AS C ON II.IDCompania = C.IDCompania INNER JOIN"
                strSQL = strSQL & " Producto AS P ON II.IDCompania = P.IDCompania AND II.IDProducto = P.IDProducto INNER JOIN"
                strSQL = strSQL & " TipoContenedor AS TC ON II.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
                strSQL = strSQL & " EstadoCalidad AS EC ON II.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
                strSQL = strSQL & " Bodega AS B ON II.IDBodega = B.IDBodega INNER JOIN"
                strSQL = strSQL & " UbicacionInventario AS UI ON II.IDBodega = UI.IDBodega AND II.IDUbicacion = UI.IDUbicacion"
                strSQL = strSQL & " WHERE II.IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND II.IDCompania = " & IDCompania.ToString
                strSQL = strSQL & " AND II.IDProducto = '" & _EscapaTexto(IDProducto) & "'"


        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Gets the query text for the option from _CreaCondicion and runs it. The CadenaOuter result
    ''' is handed to the builder alongside the option.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet

        Dim db As Object, strSQL As String
        Dim cds As DataSet
        Dim strOuter As String

        db = TipoDB("strConnSQL")

        strOuter = CadenaOuter()

        strSQL = _CreaCondicion(OpcionConsulta, strOuter)


        If _EsTransaccion Then
            cds = db.SeleccionaDB(strSQL, "InventarioInicial", Comando)
        Else
            cds = db.SeleccionaDB(strSQL, "InventarioInicial")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

        Return cds

    End Function

    ''' <summary>
    ''' Loads a single conjunto by IDConjunto only, with no warehouse or company filter. Because of
    ''' the INNER JOINs, a row whose location is missing from Ubicacion is not returned.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim db As Object, strSQL As String
        Dim cds As DataSet

        db = TipoDB("strConnSQL")

        strSQL = "SELECT II.IDConjunto, II.IDCompania, C.Nombre AS NombreCompania, II.IDProducto, P.Nombre AS NombreProducto, II.IDTipoContenedor, "
        strSQL = strSQL & " TC.Nombre AS NombreTipoContenedor, II.IDContenedor, II.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, II.IDBodega, B.Nombre AS NombreBodega, "
        strSQL = strSQL & " II.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, II.LoteFabricante, II.LoteProveedor, II.CajaXConjunto, "
        strSQL = strSQL & " II.UnidadXCaja, II.Cantidad, II.FechaReanalisis, II.FechaCaducidad, II.FechaFabricacion"
        strSQL = strSQL & " FROM InventarioInicial AS II INNER JOIN"
        strSQL = strSQL & " Compania AS C ON II.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON II.IDCompania = P.IDCompania AND II.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON II.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON II.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON II.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON II.IDBodega = U.IDBodega AND II.IDUbicacion = U.IDUbicacion"
        strSQL = strSQL & " WHERE II.IDConjunto = '" & _EscapaTexto(IDConjunto) & "'"

        If _EsTransaccion Then
            cds = db.SeleccionaDB(strSQL, "InventarioInicial", Comando)
        Else
            cds = db.SeleccionaDB(strSQL, "InventarioInicial")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

        Return cds

    End Function
    ''' <summary>
    ''' Returns the same rows and columns as _Selecciona for IDBodega and IDCompania, sorted through
    ''' _ClausulaOrden.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim db As Object, strSQL As String
        Dim cds As DataSet

        db = TipoDB("strConnSQL")

        strSQL = "SELECT  II.IDConjunto, II.IDCompania, C.Nombre AS NombreCompania, II.IDProducto, P.Nombre AS NombreProducto, II.IDTipoContenedor, "
        strSQL = strSQL & " TC.Nombre AS NombreTipoContenedor, II.IDContenedor, II.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, II.IDBodega, B.Nombre AS NombreBodega, "
        strSQL = strSQL & " II.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, II.LoteFabricante, II.LoteProveedor, II.CajaXConjunto, "
        strSQL = strSQL & " II.UnidadXCaja, II.Cantidad, II.FechaReanalisis, II.FechaCaducidad, II.FechaFabricacion"
        strSQL = strSQL & " FROM InventarioInicial AS II INNER JOIN"
        strSQL = strSQL & " Compania AS C ON II.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON II.IDCompania = P.IDCompania AND II.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON II.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON II.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON II.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Ubicacion AS U ON II.IDBodega = U.IDBodega AND II.IDUbicacion = U.IDUbicacion"
        strSQL = strSQL & " AND II.IDUbicacion = U.IDUbicacion"
        strSQL = strSQL & " WHERE II.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND II.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & _ClausulaOrden("II.IDConjunto")

        If _EsTransaccion Then
            cds = db.SeleccionaDB(strSQL, "InventarioInicial", Comando)
        Else
            cds = db.SeleccionaDB(strSQL, "InventarioInicial")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

        Return cds

    End Function
    ''' <summary>
    ''' Fills the properties from the first row that _SeleccionaLlave returns for IDConjunto. If the
    ''' query itself fails, the properties keep their previous values and only the error state
    ''' changes.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim cds As DataSet
        Dim dt As DataTable
        cds = _SeleccionaLlave()

        If Not _Err Then

            ' Only the first row is read; IDConjunto is matched with equality, so any further rows
            ' are ignored.
            dt = cds.Tables(0)

            If dt.Rows.Count > 0 Then
                ' Assigning through the properties rather than the fields applies the setters'
                ' rounding to UnidadXCaja and Cantidad.
                IDConjunto = dt.Rows(0).Item("IDConjunto")
                IDCompania = dt.Rows(0).Item("IDCompania")
                _NombreBodega = dt.Rows(0).Item("NombreBodega")
                IDProducto = dt.Rows(0).Item("IDProducto")
                _NombreProducto = dt.Rows(0).Item("NombreProducto")
                IDTipoContenedor = dt.Rows(0).Item("IDTipoContenedor")
                _NombreTipoContenedor = dt.Rows(0).Item("NombreTipoContenedor")
                IDContenedor = dt.Rows(0).Item("IDContenedor")
                IDEstadoCalidad = dt.Rows(0).Item("IDEstadoCalidad")
                _NombreEstadoCalidad = dt.Rows(0).Item("NombreEstadoCalidad")
                IDBodega = dt.Rows(0).Item("IDBodega")
                _NombreCompania = dt.Rows(0).Item("NombreCompania")
                ' A NULL column becomes Nothing, and Nothing converts to the type's default, so a
                ' NULL IDUbicacion loads as 0 and a NULL IDPasillo as Nothing.
                IDUbicacion = IIf(dt.Rows(0).IsNull("IDUbicacion"), Nothing, dt.Rows(0).Item("IDUbicacion"))
                _IDNave = IIf(dt.Rows(0).IsNull("IDNave"), Nothing, dt.Rows(0).Item("IDNave"))
                _IDArea = IIf(dt.Rows(0).IsNull("IDArea"), Nothing, dt.Rows(0).Item("IDArea"))
                _IDSector = IIf(dt.Rows(0).IsNull("IDSector"), Nothing, dt.Rows(0).Item("IDSector"))
                _IDPasillo = IIf(dt.Rows(0).IsNull("IDPasillo"), Nothing, dt.Rows(0).Item("IDPasillo"))
                _IDLado = IIf(dt.Rows(0).IsNull("IDLado"), Nothing, dt.Rows(0).Item("IDLado"))
                _PosX = IIf(dt.Rows(0).IsNull("PosX"), Nothing, dt.Rows(0).Item("PosX"))
                _PosY = IIf(dt.Rows(0).IsNull("PosY"), Nothing, dt.Rows(0).Item("PosY"))
                _Capacidad = IIf(dt.Rows(0).IsNull("Capacidad"), Nothing, dt.Rows(0).Item("Capacidad"))
                LoteFabricante = IIf(dt.Rows(0).IsNull("LoteFabricante"), Nothing, dt.Rows(0).Item("LoteFabricante"))
                LoteProveedor = IIf(dt.Rows(0).IsNull("LoteProveedor"), Nothing, dt.Rows(0).Item("LoteProveedor"))
                ' These columns are read without an IsNull check, so a NULL value in them fails
                ' the conversion into the property type.
                CajaXConjunto = dt.Rows(0).Item("CajaXConjunto")
                UnidadXCaja = dt.Rows(0).Item("UnidadXCaja")
                Cantidad = dt.Rows(0).Item("Cantidad")
                FechaReanalisis = IIf(dt.Rows(0).IsNull("FechaReanalisis"), Nothing, dt.Rows(0).Item("FechaReanalisis"))
                FechaCaducidad = dt.Rows(0).Item("FechaCaducidad")
                FechaFabricacion = IIf(dt.Rows(0).IsNull("FechaFabricacion"), Nothing, dt.Rows(0).Item("FechaFabricacion"))
            Else
                ' An empty result counts as an error, and the message names the IDConjunto that
                ' was searched for.
                _Err = True
                _ErrorStr = "Falta información en la entidad InventarioInicial para el IDConjunto " & IDConjunto
            End If
        End If

        ' The DataSet is disposed here because the values have already been copied into the
        ' properties.
        If Not cds Is Nothing Then
            cds.Dispose()
            cds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Filters on IDBodega and IDCompania, then adds one condition for each optional key that is
    ''' set. For example, with IDProducto "P1" and IDUbicacion 5 set, both conditions are appended.
    ''' This query has no Ubicacion join, so it returns no coordinates and keeps rows whose location
    ''' is missing from Ubicacion.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim db As Object, strSQL As String
        Dim cds As DataSet

        db = TipoDB("strConnSQL")

        strSQL = "SELECT II.IDConjunto, II.IDCompania, C.Nombre AS NombreCompania, II.IDProducto, P.Nombre AS NombreProducto, II.IDTipoContenedor, "
        strSQL = strSQL & " TC.Nombre AS NombreTipoContenedor, II.IDContenedor, II.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, II.IDBodega, B.Nombre AS NombreBodega, "
        strSQL = strSQL & " II.IDUbicacion, II.LoteFabricante, II.LoteProveedor, II.CajaXConjunto, II.UnidadXCaja, II.Cantidad, II.FechaReanalisis, II.FechaCaducidad, II.FechaFabricacion"
        strSQL = strSQL & " FROM InventarioInicial AS II INNER JOIN"
        strSQL = strSQL & " Compania AS C ON II.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON II.IDCompania = P.IDCompania AND II.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON II.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON II.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON II.IDBodega = B.IDBodega"
        strSQL = strSQL & " WHERE II.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND II.IDCompania = " & IDCompania.ToString
        If IDConjunto <> Nothing Then
            strSQL = strSQL & " AND II.IDConjunto = '" & _EscapaTexto(IDConjunto) & "'"
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND II.IDProducto = '" & _EscapaTexto(IDProducto) & "'"
        End If
        ' For a Long, Nothing means 0, so an IDUbicacion of 0 adds no location filter.
        If IDUbicacion <> Nothing Then
            strSQL = strSQL & " AND II.IDUbicacion = " & IDUbicacion.ToString
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND II.IDEstadoCalidad = '" & _EscapaTexto(IDEstadoCalidad) & "'"
        End If
        strSQL = strSQL & _ClausulaOrden("II.IDConjunto")

        If _EsTransaccion Then
            cds = db.SeleccionaDB(strSQL, "InventarioInicial", Comando)
        Else
            cds = db.SeleccionaDB(strSQL, "InventarioInicial")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

        Return cds

    End Function
    ''' <summary>
    ''' Turns a TipoBusqueda value into its label: 0 gives "IDConjunto", 1 gives "Bodega" and 2
    ''' gives "Compania"; any other number returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim msg As String
        Select Case Seleccion
            Case TipoBusqueda.IDConjunto
                msg = "IDConjunto"
            Case TipoBusqueda.IDBodega
                msg = "Bodega"
            Case TipoBusqueda.IDCompania
                msg = "Compania"
        End Select
        Return msg
    End Function
    ''' <summary>
    ''' Resets every settable property and the error state so the instance can be filled again. The
    ''' read-only names and location fields, Comando and the transaction flag keep their values.
    ''' </summary>
    Private Sub _Reinicia()


        IDConjunto = Nothing
        IDBodega = Nothing
        IDCompania = Nothing
        IDTipoContenedor = Nothing
        IDContenedor = Nothing
        IDEstadoCalidad = Nothing
        IDProducto = Nothing
        IDUbicacion = Nothing
        LoteFabricante = Nothing
        LoteProveedor = Nothing
        CajaXConjunto = Nothing
        ' Through the setter, Nothing becomes 0 and is rounded, leaving 0.
        UnidadXCaja = Nothing
        Cantidad = Nothing
        FechaReanalisis = Nothing
        FechaCaducidad = Nothing
        FechaFabricacion = Nothing

        _Err = Nothing
        _ErrorStr = Nothing

    End Sub

    ''' <summary>
    ''' Builds a Count(*) over CuentaInventario, filtered either by IDConjunto or by IDBodega. A
    ''' value outside both members leaves the text at String.Empty.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        Dim strSQL As String

        strSQL = String.Empty

        Select Case OpcionCuenta

            Case OpcionCuenta.CuentaPorLlave

                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM CuentaInventario /*InventarioInicial*/ "
                strSQL = strSQL & " WHERE IDConjunto = '" & _EscapaTexto(IDConjunto) & "'"

            Case OpcionCuenta.CuentaPorBodega

                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM CuentaInventario /*InventarioInicial*/ "
                strSQL = strSQL & " WHERE IDBodega= " & IDBodega.ToString

        End Select

        Return strSQL

    End Function
    ''' <summary>
    ''' Returns the number of matching rows, or 0 when the query fails or returns no row. Unlike the
    ''' other methods, it copies Err and ErrorStr only on failure, so a success leaves any earlier
    ''' error in _Err.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        Dim db As Object, strOuter As String, cds As DataSet, dt As DataTable, nRegistros As Integer = 0
        Dim strSQL As String

        db = TipoDB("strConnSQL")

        strOuter = CadenaOuter()

        ' strSQL starts unassigned, and concatenating onto it yields just the built query text.
        strSQL += _CreaCuentaCondicion(OpcionCuenta, strOuter)

        If _EsTransaccion Then
            cds = db.SeleccionaDB(strSQL, "InventarioInicial", Comando)
        Else
            cds = db.SeleccionaDB(strSQL, "InventarioInicial")
        End If

        If Not db.err Then

            dt = cds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' nRegistros is an Integer, so the count is converted before being returned as a
                ' Double.
                nRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
            End If

        Else
            _Err = db.Err
            _ErrorStr = db.ErrorStr
        End If

        ' Both the DataSet and its table are disposed once the count has been read.
        If Not cds Is Nothing Then
            cds.Dispose()
            cds = Nothing
        End If

        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        Return nRegistros

    End Function

    ''' <summary>
    ''' The public members below only forward to their private counterparts, so each one reads the
    ''' properties described on that counterpart.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub EliminaXBodega()
        _EliminaXBodega()
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    Public Sub Modifica(ByVal TipoMod As TipoModificacion)
        _Modifica(TipoMod)
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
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
    ''' Hands the inherited _ComboBusqueda the key column name "IDConjunto" together with the
    ''' caller's control.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDConjunto", ddlBusqueda)
    End Sub
    ''' <summary>
    ''' Exposes the label mapping of _ComboSeleccion; pass an integer that matches a TipoBusqueda
    ''' value.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    ''' <summary>
    ''' Use before reusing the instance for a different row; Comando stays bound.
    ''' </summary>
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    ''' <summary>
    ''' Callers compare the returned count and then check the error state, because a failed query
    ''' also returns 0.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
