' Maps rows of the UbicacionProductoInventario table to and from SQL text built by string
' concatenation. Each row holds the stock of one company's product at one warehouse location, with
' its status, quantity, expiry, lots and pack sizes. Callers set the key and data properties, then
' call a public method such as Agrega, Modifica, Elimina, Selecciona or CuentaPorCondicion. Each
' public method delegates to a private twin that builds the statement, runs it through the object
' from TipoDB("strConnSQL"), and copies db.Err and db.ErrorStr into _Err and _ErrorStr for the
' caller to read. Setting Comando sends every later statement through that command object.
' Throughout, a zero id, empty text or the default Date means "not set", and each method decides
' whether that widens a filter, writes NULL or writes zero.
Imports System.Text.RegularExpressions

Public Class UbicacionProductoInventario_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object handed to EjecutaDB and SeleccionaDB as their extra argument once assigned;
    ''' its type is not checked here.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True on the first assignment to Comando and is never set back to False by this
    ''' class, so once a command has been given, every later statement goes through it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDCompania As Long
    ''' <summary>
    ''' Text key of the product; every statement passes it through ComillasSQL and wraps it in
    ''' quotes, unlike the numeric ids, which go in through ToString.
    ''' </summary>
    Private _IDProducto As String
    ''' <summary>
    ''' The default Date value, written #12:00:00 AM# in the code, means no expiry: inserts and
    ''' plain updates write NULL, deletes and key lookups skip the filter, and EstadoInvPorLlave
    ''' matches IS NULL.
    ''' </summary>
    Private _FechaCaducidad As Date
    Private _IDEstadoInventario As Integer
    ''' <summary>
    ''' Holds a value already rounded by the Cantidad setter; every statement reads it back through
    ''' the property.
    ''' </summary>
    Private _Cantidad As Double
    Private _LoteProveedor As String
    Private _LoteFabricante As String
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreEstadoInventario As String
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
    Private _AgrupaLotProvLotFabFecCad As Integer
    Private _IDUsuario As String

    ''' <summary>
    ''' When True, inserts, plain updates and Ajusta updates also write CajaXConjunto and
    ''' UnidadXCaja, and SeleccionaLlave may filter on them; set through _banInventarioCiclico.
    ''' </summary>
    Private banInventarioCiclico As Boolean = False
    ''' <summary>
    ''' Pack sizes are kept as text and written quoted to the UnidadXCaja and CajaXConjunto columns,
    ''' except when _Agrega writes an unset one as 0.
    ''' </summary>
    Private UnidadesXCaja As String
    Private CajasXConjunto As String

    Public Property Comando() As Object
        Get
            Return (_Comando)
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment, Nothing included, switches all later statements to the two- and
            ' three-argument EjecutaDB and SeleccionaDB calls that take the command.
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return (_IDBodega)
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDUbicacion() As Long
        Get
            Return (_IDUbicacion)
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return (_IDCompania)
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDProducto() As String
        Get
            Return (_IDProducto)
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Public Property IDEstadoInventario() As Integer
        Get
            Return (_IDEstadoInventario)
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInventario = Value
        End Set
    End Property
    Public Property Cantidad() As Double
        Get
            ' Rounded both when stored and when read, so every SQL statement receives the rounded
            ' figure. With nDECIMALES at 2, a value of 1.2345678 becomes 1.23. Math.Round sends
            ' halves to the even digit, so 0.125 becomes 0.12.
            Return (Math.Round(_Cantidad, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property FechaCaducidad() As Date
        Get
            Return (_FechaCaducidad)
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property
    ''' <summary>
    ''' This and the other read-only name and coordinate properties are filled only by
    ''' SeleccionaProceso from the joined key query. Reinicia does not clear them.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return (_NombreBodega)
        End Get
    End Property
    Public ReadOnly Property NombreCompania() As String
        Get
            Return (_NombreCompania)
        End Get
    End Property
    Public ReadOnly Property NombreEstadoInventario() As String
        Get
            Return (_NombreEstadoInventario)
        End Get
    End Property
    Public ReadOnly Property NombreProducto() As String
        Get
            Return (_NombreProducto)
        End Get
    End Property
    Public ReadOnly Property IDNave() As Integer
        Get
            Return (_IDNave)
        End Get
    End Property
    Public ReadOnly Property IDArea() As Integer
        Get
            Return (_IDArea)
        End Get
    End Property
    Public ReadOnly Property IDSector() As Integer
        Get
            Return (_IDSector)
        End Get
    End Property
    Public ReadOnly Property IDPasillo() As String
        Get
            Return (_IDPasillo)
        End Get
    End Property
    Public ReadOnly Property IDLado() As Integer
        Get
            Return (_IDLado)
        End Get
    End Property
    Public ReadOnly Property PosX() As Integer
        Get
            Return (_PosX)
        End Get
    End Property
    Public ReadOnly Property PosY() As Integer
        Get
            Return (_PosY)
        End Get
    End Property
    ''' <summary>
    ''' The Double field is converted to Integer on read, which rounds to the nearest whole number
    ''' with halves going to the even one: 12.5 reads as 12 and 13.5 as 14.
    ''' </summary>
    Public ReadOnly Property Capacidad() As Integer
        Get
            Return (_Capacidad)
        End Get
    End Property
    ''' <summary>
    ''' This and the next three classification ids, plus IDLineaVenta, filter only the grouped
    ''' status queries; zero means no filter.
    ''' </summary>
    Public Property IDTipoProducto() As Integer
        Get
            Return (_IDTipoProducto)
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProducto = Value
        End Set
    End Property
    Public Property IDDivisionProducto() As Integer
        Get
            Return (_IDDivisionProducto)
        End Get
        Set(ByVal Value As Integer)
            _IDDivisionProducto = Value
        End Set
    End Property
    Public Property IDGrupoProducto() As Integer
        Get
            Return (_IDGrupoProducto)
        End Get
        Set(ByVal Value As Integer)
            _IDGrupoProducto = Value
        End Set
    End Property
    Public Property IDFamiliaProducto() As Integer
        Get
            Return (_IDFamiliaProducto)
        End Get
        Set(ByVal Value As Integer)
            _IDFamiliaProducto = Value
        End Set
    End Property
    Public Property IDLineaVenta() As Integer
        Get
            Return (_IDLineaVenta)
        End Get
        Set(ByVal Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property
    ''' <summary>
    ''' User whose rows in UsuarioBodegaCompania for the current bodega limit which companies the
    ''' PorUbicacion query returns.
    ''' </summary>
    Public Property IDUsuario() As String
        Get
            Return (_IDUsuario)
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property


    ''' <summary>
    ''' This and the next two underscore-named properties are the public accessors for the
    ''' cycle-count flag and the two pack-size fields.
    ''' </summary>
    Public Property _banInventarioCiclico() As Boolean
        Get
            Return (Me.banInventarioCiclico)
        End Get
        Set(ByVal Value As Boolean)
            Me.banInventarioCiclico = Value
        End Set
    End Property
    Public Property _UnidadesXCaja() As String
        Get
            Return (Me.UnidadesXCaja)
        End Get
        Set(ByVal Value As String)
            Me.UnidadesXCaja = Value
        End Set
    End Property

    Public Property _CajasXConjunto() As String
        Get
            Return (Me.CajasXConjunto)
        End Get
        Set(ByVal Value As String)
            Me.CajasXConjunto = Value
        End Set
    End Property

    Public Property LoteProveedor() As String
        Get
            Return (_LoteProveedor)
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property

    Public Property LoteFabricante() As String
        Get
            Return (_LoteFabricante)
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property

    Public Property AgrupaLotProvLotFabFecCad() As Integer
        Get
            Return (_AgrupaLotProvLotFabFecCad)
        End Get
        Set(ByVal Value As Integer)
            _AgrupaLotProvLotFabFecCad = Value
        End Set
    End Property

#Region "Metodos Generador"

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal: a lot code L'12
    ''' becomes L''12. Every text value concatenated into the statements below passes through here.
    ''' </summary>
    Private Function ComillasSQL(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Checks caller-supplied ordering. Both CampoOrdena and TipoOrdena must be set. TipoOrdena,
    ''' once trimmed and upper-cased, must be ASC or DESC, so " desc " passes. CampoOrdena may
    ''' contain only word characters, dots, square brackets, commas and spaces, up to the true end
    ''' of the string. "UPI.Cantidad, P.Nombre" passes; a value with a quote, semicolon, parenthesis
    ''' or hyphen fails. On failure every caller uses its own fixed ORDER BY.
    ''' </summary>
    Private Function OrdenValido() As Boolean
        If CampoOrdena Is Nothing OrElse TipoOrdena Is Nothing Then
            Return False
        End If
        Dim tipo As String = TipoOrdena.Trim().ToUpperInvariant()
        Return (tipo = "ASC" OrElse tipo = "DESC") AndAlso _
            Regex.IsMatch(CampoOrdena, "^[\w\.\[\], ]+\z")
    End Function

    ''' <summary>
    ''' Inserts one row from the current properties. The column list and the VALUES list are built
    ''' in separate passes that must stay parallel. The pack-size pair joins both lists only when
    ''' banInventarioCiclico is set, and the two lots always come last.
    ''' </summary>
    Private Sub _Agrega()
        Dim db As Object
        Dim strsql As String
        Dim strCB As String

        db = TipoDB("strConnSQL")
        strsql = "INSERT INTO UbicacionProductoInventario(IDBodega, IDUbicacion," & _
        " IDCompania, IDProducto, IDEstadoInventario, Cantidad, FechaCaducidad"

        If banInventarioCiclico Then
            strsql = strsql & ", CajaXConjunto, UnidadXCaja "
        End If

        strsql = strsql & ", LoteProveedor, LoteFabricante"

        ' IIf evaluates both arms, so FormateaFecha runs even for the default date; only the
        ' chosen result depends on the test. An unset expiry is inserted as NULL.
        strsql = strsql & ")" & _
            " VALUES(" & _
            IDBodega.ToString & "," & _
            IDUbicacion.ToString & "," & _
            IDCompania.ToString & ",'" & _
            ComillasSQL(IDProducto) & "'," & _
            IDEstadoInventario.ToString & "," & _
            Cantidad.ToString & "," & _
            IIf(FechaCaducidad = #12:00:00 AM#, "Null", FormateaFecha(FechaCaducidad)) & ", "

        If banInventarioCiclico Then
            ' For strings, = Nothing is also true for empty text. An unset or empty pack size is
            ' therefore written as the bare number 0, and a set one is quoted. The order
            ' CajaXConjunto, then UnidadXCaja, matches the column list built above.
            strsql = strsql & _
                IIf(CajasXConjunto = Nothing, "0", "'" & ComillasSQL(CajasXConjunto) & "'") & ", " & _
                IIf(UnidadesXCaja = Nothing, "0", "'" & ComillasSQL(UnidadesXCaja) & "'") & ", "
        End If

        ' Unset or empty lots are stored as NULL rather than empty text. The EstadoInvPorLlave
        ' update relies on this, because its IS NULL test matches these rows.
        strsql = strsql & _
            IIf(LoteProveedor = Nothing, "Null", "'" & ComillasSQL(LoteProveedor) & "'") & ", " & _
            IIf(LoteFabricante = Nothing, "Null", "'" & ComillasSQL(LoteFabricante) & "'") & " " & _
            ")"

        ' This dispatch appears in every executing method. With a Comando given, the statement
        ' runs on it; otherwise EjecutaDB runs it alone. Failures are not thrown here; they are
        ' only copied into _Err and _ErrorStr.
        If _EsTransaccion Then
            Call db.EjecutaDB(strsql, Comando)
        Else
            Call db.EjecutaDB(strsql)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub

    ''' <summary>
    ''' Bulk copy from the InventarioCiclicoImportacion table of the interface database. Its name
    ''' comes from ObtieneNombreDB and goes into a name of the form db..table, which uses the
    ''' default schema. When no name is found, _Err is set and nothing runs.
    ''' </summary>
    Private Sub _Agrega(ByVal bInterfaz As Boolean)
        Dim db As Object
        Dim strsql As String
        Dim strNombreBDInterfaz As String

        strNombreBDInterfaz = ObtieneNombreDB("strConnInterfaz")
        If strNombreBDInterfaz = Nothing Then
            _Err = True
            _ErrorStr = "No se puede obtener el nombre de la base de datos de la Interfaz"
            Exit Sub
        End If

        db = TipoDB("strConnSQL")
        ' Import rows are summed per bodega, location, company, product, pack sizes and both lots,
        ' with the status written as 10 and the latest expiry kept. Expiry is not grouped, so rows
        ' of 4 and 6 units sharing key and lots but with different expiries become one row of 10
        ' carrying the later date.
        strsql = _
            "INSERT INTO UbicacionProductoInventario (IDBodega, IDUbicacion, IDCompania, IDProducto, Cantidad, IDEstadoInventario, FechaCaducidad, CajaXConjunto, UnidadXCaja, LoteProveedor, LoteFabricante) " & _
            " SELECT IDBodega, IDUbicacion, IDCompania, IDProducto, SUM(Cantidad) Cantidad, 10 IDEstadoInventario, Max(FechaCaducidad) FechaCaducidad, CajaXConjunto, UnidadXCaja, LoteProveedor, LoteFabricante" & _
            " FROM " & strNombreBDInterfaz & "..InventarioCiclicoImportacion" & _
            " WHERE 1=1"
        ' Each id filter applies only when the id is non-zero, and the product filter only when
        ' the product is non-empty. With no key set, the whole import table is loaded.
        If MyClass.IDBodega <> 0 Then
            strsql = strsql & " AND IDBodega = " & MyClass.IDBodega.ToString
        End If
        If MyClass.IDUbicacion <> 0 Then
            strsql = strsql & " AND IDUbicacion = " & MyClass.IDUbicacion.ToString
        End If
        If MyClass.IDCompania <> 0 Then
            strsql = strsql & " AND IDCompania = " & MyClass.IDCompania.ToString
        End If
        If MyClass.IDProducto <> vbNullString Then
            strsql = strsql & " AND IDProducto = '" & ComillasSQL(MyClass.IDProducto) & "'"
        End If

        strsql = strsql & " GROUP BY IDBodega, IDUbicacion, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, LoteProveedor, LoteFabricante"
        If _EsTransaccion Then
            Call db.EjecutaDB(strsql, Comando)
        Else
            Call db.EjecutaDB(strsql)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub


    ''' <summary>
    ''' Deletes by bodega, location, company and product. Expiry and lots narrow the match only when
    ''' set, so with them unset every row of that product at that location is removed, whatever its
    ''' lot or date. Pack sizes never narrow it.
    ''' </summary>
    Private Sub _Elimina()
        Dim db As Object
        Dim strsql As String

        db = TipoDB("strConnSQL")
        strsql = "DELETE FROM UbicacionProductoInventario"
        strsql = strsql & " WHERE IDBodega = " & IDBodega.ToString
        strsql = strsql & " AND IDUbicacion = " & IDUbicacion.ToString
        strsql = strsql & " AND IDCompania = " & IDCompania.ToString
        strsql = strsql & " AND IDProducto = '" & ComillasSQL(IDProducto) & "'"
        If FechaCaducidad <> #12:00:00 AM# Then
            strsql = strsql & " AND FechaCaducidad = " & _
                FormateaFecha(FechaCaducidad)
        End If
        If LoteProveedor <> vbNullString Then
            strsql = strsql & " AND LoteProveedor = '" & ComillasSQL(LoteProveedor) & "'"
        End If
        If LoteFabricante <> vbNullString Then
            strsql = strsql & " AND LoteFabricante = '" & ComillasSQL(LoteFabricante) & "'"
        End If
        If _EsTransaccion Then
            Call db.EjecutaDB(strsql, Comando)
        Else
            Call db.EjecutaDB(strsql)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Empties the location: every company, product, lot and status stored under this IDBodega and
    ''' IDUbicacion is deleted.
    ''' </summary>
    Private Sub _EliminaXUbicacion()
        Dim db As Object
        Dim strsql As String

        db = TipoDB("strConnSQL")
        strsql = "DELETE FROM UbicacionProductoInventario"
        strsql = strsql & " WHERE IDBodega = " & IDBodega.ToString
        strsql = strsql & " AND IDUbicacion = " & IDUbicacion.ToString
        If _EsTransaccion Then
            Call db.EjecutaDB(strsql, Comando)
        Else
            Call db.EjecutaDB(strsql)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Overwrites status, quantity and expiry with the current values rather than adding to them;
    ''' TipoModificacion.Ajusta is the adding form.
    ''' </summary>
    Private Sub _Modifica()
        Dim db As Object
        Dim strsql As String

        db = TipoDB("strConnSQL")
        strsql = "UPDATE UbicacionProductoInventario"
        strsql = strsql & " SET IDEstadoInventario = " & IDEstadoInventario.ToString & ","
        strsql = strsql & " Cantidad = " & Cantidad.ToString & ","
        strsql = strsql & _
            " FechaCaducidad = " & _
            IIf(FechaCaducidad = #12:00:00 AM#, "Null", _
            FormateaFecha(FechaCaducidad))
        ' IsNothing is true only for Nothing, so empty text is written here as '', whereas _Agrega
        ' writes 0 for it.
        If banInventarioCiclico Then
            strsql = strsql & _
                " , CajaXConjunto=" & IIf(IsNothing(CajasXConjunto), "NULL", _
                "'" & ComillasSQL(CajasXConjunto) & "'")
            strsql = strsql & ", UnidadXCaja=" & IIf(IsNothing(UnidadesXCaja), "NULL", _
                "'" & ComillasSQL(UnidadesXCaja) & "'") & ""
        End If
        ' Expiry date and pack sizes are not part of the WHERE clause, and lots narrow it only
        ' when set. With lots unset, every row of the product at the location gets the same
        ' status, quantity and expiry.
        strsql = strsql & " WHERE IDBodega = " & IDBodega.ToString
        strsql = strsql & " AND IDUbicacion = " & IDUbicacion.ToString
        strsql = strsql & " AND IDCompania = " & IDCompania.ToString
        strsql = strsql & " AND IDProducto = '" & ComillasSQL(IDProducto) & "'"
        If LoteProveedor <> vbNullString Then
            strsql = strsql & " AND LoteProveedor = '" & ComillasSQL(LoteProveedor) & "'"
        End If
        If LoteFabricante <> vbNullString Then
            strsql = strsql & " AND LoteFabricante = '" & ComillasSQL(LoteFabricante) & "'"
        End If
        If _EsTransaccion Then
            Call db.EjecutaDB(strsql, Comando)
        Else
            Call db.EjecutaDB(strsql)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds, without running, the UPDATE for one of three modes. Ajusta adds Cantidad to the
    ''' stored quantity, so Cantidad -5 on a row holding 20 gives "Cantidad = Cantidad + -5" and
    ''' leaves 15. EstadoInvPorUbicacion sets the status of every row at the location.
    ''' EstadoInvPorLlave sets the status of one exact key, lot and expiry combination.
    ''' </summary>
    Private Function _CreaCadenaModificacion( _
            ByVal TipoMod As TipoModificacion) As String

        Dim strsql As String

        strsql = "UPDATE UbicacionProductoInventario" & _
            " SET "
        Select Case TipoMod

            Case TipoModificacion.Ajusta
                strsql = strsql & _
                    " Cantidad = " & "Cantidad + " & Cantidad.ToString & ","
                ' Expiry is replaced, not merged, so an Ajusta with no date set nulls the stored
                ' one.
                strsql = strsql & _
                    " FechaCaducidad = " & _
                    IIf(FechaCaducidad = #12:00:00 AM#, "Null", _
                    FormateaFecha(FechaCaducidad))
                If banInventarioCiclico Then
                    strsql = strsql & _
                        " , CajaXConjunto=" & IIf(IsNothing(CajasXConjunto), "NULL", _
                        "'" & ComillasSQL(CajasXConjunto) & "'")
                    strsql = strsql & ", UnidadXCaja=" & IIf(IsNothing(UnidadesXCaja), "NULL", _
                        "'" & ComillasSQL(UnidadesXCaja) & "'") & ""
                End If
                strsql = strsql & _
                    " WHERE IDBodega = " & IDBodega.ToString
                strsql = strsql & _
                    " AND IDUbicacion = " & IDUbicacion.ToString
                strsql = strsql & _
                    " AND IDCompania = " & IDCompania.ToString
                strsql = strsql & _
                    " AND IDProducto = '" & ComillasSQL(IDProducto) & "'"

                ' These narrowing tests use IsNothing, so empty text still adds a filter on = '',
                ' and that filter does not match NULL columns.
                If Not IsNothing(CajasXConjunto) Then
                    strsql = strsql & " AND CajaXConjunto = '" & ComillasSQL(CajasXConjunto) & "'"
                End If

                If Not IsNothing(UnidadesXCaja) Then
                    strsql = strsql & " AND UnidadXCaja = '" & ComillasSQL(UnidadesXCaja) & "'"
                End If

                If Not IsNothing(LoteProveedor) Then
                    strsql = strsql & " AND LoteProveedor = '" & ComillasSQL(LoteProveedor) & "'"
                End If

                If Not IsNothing(LoteFabricante) Then
                    strsql = strsql & " AND LoteFabricante = '" & ComillasSQL(LoteFabricante) & "'"
                End If

            Case TipoModificacion.EstadoInvPorUbicacion
                strsql = strsql & _
                    " IDEstadoInventario = " & _
                    IDEstadoInventario.ToString
                strsql = strsql & _
                    " WHERE IDBodega = " & IDBodega.ToString
                strsql = strsql & _
                    " AND IDUbicacion = " & IDUbicacion.ToString

            Case TipoModificacion.EstadoInvPorLlave
                strsql = strsql & _
                    " IDEstadoInventario = " & _
                    IDEstadoInventario.ToString
                strsql = strsql & _
                    " WHERE IDBodega = " & IDBodega.ToString
                strsql = strsql & _
                    " AND IDUbicacion = " & IDUbicacion.ToString
                strsql = strsql & _
                    " AND IDCompania = " & IDCompania.ToString
                strsql = strsql & _
                    " AND IDProducto = '" & ComillasSQL(IDProducto) & "'"

                ' Unlike Ajusta, the lots and the date always take part here. Unset or empty lots
                ' and the default date match IS NULL, so only the row whose lots and expiry are
                ' exactly as given, absence included, changes status.
                strsql = strsql & " AND LoteFabricante " & IIf(LoteFabricante = Nothing, " Is Null", " = '" & ComillasSQL(LoteFabricante) & "'")
                strsql = strsql & " AND LoteProveedor " & IIf(LoteProveedor = Nothing, " Is Null", " = '" & ComillasSQL(LoteProveedor) & "'")

                strsql = strsql & " AND FechaCaducidad " & IIf(FechaCaducidad = #12:00:00 AM#, " Is Null", " = " & FormateaFecha(FechaCaducidad))

        End Select

        Return (strsql)

    End Function

    ''' <summary>
    ''' Runs the UPDATE text from _CreaCadenaModificacion, with the usual Comando dispatch and error
    ''' copy.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim db As Object
        Dim strsql As String

        db = TipoDB("strConnSQL")
        strsql = _CreaCadenaModificacion(TipoMod)

        If _EsTransaccion Then
            Call db.EjecutaDB(strsql, Comando)
        Else
            Call db.EjecutaDB(strsql)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists stock for IDBodega and IDCompania across all locations; IDUbicacion is not used. Inner
    ''' joins to Compania, Producto, Bodega, Ubicacion and EstadoInventario leave out any stock row
    ''' that lacks one of those master rows. Lots and pack sizes are not returned.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim db As Object
        Dim ds As DataSet
        Dim strsql As String

        db = TipoDB("strConnSQL")
        strsql = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, " & _
            " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, " & _
            " UPI.FechaCaducidad" & _
            " FROM UbicacionProductoInventario AS UPI INNER JOIN" & _
            " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN" & _
            " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN" & _
            " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN" & _
            " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN" & _
            " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario" & _
            " WHERE UPI.IDBodega = " & IDBodega.ToString & _
            " AND UPI.IDCompania = " & IDCompania.ToString
        ' Or does not short-circuit, so OrdenValido always runs; it handles Nothing itself.
        ' Comparing with vbNullString is true for both Nothing and empty text. The caller's order
        ' is used only when it passes OrdenValido.
        If (CampoOrdena = vbNullString) Or _
            (TipoOrdena = vbNullString) Or _
            Not OrdenValido() Then
            strsql = strsql & _
                " ORDER BY UPI.IDBodega,UPI.IDUbicacion,UPI.IDCompania,UPI.IDProducto"
        Else
            strsql = strsql & " ORDER BY " & CampoOrdena & " " & _
                TipoOrdena
        End If
        If _EsTransaccion Then
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario", Comando)
        Else
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return (ds)
    End Function

    ''' <summary>
    ''' SELECT text for one location and one status, across all companies, returning lots and pack
    ''' sizes. Ubicacion is not joined, so no coordinates come back.
    ''' </summary>
    Private Function _CreaPorUbicacionEstadoInventario() As String
        Dim strsql As String

        strsql = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, " & _
            " UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, UPI.FechaCaducidad, UPI.CajaXConjunto, UPI.UnidadXCaja, UPI.LoteProveedor, " & _
            " UPI.LoteFabricante" & _
            " FROM UbicacionProductoInventario AS UPI INNER JOIN" & _
            " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN" & _
            " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN" & _
            " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN" & _
            " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"

        strsql = strsql & " WHERE UPI.IDBodega = " & IDBodega.ToString
        strsql = strsql & " AND UPI.IDUbicacion = " & _
            IDUbicacion.ToString
        strsql = strsql & " AND UPI.IDEstadoInventario = " & _
            IDEstadoInventario.ToString
        If (CampoOrdena = vbNullString) Or _
            (TipoOrdena = vbNullString) Or _
            Not OrdenValido() Then
            ' The default order adds pack sizes and lots, so the rows of one product come out in a
            ' fixed sequence.
            strsql = strsql & _
                " ORDER BY UPI.IDBodega, UPI.IDUbicacion, UPI.IDCompania, UPI.IDProducto, UPI.CajaXConjunto, UPI.UnidadXCaja, UPI.LoteProveedor, UPI.LoteFabricante"
        Else
            strsql = strsql & " ORDER BY " & CampoOrdena & " " & _
                TipoOrdena
        End If
        Return (strsql)
    End Function

    ''' <summary>
    ''' Returns only the GROUP BY clause for the two grouped options. It must list exactly the
    ''' non-aggregated columns that _CreaProyeccionEstadoInventario selects for the same option, so
    ''' a column added to one needs the same change in the other. strsql starts as Nothing, which
    ''' concatenation treats as empty text, so other options get an empty clause.
    ''' </summary>
    Private Function _CreaAgrupadoEstadoInventario( _
            ByVal OpcionConsulta As OpcionConsulta) As String

        Dim strsql As String

        Select Case OpcionConsulta

            Case UbicacionProductoInventario_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion
                strsql = strsql & " GROUP BY UPI.IDBodega, B.Nombre, UPI.IDUbicacion, "
                strsql = strsql & " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                strsql = strsql & " UPI.IDCompania, C.Nombre, UPI.IDProducto, P.Nombre,"
                strsql = strsql & " UPI.IDEstadoInventario, EI.Nombre, UPI.LoteProveedor, UPI.LoteFabricante"

            Case UbicacionProductoInventario_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto
                strsql = strsql & " GROUP BY UPI.IDCompania, C.Nombre, UPI.IDProducto, P.Nombre,"
                strsql = strsql & " UPI.IDEstadoInventario, EI.Nombre, UPI.LoteProveedor, UPI.LoteFabricante"
        End Select

        Return (strsql)

    End Function

    ''' <summary>
    ''' SELECT list for the grouped cycle-count view. Both options give the same column names in the
    ''' same order, and the product option fills the bodega, location and coordinate columns with
    ''' NULL, so either result binds the same way. CantidadCC sums quantities and FechaCaducidadCC
    ''' keeps the latest expiry. CantidadSis and Diferencia are constant 0 columns.
    ''' </summary>
    Private Function _CreaProyeccionEstadoInventario( _
            ByVal OpcionConsulta As OpcionConsulta) As String

        Dim strsql As String

        Select Case OpcionConsulta

            Case UbicacionProductoInventario_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion

                strsql = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion,"
                strsql = strsql & " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
                strsql = strsql & " UPI.IDCompania, C.Nombre AS NombreCompania,"
                strsql = strsql & " UPI.IDProducto, P.Nombre AS NombreProducto, UPI.IDEstadoInventario,"
                strsql = strsql & " EI.Nombre As NombreEstadoInventario, UPI.LoteProveedor, UPI.LoteFabricante, 0 CantidadSis, SUM(Cantidad) AS CantidadCC, 0 Diferencia, Max(UPI.FechaCaducidad) FechaCaducidadCC"

            Case UbicacionProductoInventario_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto

                strsql = "SELECT NULL AS IDBodega, NULL AS NombreBodega, NULL AS IDUbicacion,"
                strsql = strsql & " NULL AS IDNave, NULL AS IDArea, NULL AS IDSector, NULL AS IDPasillo, NULL AS IDLado, NULL AS PosX, NULL AS PosY,"
                strsql = strsql & " UPI.IDCompania, C.Nombre AS NombreCompania,"
                strsql = strsql & " UPI.IDProducto, P.Nombre NombreProducto, UPI.IDEstadoInventario,"
                strsql = strsql & " EI.Nombre As NombreEstadoInventario, UPI.LoteProveedor, UPI.LoteFabricante, 0 CantidadSis, SUM(Cantidad) AS CantidadCC, 0 Diferencia, Max(UPI.FechaCaducidad) FechaCaducidadCC"

        End Select

        Return (strsql)

    End Function

    ''' <summary>
    ''' Builds the query in a fixed order: projection, joins, filters, GROUP BY, then ORDER BY.
    ''' Separate helpers supply the pieces, and only this concatenation order keeps them consistent.
    ''' </summary>
    Private Function _CreaPorUbicacionEstadoInventarioAgrupado( _
            ByVal OpcionConsulta As OpcionConsulta) As String
        Dim strsql As String

        strsql = _CreaProyeccionEstadoInventario(OpcionConsulta)
        strsql = strsql & " FROM UbicacionProductoInventario AS UPI INNER JOIN"
        strsql = strsql & " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN"
        strsql = strsql & " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN"
        strsql = strsql & " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN"
        strsql = strsql & " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN"
        strsql = strsql & " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"
        ' WHERE 1 = 1 lets every optional filter below start with AND, whether or not an earlier
        ' filter was added.
        strsql = strsql & " WHERE 1 = 1"

        If MyClass.IDBodega <> 0 Then
            strsql = strsql & " AND UPI.IDBodega = " & MyClass.IDBodega.ToString
        End If

        If MyClass.IDUbicacion <> 0 Then
            strsql = strsql & " AND UPI.IDUbicacion = " & MyClass.IDUbicacion.ToString
        End If

        If MyClass.IDCompania <> 0 Then
            strsql = strsql & " AND UPI.IDCompania = " & MyClass.IDCompania.ToString
        End If

        If MyClass.IDProducto <> vbNullString Then
            strsql = strsql & " AND UPI.IDProducto = '" & ComillasSQL(MyClass.IDProducto) & "'"
        End If

        ' An Integer compared with Nothing is compared with 0, so this filter and the
        ' classification filters below apply only to non-zero ids. Status or classification 0
        ' cannot be selected.
        If MyClass.IDEstadoInventario <> Nothing Then
            strsql = strsql & " AND UPI.IDEstadoInventario = " & MyClass.IDEstadoInventario.ToString
        End If

        If MyClass.IDTipoProducto <> Nothing Then
            strsql = strsql & " AND P.IDTipoProducto = " & MyClass.IDTipoProducto.ToString
        End If

        If MyClass.IDDivisionProducto <> Nothing Then
            strsql = strsql & " AND P.IDDivisionProducto = " & MyClass.IDDivisionProducto.ToString
        End If

        If MyClass.IDGrupoProducto <> Nothing Then
            strsql = strsql & " AND P.IDGrupoProducto = " & MyClass.IDGrupoProducto.ToString
        End If

        If MyClass.IDFamiliaProducto <> Nothing Then
            strsql = strsql & " AND P.IDFamiliaProducto = " & MyClass.IDFamiliaProducto.ToString
        End If

        If MyClass.IDLineaVenta <> Nothing Then
            strsql = strsql & " AND P.IDLineaVenta = " & MyClass.IDLineaVenta.ToString
        End If

        strsql = strsql & _CreaAgrupadoEstadoInventario(OpcionConsulta)

        ' A caller's order must name grouped or aggregated columns, or the database rejects the
        ' query. The default order differs by option because the product option groups no bodega
        ' or location columns.
        If (CampoOrdena = vbNullString) Or _
            (TipoOrdena = vbNullString) Or _
            Not OrdenValido() Then
            strsql = strsql & _
                IIf(OpcionConsulta = UbicacionProductoInventario_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto, _
                " ORDER BY UPI.IDCompania, UPI.IDProducto", _
                " ORDER BY UPI.IDBodega, UPI.IDUbicacion, UPI.IDCompania, UPI.IDProducto")
        Else
            strsql = strsql & " ORDER BY " & CampoOrdena & " " & _
                TipoOrdena
        End If

        Return (strsql)
    End Function

    ''' <summary>
    ''' Per-location listing with one label column of the form "id name FecCad date LoteProv lot
    ''' LoteFab lot". Style 103 formats the date as dd/mm/yyyy, and N/A replaces missing parts.
    ''' Product A100 named Tornillo, with no expiry and only manufacturer lot L7, reads "A100
    ''' Tornillo FecCad N/A LoteProv N/A LoteFab L7". Under SQL Server's default null concatenation,
    ''' a NULL product name makes the whole label NULL.
    ''' </summary>
    Private Function _CreaPorUbicacion() As String
        Dim strsql As String

        strsql = "SELECT UPI.IDProducto + ' ' + P.Nombre + ' FecCad ' + ISNULL(CONVERT(VARCHAR, UPI.FechaCaducidad, 103), 'N/A') + ' LoteProv ' + ISNULL(UPI.LoteProveedor, 'N/A') "
        strsql = strsql & " + ' LoteFab ' + ISNULL(UPI.LoteFabricante, 'N/A') AS Producto, UPI.IDProducto, P.Nombre AS NombreProducto, UPI.IDEstadoInventario, "
        strsql = strsql & " EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, UPI.FechaCaducidad, UPI.LoteProveedor,UPI.LoteFabricante "
        strsql = strsql & " FROM UbicacionProductoInventario AS UPI INNER JOIN"
        strsql = strsql & " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN"
        strsql = strsql & " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario"
        strsql = strsql & " WHERE  UPI.IDBodega = " & IDBodega.ToString
        strsql = strsql & " AND UPI.IDUbicacion = " & IDUbicacion.ToString

        If IDCompania <> 0 Then
            strsql = strsql & " AND UPI.IDCompania= " & IDCompania.ToString
        End If

        ' The user filter is always added: only companies linked to IDUsuario for this bodega in
        ' UsuarioBodegaCompania are returned, on top of the optional IDCompania filter.
        strsql = strsql & " AND UPI.IDCompania IN "
        strsql = strsql & " (SELECT IDCompania FROM UsuarioBodegaCompania"
        strsql = strsql & " WHERE IDBodega = " & IDBodega.ToString
        strsql = strsql & " AND IDUsuario = '" & ComillasSQL(IDUsuario) & "')"

        If (CampoOrdena = vbNullString) Or _
            (TipoOrdena = vbNullString) Or _
            Not OrdenValido() Then
            strsql = strsql & " ORDER BY UPI.IDBodega, UPI.IDUbicacion, UPI.IDCompania, UPI.IDProducto"
        Else
            strsql = strsql & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return (strsql)
    End Function

    Private Function _CreaCondicion( _
            ByVal OpcionConsulta As OpcionConsulta, _
            ByVal cadOuter As String) As String
        Dim strsql As String

        ' Sends each OpcionConsulta to its SELECT builder; an unlisted value leaves strsql as
        ' Nothing.
        Select Case OpcionConsulta

            Case OpcionConsulta.PorUbicacionEstadoInventario
                strsql = _CreaPorUbicacionEstadoInventario()

            Case OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion, _
                OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto
                strsql = _CreaPorUbicacionEstadoInventarioAgrupado(OpcionConsulta)

            Case OpcionConsulta.PorUbicacion
                strsql = _CreaPorUbicacion()

        End Select
        Return (strsql)
    End Function
    ''' <summary>
    ''' Takes an Integer because the public overload passes CInt of the enum. Select Case then
    ''' compares it with enum members by value, so the enum's declaration order (0 to 3) is what
    ''' links the two.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim db As Object
        Dim cadOuter As String
        Dim strsql As String
        Dim ds As DataSet

        db = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        strsql = _CreaCondicion(OpcionConsulta, cadOuter)
        If _EsTransaccion Then
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario", Comando)
        Else
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return (ds)
    End Function

    ''' <summary>
    ''' Returns the stock for one full key with the names and coordinates of its location, summed
    ''' per lot and expiry combination. Pack sizes are not grouped, so rows that differ only in pack
    ''' size add together. With lots and expiry unset, each lot and expiry combination comes back as
    ''' a separate row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim db As Object
        Dim ds As DataSet
        Dim strsql As String

        db = TipoDB("strConnSQL")

        strsql = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, " & _
            " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, " & _
            " SUM(UPI.Cantidad) AS Cantidad" & " ,UPI.LoteProveedor,UPI.LoteFabricante,UPI.FechaCaducidad" & _
            " FROM UbicacionProductoInventario AS UPI INNER JOIN" & _
            " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN" & _
            " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN" & _
            " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN" & _
            " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN" & _
            " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario" & _
            " WHERE UPI.IDBodega = " & IDBodega.ToString & _
            " AND UPI.IDUbicacion = " & IDUbicacion.ToString & _
            " AND UPI.IDCompania = " & IDCompania.ToString & _
            " AND UPI.IDProducto = '" & ComillasSQL(IDProducto) & "'"

        If LoteProveedor <> vbNullString Then
            strsql = strsql & " AND UPI.LoteProveedor='" & ComillasSQL(LoteProveedor) & "'"
        End If
        If LoteFabricante <> vbNullString Then
            strsql = strsql & " AND UPI.LoteFabricante='" & ComillasSQL(LoteFabricante) & "'"
        End If
        If FechaCaducidad <> #12:00:00 AM# Then
            strsql = strsql & " AND UPI.FechaCaducidad = " & _
                FormateaFecha(FechaCaducidad)
        End If


        ' Pack-size filters apply only in cycle-count mode, and only when the value is non-empty.
        If banInventarioCiclico = True Then
            If CajasXConjunto <> vbNullString Then
                strsql = strsql & " AND UPI.CajaXConjunto='" & ComillasSQL(CajasXConjunto) & "'"
            End If
            If UnidadesXCaja <> vbNullString Then
                strsql = strsql & " AND UPI.UnidadXCaja='" & ComillasSQL(UnidadesXCaja) & "'"
            End If
        End If
        ' The grouping must include every non-aggregated column selected above; a column added to
        ' the SELECT needs adding here or in the lot line below.
        strsql = strsql & "GROUP BY UPI.IDBodega, B.Nombre, UPI.IDUbicacion, UPI.IDCompania, C.Nombre,  " & _
            "UPI.IDProducto, P.Nombre, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, " & _
            "U.Capacidad, UPI.IDEstadoInventario, EI.Nombre "

        strsql = strsql & " ,UPI.LoteProveedor,UPI.LoteFabricante,UPI.FechaCaducidad"
        If _EsTransaccion Then

            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario", Comando)
        Else

            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return (ds)
    End Function

    Private Enum TipoBusqueda
        IDBodega
        IDCompania
    End Enum

    ''' <summary>
    ''' Searches within IDBodega and IDCompania, which are always in the WHERE, so zero matches only
    ''' rows stored with 0. CampoBusca acts only when it is "IDEstadoInventario"; any other value
    ''' adds no filter.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim db As Object
        Dim ds As DataSet
        Dim strsql As String

        db = TipoDB("strConnSQL")
        strsql = "SELECT UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, " & _
            " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, " & _
            " UPI.FechaCaducidad" & _
            " FROM UbicacionProductoInventario AS UPI INNER JOIN" & _
            " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN" & _
            " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN" & _
            " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN" & _
            " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN" & _
            " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario" & _
            " WHERE 1 = 1" & _
            " AND UPI.IDBodega = " & MyClass.IDBodega.ToString & _
            " AND UPI.IDCompania = " & MyClass.IDCompania.ToString
        Select Case CampoBusca
            Case "IDEstadoInventario"
                Dim nEstado As Integer
                ' ValorBusca must parse as an Integer. Otherwise "1 = 0" is added, and an empty
                ' result comes back instead of a conversion error.
                If Integer.TryParse(Convert.ToString(ValorBusca), nEstado) Then
                    strsql = strsql & " AND UPI.IDEstadoInventario = " & nEstado.ToString
                Else
                    strsql = strsql & " AND 1 = 0"
                End If
        End Select
        If (MyClass.CampoOrdena = vbNullString) Or _
            (MyClass.TipoOrdena = vbNullString) Or _
            Not OrdenValido() Then
            strsql = strsql & _
                " ORDER BY UPI.IDBodega,UPI.IDUbicacion,UPI.IDCompania,UPI.IDProducto"
        Else
            strsql = strsql & " ORDER BY " & MyClass.CampoOrdena & " " & _
                MyClass.TipoOrdena
        End If
        If _EsTransaccion Then
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario", Comando)
        Else
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return (ds)
    End Function

    ''' <summary>
    ''' Loads the first row of _SeleccionaLlave into the properties and name fields. That query has
    ''' no ORDER BY and returns one row per lot and expiry, so when several rows match, the database
    ''' decides which one is loaded. With no row, _Err is set and the message names the key.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        Dim dt As DataTable
        ds = _SeleccionaLlave()
        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                IDBodega = dt.Rows(0).Item("IDBodega")
                _NombreBodega = dt.Rows(0).Item("NombreBodega")
                ' IIf returns Object, and Nothing assigned to an Integer or Long becomes 0, or to
                ' a Date its default. NULL coordinates therefore read as 0, and a NULL expiry
                ' reads as unset in later calls.
                IDUbicacion = IIf(dt.Rows(0).IsNull("IDUbicacion"), _
                    Nothing, dt.Rows(0).Item("IDUbicacion"))
                IDCompania = dt.Rows(0).Item("IDCompania")
                _NombreCompania = dt.Rows(0).Item("NombreCompania")
                IDProducto = dt.Rows(0).Item("IDProducto")
                _NombreProducto = dt.Rows(0).Item("NombreProducto")
                _IDNave = IIf(dt.Rows(0).IsNull("IDNave"), _
                    Nothing, dt.Rows(0).Item("IDNave"))
                _IDArea = IIf(dt.Rows(0).IsNull("IDArea"), _
                    Nothing, dt.Rows(0).Item("IDArea"))
                _IDSector = IIf(dt.Rows(0).IsNull("IDSector"), _
                    Nothing, dt.Rows(0).Item("IDSector"))
                _IDPasillo = IIf(dt.Rows(0).IsNull("IDPasillo"), _
                    Nothing, dt.Rows(0).Item("IDPasillo"))
                _IDLado = IIf(dt.Rows(0).IsNull("IDLado"), _
                    Nothing, dt.Rows(0).Item("IDLado"))
                _PosX = IIf(dt.Rows(0).IsNull("PosX"), Nothing, _
                    dt.Rows(0).Item("PosX"))
                _PosY = IIf(dt.Rows(0).IsNull("PosY"), Nothing, _
                    dt.Rows(0).Item("PosY"))
                _Capacidad = IIf(dt.Rows(0).IsNull("Capacidad"), _
                    Nothing, dt.Rows(0).Item("Capacidad"))
                IDEstadoInventario = dt.Rows(0).Item("IDEstadoInventario")
                _NombreEstadoInventario = dt.Rows(0).Item("NombreEstadoInventario")
                LoteProveedor = IIf(dt.Rows(0).IsNull("LoteProveedor"),
                    Nothing, dt.Rows(0).Item("LoteProveedor"))
                LoteFabricante = IIf(dt.Rows(0).IsNull("LoteFabricante"),
                    Nothing, dt.Rows(0).Item("LoteFabricante"))
                FechaCaducidad = IIf(dt.Rows(0).IsNull("FechaCaducidad"),
                    Nothing, dt.Rows(0).Item("FechaCaducidad"))
                ' Assigning through the property rounds the summed quantity to nDECIMALES.
                Cantidad = dt.Rows(0).Item("Cantidad")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad UbicacionProductoInventario "
                _ErrorStr = _ErrorStr & _
                    " para el IDBodega,IDUbicacion,IDCompania,IDProducto "
                _ErrorStr = _ErrorStr & IDBodega.ToString & "," & IDUbicacion.ToString & "," & IDCompania.ToString & "," & IDProducto
            End If
        End If
        ' Runs whether or not the lookup succeeded. dt stays Nothing when _Err was already set,
        ' and these checks keep Dispose away from it.
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Like SeleccionaBusca, but every filter is optional. A zero id, an empty product or status 0
    ''' leaves that column unfiltered, so with nothing set it returns every stock row that has its
    ''' master rows.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim db As Object
        Dim ds As DataSet
        Dim strsql As String
        db = TipoDB("strConnSQL")

        strsql = "SELECT  UPI.IDBodega, B.Nombre AS NombreBodega, UPI.IDUbicacion, UPI.IDCompania, C.Nombre AS NombreCompania, UPI.IDProducto, P.Nombre AS NombreProducto, " & _
            " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UPI.IDEstadoInventario, EI.Nombre AS NombreEstadoInventario, UPI.Cantidad, " & _
            " UPI.FechaCaducidad" & _
            " FROM UbicacionProductoInventario AS UPI INNER JOIN" & _
            " Compania AS C ON UPI.IDCompania = C.IDCompania INNER JOIN" & _
            " Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto INNER JOIN" & _
            " Bodega AS B ON UPI.IDBodega = B.IDBodega INNER JOIN" & _
            " Ubicacion AS U ON UPI.IDBodega = U.IDBodega AND UPI.IDUbicacion = U.IDUbicacion INNER JOIN" & _
            " EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario" & _
            " WHERE 1 = 1"

        If MyClass.IDBodega <> 0 Then
            strsql = strsql & " AND UPI.IDBodega = " & MyClass.IDBodega.ToString
        End If

        If MyClass.IDCompania <> 0 Then
            strsql = strsql & " AND UPI.IDCompania = " & MyClass.IDCompania.ToString
        End If

        If MyClass.IDUbicacion <> 0 Then
            strsql = strsql & " AND UPI.IDUbicacion = " & MyClass.IDUbicacion.ToString
        End If

        If Not MyClass.IDProducto = vbNullString Then
            strsql = strsql & " AND UPI.IDProducto = '" & ComillasSQL(MyClass.IDProducto) & "'"
        End If

        If Not MyClass.IDEstadoInventario = Nothing Then
            strsql = strsql & " AND UPI.IDEstadoInventario = " & MyClass.IDEstadoInventario.ToString
        End If

        If (MyClass.CampoOrdena = vbNullString) Or _
            (MyClass.TipoOrdena = vbNullString) Or _
            Not OrdenValido() Then
            strsql = strsql & " ORDER BY UPI.IDBodega,UPI.IDUbicacion,UPI.IDCompania,UPI.IDProducto"
        Else
            strsql = strsql & " ORDER BY " & MyClass.CampoOrdena & " " & MyClass.TipoOrdena
        End If
        If _EsTransaccion Then
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario", Comando)
        Else
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario")
        End If
        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr
        Return (ds)
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) _
        As String
        Dim strsql As String
        Return (strsql)
    End Function

    ''' <summary>
    ''' Clears only the key, status, quantity, expiry and error state. Lots, pack sizes, the
    ''' cycle-count flag, classification filters, IDUsuario, the name and coordinate fields, and
    ''' Comando with its flag keep their values and carry into the next statement of a reused
    ''' instance.
    ''' </summary>
    Private Sub _Reinicia()
        IDBodega = Nothing
        IDUbicacion = Nothing
        IDCompania = Nothing
        IDProducto = Nothing
        IDEstadoInventario = Nothing
        Cantidad = Nothing
        FechaCaducidad = Nothing
        _Err = False
        _ErrorStr = vbNullString
    End Sub

#End Region

#Region "Metodos Propios"

    ''' <summary>
    ''' Selects the count query: full key without lots, location, location plus status, or status
    ''' alone.
    ''' </summary>
    Public Enum OpcionCuenta
        PorLlave
        PorUbicacion
        PorUbicacionEstadoInventario
        PorEstadoInventario
    End Enum

    ''' <summary>
    ''' Members travel as integers through _Selecciona(Integer) and are matched back by value, so
    ''' reordering or inserting members changes what existing callers receive.
    ''' </summary>
    Public Enum OpcionConsulta
        PorUbicacionEstadoInventario
        PorUbicacionEstadoInventarioAgrupadoUbicacion
        PorUbicacionEstadoInventarioAgrupadoProducto
        PorUbicacion
    End Enum

    ''' <summary>
    ''' Modes of Modifica(TipoModificacion); _CreaCadenaModificacion shows the statement each one
    ''' builds.
    ''' </summary>
    Public Enum TipoModificacion
        Ajusta
        EstadoInvPorUbicacion
        EstadoInvPorLlave
    End Enum

    ''' <summary>
    ''' Lots and expiry are not in the filter, so a product stored under several lots at one
    ''' location counts above 1.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Return ("SELECT Count(*) AS nRegistros" & _
            " FROM UbicacionProductoInventario" & _
            " WHERE IDBodega = " & IDBodega.ToString & _
            " AND IDUbicacion = " & IDUbicacion.ToString & _
            " AND IDCompania = " & IDCompania.ToString & _
            " AND IDProducto = '" & ComillasSQL(IDProducto) & "'")
    End Function

    ''' <summary>
    ''' Counts every row at the location, across all companies, products and statuses.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacion() As String
        Return ("SELECT Count(*) AS nRegistros" & _
            " FROM UbicacionProductoInventario" & _
            " WHERE IDBodega = " & IDBodega.ToString & _
            " AND IDUbicacion = " & IDUbicacion.ToString)
    End Function

    Private Function _CreaCadenaCuentaPorUbicacionEstadoInventario() As String
        Return ("SELECT Count(*) AS nRegistros" & _
            " FROM UbicacionProductoInventario" & _
            " WHERE IDBodega = " & IDBodega.ToString & _
            " AND IDUbicacion = " & IDUbicacion.ToString & _
            " AND IDEstadoInventario = " & IDEstadoInventario.ToString)
    End Function

    ''' <summary>
    ''' With status 0 no filter is added, and the whole table is counted.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorEstadoInventario() As String
        Dim strsql As String

        strsql = "SELECT Count(*) AS nRegistros"
        strsql = strsql & " FROM UbicacionProductoInventario"
        strsql = strsql & " WHERE 1=1"

        If MyClass.IDEstadoInventario <> Nothing Then
            strsql = strsql & " AND IDEstadoInventario = " & MyClass.IDEstadoInventario.ToString
        End If

        Return (strsql)
    End Function

    Private Function _CreaCuentaCondicion( _
        ByVal OpcionCuenta As OpcionCuenta, _
        ByVal cadOuter As String) As String
        Dim strsql As String

        Select Case OpcionCuenta

            Case OpcionCuenta.PorLlave
                strsql = _CreaCadenaCuentaPorLlave()
            Case OpcionCuenta.PorUbicacion
                strsql = _CreaCadenaCuentaPorUbicacion()
            Case OpcionCuenta.PorUbicacionEstadoInventario
                strsql = _
                    _CreaCadenaCuentaPorUbicacionEstadoInventario()
            Case OpcionCuenta.PorEstadoInventario
                strsql = _CreaCadenaCuentaPorEstadoInventario()

        End Select
        Return (strsql)
    End Function

    ''' <summary>
    ''' _Err and _ErrorStr are written only when the query fails, so a successful count leaves any
    ''' earlier error state in place. The count is 0 when no row comes back or the value is NULL.
    ''' </summary>
    Private Function _CuentaPorCondicion( _
        ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim db As Object
        Dim cadOuter As String
        Dim dr As DataRow
        Dim strsql As String
        Dim ds As DataSet
        Dim dt As DataTable
        Dim nRegs As Integer = 0

        db = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()
        ' strsql starts as Nothing, so this concatenation yields just the count query.
        strsql = strsql & _
            _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        If _EsTransaccion Then
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario", Comando)
        Else
            ds = db.SeleccionaDB(strsql, _
                "UbicacionProductoInventario")
        End If
        If Not db.err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                nRegs = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = db.Err
            _ErrorStr = db.ErrorStr
        End If
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        Return (nRegs)
    End Function

    ''' <summary>
    ''' False runs the single-row insert from the properties. True runs the bulk copy from the
    ''' import table, where the key properties act only as filters.
    ''' </summary>
    Public Sub Agrega(Optional ByVal bInterfaz As Boolean = False)
        If bInterfaz = False Then
            Call _Agrega()
        Else
            Call _Agrega(bInterfaz)
        End If
    End Sub

    Public Sub Elimina()
        Call _Elimina()
    End Sub

    Public Sub EliminaXUbicacion()
        Call _EliminaXUbicacion()
    End Sub


    ''' <summary>
    ''' Plain overwrite; the overload below chooses among the adding and status-only modes.
    ''' </summary>
    Public Sub Modifica()
        Call _Modifica()
    End Sub

    Public Sub Modifica( _
        ByVal TipoMod As _
        TipoModificacion)
        Call _Modifica(TipoMod)
    End Sub

    Public Function Selecciona() As DataSet
        Return (_Selecciona())
    End Function

    ''' <summary>
    ''' CInt keeps the enum's numeric value, which _Selecciona(Integer) matches against the same
    ''' enum.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(CInt(OpcionConsulta))
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return (_SeleccionaLlave())
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return (_SeleccionaBusca())
    End Function

    ''' <summary>
    ''' Callers read the loaded values from the properties afterwards and should check _Err first,
    ''' since a missing key leaves the properties as they were.
    ''' </summary>
    Public Sub SeleccionaProceso()
        Call _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return (_SeleccionaBuscaGeneral())
    End Function

    ''' <summary>
    ''' Fills the given list through _ComboBusqueda, using IDConjunto as the field name; the
    ''' control's type is not checked here.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        Call _ComboBusqueda("IDConjunto", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return (_ComboSeleccion(Seleccion))
    End Function

    Public Sub Reinicia()
        Call _Reinicia()
    End Sub

    ''' <summary>
    ''' Public count entry point; the result is always a whole number, though typed Double.
    ''' </summary>
    Public Function CuentaPorCondicion( _
        ByVal OpcionCuenta As OpcionCuenta) _
        As Double
        Return (_CuentaPorCondicion( _
            OpcionCuenta))
    End Function

#End Region

End Class
