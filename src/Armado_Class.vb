' Maps rows of the Armado table, which ties a company's product to a packing layout of units per
' box, boxes per set, layers and container measures and times, onto one object whose public
' methods forward to private ones that build SQL text and run it through the object returned by
' TipoDB("strConnSQL"). Most data calls copy that object's Err and ErrorStr into the inherited
' _Err and _ErrorStr, so callers check those after each call. Assigning Comando makes writes and
' reads run inside the caller's transaction, while assigning Conexion affects reads only, and
' Comando wins when both are set. SeleccionaProceso and MaximaPresentacion load the first matching
' row back into the properties, while the other reads hand their DataSet to the caller.
Option Explicit On
Imports System.Web.UI.WebControls

Public Class Armado_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Chooses which WHERE clause _CreaCuentaCondicion builds for CuentaPorCondicion: the key
    ''' alone, company and product plus the box and unit counts, or company and product only.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorArmadoProducto
        CuentaPorProducto
    End Enum

    ''' <summary>
    ''' Chooses the query used by Selecciona and SeleccionaProceso. In SeleccionaProceso, PorLlave
    ''' goes to the key query, and the four product-based options share one query ordered by units
    ''' per set, largest first.
    ''' </summary>
    Public Enum TipoConsulta
        PorLlave
        MaxPresentacion
        PresentacionXUxCyCxC
        PorProducto
        PorDUN14
        PorProductoXUxCyCxC
        SinOrigen
    End Enum

    ' Nombre de los campos y su valor --------------------------------------------------
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True only through the Comando setter and is not reset anywhere in this class, so
    ''' once a command is assigned every later statement of this instance goes through it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _Conexion As Object
    ''' <summary>
    ''' Becomes True only through the Conexion setter and is consulted only by the read methods,
    ''' after _EsTransaccion has been checked.
    ''' </summary>
    Private _ConConexion As Boolean = False

    ''' <summary>
    ''' IDArmado is the value every key-based statement filters on: delete, update, key select, key
    ''' count and the combo loaded by CargaComboDB.
    ''' </summary>
    Private _IDArmado As Integer
    Private _IDCompania As Integer
    Private _IDProducto As String
    ''' <summary>
    ''' A zero here is written to the database as NULL by _Agrega and _Modifica, and a NULL read by
    ''' _SeleccionaProceso comes back as zero.
    ''' </summary>
    Private _IDUnidadTiempo As Integer

    ''' <summary>
    ''' The three counts are always written as numbers, while a zero in any measure or time below is
    ''' written as NULL.
    ''' </summary>
    Private _CajaXConjunto As Integer
    Private _UnidadXCaja As Double
    Private _CamaConjunto As Integer
    Private _PesoContenedor As Double
    Private _LargoContenedor As Double
    Private _AnchoContenedor As Double
    Private _AltoContenedor As Double
    Private _VolumenContenedor As Double
    Private _TiempoCarga As Double
    Private _TiempoDescarga As Double
    Private _DUN14 As String


    ' Junto a la llave maestro-detalle -------------------------------------------------
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Valor As Object)
            _Comando = Valor
            ' Assigning any value, even Nothing, switches this instance to the overloads of
            ' EjecutaDB and SeleccionaDB that take the command.
            _EsTransaccion = True
        End Set
    End Property

    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal Valor As Object)
            _Conexion = Valor
            ' Assigning any value switches the reads to the SeleccionaDB overload that takes the
            ' connection, unless a Comando is also set.
            _ConConexion = True
        End Set
    End Property

    ' Propiedades del objeto -----------------------------------------------------------
    Public Property IDArmado() As Integer
        Get
            Return _IDArmado
        End Get
        Set(ByVal Valor As Integer)
            _IDArmado = Valor
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Valor As Integer)
            _IDCompania = Valor
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Valor As String)
            _IDProducto = Valor
        End Set
    End Property

    Public Property IDUnidadTiempo() As Integer
        Get
            Return _IDUnidadTiempo
        End Get
        Set(ByVal Valor As Integer)
            _IDUnidadTiempo = Valor
        End Set
    End Property

    Public Property CajaXConjunto() As Integer
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Valor As Integer)
            _CajaXConjunto = Valor
        End Set
    End Property

    Public Property UnidadXCaja() As Double
        Get
            ' Rounds both when storing and when reading, so the SQL text always carries the
            ' rounded value; with two decimals, for instance, 12.3456 is kept as 12.35, and
            ' Math.Round sends exact midpoints to the even neighbour.
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _UnidadXCaja = Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property CamaConjunto() As Integer
        Get
            Return _CamaConjunto
        End Get
        Set(ByVal Valor As Integer)
            _CamaConjunto = Valor
        End Set
    End Property

    ''' <summary>
    ''' The container measures and the load and unload times use the same rounding on set and on get
    ''' as UnidadXCaja.
    ''' </summary>
    Public Property PesoContenedor() As Double
        Get
            Return Math.Round(_PesoContenedor, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _PesoContenedor = Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property LargoContenedor() As Double
        Get
            Return Math.Round(_LargoContenedor, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _LargoContenedor = Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property AnchoContenedor() As Double
        Get
            Return Math.Round(_AnchoContenedor, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _AnchoContenedor = Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property AltoContenedor() As Double
        Get
            Return Math.Round(_AltoContenedor, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _AltoContenedor = Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property VolumenContenedor() As Double
        Get
            Return Math.Round(_VolumenContenedor, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _VolumenContenedor = Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property TiempoCarga() As Double
        Get
            Return Math.Round(_TiempoCarga, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _TiempoCarga = Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property TiempoDescarga() As Double
        Get
            Return Math.Round(_TiempoDescarga, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _TiempoDescarga = Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property DUN14() As String
        Get
            Return _DUN14
        End Get
        Set(ByVal Valor As String)
            _DUN14 = Valor
        End Set
    End Property

    ''' <summary>
    ''' The three name fields have no setter and are filled only by _SeleccionaProceso from the
    ''' joined Compania, Producto and UnidadTiempo tables, so they describe the last row loaded.
    ''' </summary>
    Private _NombreCompania As String

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Private _NombreProducto As String

    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing when the loaded row has no time unit, because UnidadTiempo is joined with LEFT
    ''' OUTER JOIN and its name then arrives as NULL.
    ''' </summary>
    Private _NombreUnidad As String

    Public ReadOnly Property NombreUnidad() As String
        Get
            Return _NombreUnidad
        End Get
    End Property


    ' Comandos de acceso a datos -------------------------------------------------------
    Private Sub _Agrega()
        ' Inserts the current property values as a new row; the key is sent explicitly, so
        ' IDArmado must be assigned before Agrega, and Maximo gives the highest key stored so far.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String


        strSQL = "INSERT INTO Armado(IDArmado, IDCompania, IDProducto, IDUnidadTiempo,"
        strSQL &= " CajaXConjunto, UnidadXCaja, CamaConjunto,"
        strSQL &= " PesoContenedor, LargoContenedor, AnchoContenedor, AltoContenedor, VolumenContenedor,"
        strSQL &= " TiempoCarga, TiempoDescarga, DUN14)"

        strSQL &= " VALUES(" & _IDArmado.ToString & "," & _IDCompania.ToString & ",'"
        ' Single quotes in the product code are doubled before quoting, so a code AB'1 is sent as
        ' 'AB''1'.
        strSQL &= Replace(_IDProducto, "'", "''") & "',"
        ' For an Integer, comparing with Nothing is the same as comparing with 0, so a time unit
        ' of 0 becomes NULL and 5 stays 5.
        strSQL &= IIf(_IDUnidadTiempo = Nothing, "NULL", _IDUnidadTiempo.ToString) & ","

        ' UnidadXCaja is read through its property, so the rounded value goes into the statement.
        strSQL &= _CajaXConjunto.ToString & "," & UnidadXCaja.ToString & "," & _CamaConjunto.ToString & ","

        ' Each measure and time uses the same zero test: PesoContenedor 0 is written as NULL, 12.5
        ' as 12.5.
        strSQL &= IIf(PesoContenedor = Nothing, "NULL", PesoContenedor.ToString) & ","
        strSQL &= IIf(LargoContenedor = Nothing, "NULL", LargoContenedor.ToString) & ","
        strSQL &= IIf(AnchoContenedor = Nothing, "NULL", AnchoContenedor.ToString) & ","

        strSQL &= IIf(AltoContenedor = Nothing, "NULL", AltoContenedor.ToString) & ","
        strSQL &= IIf(VolumenContenedor = Nothing, "NULL", VolumenContenedor.ToString) & ","
        strSQL &= IIf(TiempoCarga = Nothing, "NULL", TiempoCarga.ToString) & ","
        strSQL &= IIf(TiempoDescarga = Nothing, "NULL", TiempoDescarga.ToString) & ","
        ' DUN14 is quoted and escaped like the product code; an unset value becomes NULL, and this
        ' closes the VALUES list.
        strSQL &= IIf(DUN14 = Nothing, "NULL", "'" & Replace(DUN14, "'", "''") & "'") & ")"

        ' With a Comando the insert joins the caller's transaction; otherwise it runs by itself.
        ' Conexion is not consulted by any of the three write methods.
        If _EsTransaccion = True Then
            CDB.EjecutaDB(strSQL, Comando)
        Else
            CDB.EjecutaDB(strSQL)
        End If

        ' The status is copied from the database object right after the statement, overwriting any
        ' earlier error state of this instance.
        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        ' Deletes by key only; an unset key gives WHERE IDArmado = 0.
        strSQL = "DELETE FROM Armado"
        strSQL &= " WHERE IDArmado = " & _IDArmado.ToString

        If _EsTransaccion = True Then
            CDB.EjecutaDB(strSQL, Comando)
        Else
            CDB.EjecutaDB(strSQL)
        End If
        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Rewrites every column except the key, using the same NULL rules as _Agrega, so the
        ' object should be fully loaded, for example with SeleccionaProceso(PorLlave), before
        ' changing one field, or unset properties overwrite stored values with zero or NULL.
        strSQL = "UPDATE Armado"

        strSQL &= " SET IDCompania     = " & _IDCompania.ToString & ","

        strSQL &= " IDProducto         = " & "'" & Replace(_IDProducto, "'", "''") & "'" & ","

        strSQL &= " IDUnidadTiempo     = " & IIf(_IDUnidadTiempo = Nothing, "NULL", _IDUnidadTiempo.ToString) & ","

        strSQL &= " CajaXConjunto      = " & _CajaXConjunto.ToString & ","
        strSQL &= " UnidadXCaja        = " & UnidadXCaja.ToString & ","
        strSQL &= " CamaConjunto       = " & _CamaConjunto.ToString & ","

        strSQL &= " PesoContenedor     = " & IIf(PesoContenedor = Nothing, "NULL", PesoContenedor.ToString) & ","
        strSQL &= " LargoContenedor    = " & IIf(LargoContenedor = Nothing, "NULL", LargoContenedor.ToString) & ","
        strSQL &= " AnchoContenedor    = " & IIf(AnchoContenedor = Nothing, "NULL", AnchoContenedor.ToString) & ","

        strSQL &= " AltoContenedor     = " & IIf(AltoContenedor = Nothing, "NULL", AltoContenedor.ToString) & ","
        strSQL &= " VolumenContenedor  = " & IIf(VolumenContenedor = Nothing, "NULL", VolumenContenedor.ToString) & ","
        strSQL &= " TiempoCarga        = " & IIf(TiempoCarga = Nothing, "NULL", TiempoCarga.ToString) & ","
        strSQL &= " TiempoDescarga     = " & IIf(TiempoDescarga = Nothing, "NULL", TiempoDescarga.ToString) & ","
        strSQL &= " DUN14              = " & IIf(DUN14 = Nothing, "NULL", "'" & Replace(DUN14, "'", "''") & "'")

        ' The key identifies the row and is never part of the SET list, so this method cannot
        ' change it.
        strSQL &= " WHERE IDArmado = " & _IDArmado.ToString

        If _EsTransaccion = True Then
            CDB.EjecutaDB(strSQL, Comando)
        Else
            CDB.EjecutaDB(strSQL)
        End If
        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Lists every layout with its company, product and time unit names; the INNER JOINs drop
        ' rows whose product or company is not found, while the LEFT OUTER JOIN keeps rows without
        ' a time unit.
        strSQL = "SELECT A.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.IDUnidadTiempo, U.Nombre AS NombreUnidad, "
        strSQL &= " A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, A.PesoContenedor, A.LargoContenedor, A.AnchoContenedor, A.AltoContenedor, A.VolumenContenedor, "
        strSQL &= " A.TiempoCarga, A.TiempoDescarga, A.DUN14"

        strSQL &= " FROM Armado AS A INNER JOIN"
        strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL &= " UnidadTiempo AS U ON A.IDUnidadTiempo = U.IDUnidadTiempo"

        ' The always-true condition lets each optional filter start with AND whether or not an
        ' earlier one was added.
        strSQL &= " WHERE 1 = 1"

        ' A company of 0 adds no filter, so rows of all companies are returned.
        If _IDCompania <> Nothing Then
            strSQL &= " AND P.IDCompania = " & _IDCompania.ToString
        End If
        ' CampoOrdena and TipoOrdena are inserted as they stand, so they must name a column of
        ' this query and a direction the database accepts.
        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena

        'Indica si esta dentro de una transacción anterior
        If _EsTransaccion = True Then
            ' Reads pick their channel in a fixed order: the caller's command first, then the
            ' caller's connection, then a connection of their own.
            _Selecciona = CDB.SeleccionaDB(strSQL, "Armado", Comando)
        ElseIf _ConConexion Then
            _Selecciona = CDB.SeleccionaDB(strSQL, "Armado", Conexion)
        Else
            _Selecciona = CDB.SeleccionaDB(strSQL, "Armado")
        End If
        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr

    End Function

    Private Function _CreaSeleccionaMaxPresentacion() As String

        Dim strSQL As String

        ' Returns every layout of the current company and product, largest units per set first: a
        ' 24 by 30 layout (720) comes before a 12 by 40 one (480), which is why
        ' _MaximaPresentacion takes row 0.
        strSQL = "SELECT IDArmado, IDCompania, IDProducto, IDUnidadTiempo,"
        strSQL &= " CajaXConjunto, UnidadXCaja, CamaConjunto,"
        strSQL &= " PesoContenedor, LargoContenedor, AnchoContenedor, AltoContenedor, VolumenContenedor,"
        strSQL &= " TiempoCarga, TiempoDescarga, DUN14"

        strSQL &= " FROM Armado"

        strSQL &= " WHERE IDCompania = " & _IDCompania.ToString
        strSQL &= " AND IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"

        strSQL &= " ORDER BY (UnidadXCaja * CajaXConjunto) desc "

        Return strSQL
    End Function

    Private Function _CreaSeleccionaSinOrigen() As String

        Dim strSQL As String

        ' Same filter and ordering as the MaxPresentacion query, but TOP 1 returns at most the
        ' single largest layout.
        strSQL = "SELECT TOP 1 IDArmado, IDCompania, IDProducto, IDUnidadTiempo,"
        strSQL &= " CajaXConjunto, UnidadXCaja, CamaConjunto,"
        strSQL &= " PesoContenedor, LargoContenedor, AnchoContenedor, AltoContenedor, VolumenContenedor,"
        strSQL &= " TiempoCarga, TiempoDescarga, DUN14"

        strSQL &= " FROM Armado"

        strSQL &= " WHERE IDCompania = " & _IDCompania.ToString
        strSQL &= " AND IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"

        strSQL &= " ORDER BY (UnidadXCaja * CajaXConjunto) desc "

        Return strSQL
    End Function

    Private Function _CreaSeleccionaPresentacionXUxCyCxC(ByVal cadOuter As String) As String

        Dim strSQL As String

        ' Finds the layout of the current company and product that has exactly the current units
        ' per box and boxes per set, with the joined names.
        strSQL = "SELECT A.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.IDUnidadTiempo, U.Nombre AS NombreUnidad, "
        strSQL &= " A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, A.PesoContenedor, A.LargoContenedor, A.AnchoContenedor, A.AltoContenedor, A.VolumenContenedor, "
        strSQL &= " A.TiempoCarga, A.TiempoDescarga, A.DUN14"

        strSQL &= " FROM Armado AS A INNER JOIN"
        strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL &= " UnidadTiempo AS U ON A.IDUnidadTiempo = U.IDUnidadTiempo"

        strSQL &= " WHERE A.IDCompania = " & _IDCompania.ToString
        strSQL &= " AND A.IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"

        ' The rounded UnidadXCaja is compared as text, so the stored value must match it to the
        ' last decimal kept.
        strSQL &= " AND A.UnidadXCaja = " & UnidadXCaja.ToString
        strSQL &= " AND A.CajaXConjunto = " & _CajaXConjunto.ToString

        Return strSQL
    End Function

    Private Function _CreaSeleccionaPorDun14(ByVal cadOuter As String) As String

        Dim strSQL As String

        ' Looks a layout up by its DUN14 code alone; company and product do not take part in the
        ' filter.
        strSQL = "SELECT A.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.IDUnidadTiempo, U.Nombre AS NombreUnidad, "
        strSQL &= " A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, A.PesoContenedor, A.LargoContenedor, A.AnchoContenedor, A.AltoContenedor, A.VolumenContenedor, "
        strSQL &= " A.TiempoCarga, A.TiempoDescarga, A.DUN14"

        strSQL &= " FROM Armado AS A INNER JOIN"
        strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL &= " UnidadTiempo AS U ON A.IDUnidadTiempo = U.IDUnidadTiempo"

        strSQL &= " WHERE A.DUN14 IS NOT NULL"

        strSQL &= " AND A.DUN14 = '" & Replace(DUN14, "'", "''") & "'"

        Return strSQL
    End Function

    Private Function _CreaSeleccionaPorProducto() As String

        Dim strSQL As String

        ' Builds a label column for lists: key 7, product A10 named Cereal gives Armado=7, A10
        ' Cereal; the set and layer counts are renamed CajaXPallet and CamaPallet.
        strSQL = "SELECT 'Armado=' + CAST(A.IDArmado AS varchar(8)) + ', ' + A.IDProducto + ' ' + P.Nombre AS Producto, A.IDArmado, A.IDProducto, P.Nombre AS NombreProducto, "
        strSQL &= " A.CajaXConjunto AS CajaXPallet, A.UnidadXCaja, A.CamaConjunto AS CamaPallet"

        strSQL &= " FROM Armado AS A INNER JOIN Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto"

        strSQL &= " WHERE A.IDCompania = " & _IDCompania.ToString
        strSQL &= " AND A.IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"

        Return strSQL
    End Function

    Private Function _CreaSeleccionaProductoXUxCyCxC() As String

        Dim strSQL As String

        ' Same rows as the PorProducto query with a label built from the counts instead: key 7, 12
        ' units, 40 boxes gives Armado=7, Unidades X Caja=12, CajasXConjunto=40.
        strSQL = "SELECT   'Armado=' + CAST(A.IDArmado AS varchar(8)) + ', Unidades X Caja=' + CAST(A.UnidadXCaja AS varchar(23)) "
        strSQL &= " + ', CajasXConjunto=' + CAST(A.CajaXConjunto AS varchar(12)) AS Producto, A.IDArmado, A.IDProducto, P.Nombre AS NombreProducto, A.CajaXConjunto AS CajaXPallet,"
        strSQL &= " A.UnidadXCaja, A.CamaConjunto AS CamaPallet"

        strSQL &= " FROM Armado AS A INNER JOIN Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto"

        strSQL &= " WHERE A.IDCompania = " & _IDCompania.ToString
        strSQL &= " AND A.IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"

        Return strSQL
    End Function

    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String

        Dim cadena As String
        Dim cadOuter As String = CadenaOuter()
        ' Maps each query option to the builder of its SQL text.
        Select Case OpcionConsulta
            Case TipoConsulta.MaxPresentacion
                cadena = _CreaSeleccionaMaxPresentacion()
            Case TipoConsulta.SinOrigen
                cadena = _CreaSeleccionaSinOrigen()
            Case TipoConsulta.PresentacionXUxCyCxC
                cadena = _CreaSeleccionaPresentacionXUxCyCxC(cadOuter)
            Case TipoConsulta.PorProducto
                cadena = _CreaSeleccionaPorProducto()
            Case TipoConsulta.PorDUN14
                cadena = _CreaSeleccionaPorDun14(cadOuter)
            Case TipoConsulta.PorProductoXUxCyCxC
                cadena = _CreaSeleccionaProductoXUxCyCxC()
        End Select
        Return cadena
    End Function

    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        ' Runs the text built for the option; only the MaxPresentacion and SinOrigen texts carry
        ' an ORDER BY, so the other options return rows in the database's own order.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = _CreaCadenaConsulta(OpcionConsulta)

        'Indica si esta dentro de una transacción anterior
        If _EsTransaccion = True Then
            _Selecciona = CDB.SeleccionaDB(strSQL, "Armado", Comando)
        ElseIf _ConConexion Then
            _Selecciona = CDB.SeleccionaDB(strSQL, "Armado", Conexion)
        Else
            _Selecciona = CDB.SeleccionaDB(strSQL, "Armado")
        End If

        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr
    End Function

    Private Function _SeleccionaLlave() As DataSet

        ' Reads the single layout named by IDArmado with its joined names;
        ' SeleccionaProceso(PorLlave) uses it to load the object.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim strOuter As String = CadenaOuter()

        strSQL = "SELECT  A.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.IDUnidadTiempo, U.Nombre AS NombreUnidad, "
        strSQL &= " A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, A.PesoContenedor, A.LargoContenedor, A.AnchoContenedor, A.AltoContenedor, A.VolumenContenedor, "
        strSQL &= " A.TiempoCarga, A.TiempoDescarga, A.DUN14"

        strSQL &= " FROM Armado AS A INNER JOIN"
        strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL &= " UnidadTiempo AS U ON A.IDUnidadTiempo = U.IDUnidadTiempo"

        strSQL &= " WHERE IDArmado = " & _IDArmado.ToString

        'Indica si esta dentro de una transacción anterior
        If _EsTransaccion = True Then
            _SeleccionaLlave = CDB.SeleccionaDB(strSQL, "Armado", Comando)
        ElseIf _ConConexion Then
            _SeleccionaLlave = CDB.SeleccionaDB(strSQL, "Armado", Conexion)
        Else
            _SeleccionaLlave = CDB.SeleccionaDB(strSQL, "Armado")
        End If

        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr
    End Function

    Private Function _SeleccionaBusca() As DataSet

        ' Free search where the inherited CampoBusca picks the column and ValorBusca gives the
        ' value typed by the user.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim strOuter As String = CadenaOuter()

        strSQL = "SELECT  A.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.IDUnidadTiempo, U.Nombre AS NombreUnidad, "
        strSQL &= " A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, A.PesoContenedor, A.LargoContenedor, A.AnchoContenedor, A.AltoContenedor, A.VolumenContenedor, "
        strSQL &= " A.TiempoCarga, A.TiempoDescarga, A.DUN14"

        strSQL &= " FROM Armado AS A INNER JOIN"
        strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL &= " UnidadTiempo AS U ON A.IDUnidadTiempo = U.IDUnidadTiempo"

        strSQL &= " WHERE 1 = 1"

        If _IDCompania <> Nothing Then
            strSQL &= " AND P.IDCompania = " & _IDCompania.ToString
        End If

        ' Numeric fields go through Str(Val(...)): "40 boxes" gives " 40" and text with no leading
        ' number gives " 0". Name fields use a prefix LIKE, so "Ca" matches every name starting
        ' with Ca. A CampoBusca with no case leaves only the company filter.
        Select Case CampoBusca
            Case "IDArmado"
                strSQL &= " AND IDArmado = " & Str(Val(ValorBusca))

            Case "IDCompania"
                strSQL &= " AND A.IDCompania = " & Str(Val(ValorBusca))

            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDProducto"
                strSQL &= " AND A.IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "Producto"
                strSQL &= " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "CajaXConjunto"
                strSQL &= " AND CajaXConjunto = " & Str(Val(ValorBusca))

            Case "UnidadXCaja"
                strSQL &= " AND UnidadXCaja = " & Str(Val(ValorBusca))

            Case "CamaConjunto"
                strSQL &= " AND CamaConjunto = " & Str(Val(ValorBusca))
        End Select

        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena

        'Indica si esta dentro de una transacción anterior
        If _EsTransaccion = True Then
            _SeleccionaBusca = CDB.SeleccionaDB(strSQL, "Armado", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBusca = CDB.SeleccionaDB(strSQL, "Armado", Conexion)
        Else
            _SeleccionaBusca = CDB.SeleccionaDB(strSQL, "Armado")
        End If

        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr
    End Function

    Private Function _SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet

        ' Same search as the parameterless overload, but it also narrows to the current product,
        ' for listing the details of one master.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim strOuter As String = CadenaOuter()

        strSQL = "SELECT  A.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.IDUnidadTiempo, U.Nombre AS NombreUnidad, "
        strSQL &= " A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, A.PesoContenedor, A.LargoContenedor, A.AnchoContenedor, A.AltoContenedor, A.VolumenContenedor, "
        strSQL &= " A.TiempoCarga, A.TiempoDescarga, A.DUN14"

        strSQL &= " FROM Armado AS A INNER JOIN"
        strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL &= " UnidadTiempo AS U ON A.IDUnidadTiempo = U.IDUnidadTiempo"

        strSQL &= " WHERE 1 = 1"

        ' Filtro fijo de la busqueda. Para una relación maestro detalle, se buscan los detalles del maestro.

        If _IDCompania <> Nothing Then
            strSQL &= " AND A.IDCompania = " & _IDCompania.ToString
        End If

        ' In Visual Basic a String compared with Nothing is equal both when it is Nothing and when
        ' it is empty, so either skips the product filter.
        If _IDProducto <> Nothing Then
            strSQL &= " AND A.IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"
        End If

        ' The field names handled here are the same names returned by ComboSeleccion, so a
        ' dropdown index can be turned into CampoBusca directly.
        Select Case CampoBusca

            Case "IDArmado"
                strSQL &= " AND IDArmado = " & Str(Val(ValorBusca))

            Case "IDCompania"
                strSQL &= " AND A.IDCompania = " & Str(Val(ValorBusca))

            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDProducto"
                strSQL &= " AND A.IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "Producto"
                strSQL &= " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "CajaXConjunto"
                strSQL &= " AND CajaXConjunto = " & Str(Val(ValorBusca))

            Case "UnidadXCaja"
                strSQL &= " AND UnidadXCaja = " & Str(Val(ValorBusca))

            Case "CamaConjunto"
                strSQL &= " AND CamaConjunto = " & Str(Val(ValorBusca))
        End Select

        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena

        'Indica si esta dentro de una transacción anterior
        If _EsTransaccion = True Then
            _SeleccionaBusca = CDB.SeleccionaDB(strSQL, "Armado", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBusca = CDB.SeleccionaDB(strSQL, "Armado", Conexion)
        Else
            _SeleccionaBusca = CDB.SeleccionaDB(strSQL, "Armado")
        End If

        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr
    End Function

    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)

        ' Loads the first row of the chosen query into the properties and, when no row is found,
        ' flags an error naming what was searched for.
        Dim dsProceso As DataSet
        Dim dtProceso As DataTable

        ' The four product-based options share _SeleccionaProcesoPorProducto, whose rows are
        ' ordered by units per set descending, so row 0 is the largest layout of the product.
        Select Case OpcionConsulta
            Case TipoConsulta.PorLlave
                dsProceso = _SeleccionaLlave()

            Case TipoConsulta.PresentacionXUxCyCxC
                dsProceso = _Selecciona(TipoConsulta.PresentacionXUxCyCxC)

            Case TipoConsulta.PorDUN14
                dsProceso = _Selecciona(TipoConsulta.PorDUN14)

            Case TipoConsulta.PorProductoXUxCyCxC, TipoConsulta.PorProducto, TipoConsulta.MaxPresentacion, TipoConsulta.SinOrigen
                dsProceso = _SeleccionaProcesoPorProducto()
        End Select

        ' Only the first row is used; the values go through the property setters, so the Double
        ' ones are rounded again on the way in.
        If Not _Err Then
            dtProceso = dsProceso.Tables(0)

            If dtProceso.Rows.Count > 0 Then
                IDArmado = dtProceso.Rows(0).Item("IDArmado")
                IDCompania = dtProceso.Rows(0).Item("IDCompania")
                _NombreCompania = dtProceso.Rows(0).Item("NombreCompania")
                IDProducto = dtProceso.Rows(0).Item("IDProducto")
                _NombreProducto = dtProceso.Rows(0).Item("NombreProducto")
                ' A NULL column yields Nothing, which becomes 0 for numeric properties and Nothing
                ' for strings, so a stored NULL time unit loads as 0 and _Modifica writes it back
                ' as NULL.
                IDUnidadTiempo = IIf(dtProceso.Rows(0).IsNull("IDUnidadTiempo"), Nothing, dtProceso.Rows(0).Item("IDUnidadTiempo"))
                _NombreUnidad = IIf(dtProceso.Rows(0).IsNull("NombreUnidad"), Nothing, dtProceso.Rows(0).Item("NombreUnidad"))

                CajaXConjunto = dtProceso.Rows(0).Item("CajaXConjunto")
                UnidadXCaja = dtProceso.Rows(0).Item("UnidadXCaja")
                CamaConjunto = dtProceso.Rows(0).Item("CamaConjunto")
                PesoContenedor = IIf(dtProceso.Rows(0).IsNull("PesoContenedor"), Nothing, dtProceso.Rows(0).Item("PesoContenedor"))
                LargoContenedor = IIf(dtProceso.Rows(0).IsNull("LargoContenedor"), Nothing, dtProceso.Rows(0).Item("LargoContenedor"))
                AnchoContenedor = IIf(dtProceso.Rows(0).IsNull("AnchoContenedor"), Nothing, dtProceso.Rows(0).Item("AnchoContenedor"))
                AltoContenedor = IIf(dtProceso.Rows(0).IsNull("AltoContenedor"), Nothing, dtProceso.Rows(0).Item("AltoContenedor"))
                VolumenContenedor = IIf(dtProceso.Rows(0).IsNull("VolumenContenedor"), Nothing, dtProceso.Rows(0).Item("VolumenContenedor"))

                TiempoCarga = IIf(dtProceso.Rows(0).IsNull("TiempoCarga"), Nothing, dtProceso.Rows(0).Item("TiempoCarga"))
                TiempoDescarga = IIf(dtProceso.Rows(0).IsNull("TiempoDescarga"), Nothing, dtProceso.Rows(0).Item("TiempoDescarga"))
                DUN14 = IIf(dtProceso.Rows(0).IsNull("DUN14"), Nothing, dtProceso.Rows(0).Item("DUN14"))
            Else
                ' An empty result is treated as an error; the PresentacionXUxCyCxC message joins
                ' the values with no separator, so company 3, product A10, 40 boxes and 12 units
                ' read 3A104012. The product-based options get no message from this block.
                _Err = True

                Select Case OpcionConsulta
                    Case TipoConsulta.PorLlave
                        _ErrorStr = "Falta información en la entidad Armado para el IDArmado " & _IDArmado.ToString
                    Case TipoConsulta.PresentacionXUxCyCxC
                        _ErrorStr = "Falta información en la entidad Armado para el IDCompania, IDProducto, CajaXConjunto, UnidadXCaja " & _IDCompania.ToString & _IDProducto & _CajaXConjunto.ToString & UnidadXCaja.ToString
                    Case TipoConsulta.PorDUN14
                        _ErrorStr = "Falta información en la entidad Armado el DUN14 " & _DUN14
                End Select
            End If
        End If

        ' The DataSet and table are disposed whether or not a row was loaded; when the query
        ' failed the table was never assigned, so only the DataSet is disposed.
        If Not dsProceso Is Nothing Then
            dsProceso.Dispose()
            dsProceso = Nothing
        End If
        If Not dtProceso Is Nothing Then
            dtProceso.Dispose()
            dtProceso = Nothing
        End If
    End Sub

    Private Function _SeleccionaProcesoPorProducto() As DataSet
        ' Reads every layout of the current company and product with the joined names, largest
        ' units per set first, for the product-based options of SeleccionaProceso.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT A.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.IDUnidadTiempo, U.Nombre AS NombreUnidad, "
        strSQL &= " A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, A.PesoContenedor, A.LargoContenedor, A.AnchoContenedor, A.AltoContenedor, A.VolumenContenedor, "
        strSQL &= " A.TiempoCarga, A.TiempoDescarga, A.DUN14"

        strSQL &= " FROM Armado AS A INNER JOIN"
        strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL &= " UnidadTiempo AS U ON A.IDUnidadTiempo = U.IDUnidadTiempo"

        strSQL &= " WHERE A.IDCompania = " & _IDCompania.ToString
        strSQL &= " AND A.IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"

        strSQL &= " ORDER BY (A.UnidadXCaja * A.CajaXConjunto) desc "

        'Indica si esta dentro de una transacción anterior
        If _EsTransaccion = True Then
            _SeleccionaProcesoPorProducto = CDB.SeleccionaDB(strSQL, "Armado", Comando)
        ElseIf _ConConexion Then
            _SeleccionaProcesoPorProducto = CDB.SeleccionaDB(strSQL, "Armado", Conexion)
        Else
            _SeleccionaProcesoPorProducto = CDB.SeleccionaDB(strSQL, "Armado")
        End If

        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr
    End Function

    Private Function _Maximo() As Long

        ' Returns the highest stored key; this query always runs on its own connection, even when
        ' a Comando is set.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim lngret As Long

        strSQL = "SELECT Max(IDArmado) FROM Armado"

        ' Val reads the leading number of the text, so "57" gives 57 and text that does not start
        ' with a number gives 0.
        lngret = Val(CStr(CDB.CampoDB(strSQL)))

        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr

        Return lngret
    End Function


    Private Function _SeleccionaBuscaGeneral() As DataSet

        ' Combines every filled property as an AND filter: company 3 and 40 boxes per set give AND
        ' A.IDCompania = 3 AND A.CajaXConjunto = 40. Values left from an earlier load also filter,
        ' so Reinicia clears them first.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim strOuter As String = CadenaOuter()

        strSQL = "SELECT A.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.IDUnidadTiempo, U.Nombre AS NombreUnidad, "
        strSQL &= " A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, A.PesoContenedor, A.LargoContenedor, A.AnchoContenedor, A.AltoContenedor, A.VolumenContenedor, "
        strSQL &= " A.TiempoCarga, A.TiempoDescarga, A.DUN14"

        strSQL &= " FROM Armado AS A INNER JOIN"
        strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL &= " UnidadTiempo AS U ON A.IDUnidadTiempo = U.IDUnidadTiempo"

        strSQL &= " WHERE 1 = 1"

        ' A key of 0 adds no filter; the same zero-or-unset test applies to each property below.
        If _IDArmado <> Nothing Then
            strSQL &= " AND IDArmado = " & _IDArmado.ToString
        End If

        If _IDCompania <> Nothing Then
            strSQL &= " AND A.IDCompania = " & _IDCompania.ToString
        End If

        If _IDProducto <> Nothing Then
            strSQL &= " AND A.IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"
        End If

        If _CajaXConjunto <> Nothing Then
            strSQL &= " AND A.CajaXConjunto = " & _CajaXConjunto.ToString
        End If

        If UnidadXCaja <> Nothing Then
            strSQL &= " AND A.UnidadXCaja = " & UnidadXCaja.ToString
        End If

        If _DUN14 <> Nothing Then
            strSQL &= " AND A.DUN14 = '" & Replace(_DUN14, "'", "''") & "'"
        End If

        ' Falls back to ordering by key when either the field or the direction is unset.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDArmado"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        'Indica si esta dentro de una transacción anterior
        If _EsTransaccion = True Then
            _SeleccionaBuscaGeneral = CDB.SeleccionaDB(strSQL, "Armado", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBuscaGeneral = CDB.SeleccionaDB(strSQL, "Armado", Conexion)
        Else
            _SeleccionaBuscaGeneral = CDB.SeleccionaDB(strSQL, "Armado")
        End If

        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr
    End Function

    ' Comandos para llenar Controles --------------------------------------------------
    ' Constante de Busqueda
    Private Enum TipoBusqueda
        ''' <summary>
        ''' The order must match the list passed to _ComboBusqueda in ComboBusqueda, since a
        ''' dropdown index 0 to 5 is turned back into one of these names.
        ''' </summary>
        IDArmado
        IDProducto
        Producto
        CajaXConjunto
        UnidadXCaja
        CamaConjunto
    End Enum

    Private Enum TipoBusquedaAlias
        ''' <summary>
        ''' Same role as TipoBusqueda for the short three-item list used when bAlias is True.
        ''' </summary>
        IDArmado
        CajaXConjunto
        UnidadXCaja
    End Enum


    ' Indica la opcion que se selecciono
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ' Turns a dropdown index into a field name: index 1 gives IDProducto in the full list and
        ' CajaXConjunto in the short one, and an index with no case returns Nothing.
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDArmado
                    _ComboSeleccion = "IDArmado"
                Case TipoBusqueda.IDProducto
                    _ComboSeleccion = "IDProducto"
                Case TipoBusqueda.Producto
                    _ComboSeleccion = "Producto"
                Case TipoBusqueda.CajaXConjunto
                    _ComboSeleccion = "CajaXConjunto"
                Case TipoBusqueda.UnidadXCaja
                    _ComboSeleccion = "UnidadXCaja"
                Case TipoBusqueda.CamaConjunto
                    _ComboSeleccion = "CamaConjunto"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDArmado
                    _ComboSeleccion = "IDArmado"
                Case TipoBusquedaAlias.CajaXConjunto
                    _ComboSeleccion = "CajaXConjunto"
                Case TipoBusquedaAlias.UnidadXCaja
                    _ComboSeleccion = "UnidadXCaja"
            End Select
        End If
    End Function

    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        ' Fills a dropdown with the layouts that match the current IDArmado; this read always uses
        ' its own connection and names its table ArmadoOrigen.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsArmado As DataSet
        Dim dtArmado As DataTable
        Dim drArmado As DataRow
        Dim strOuter As String = CadenaOuter()

        strSQL = "SELECT A.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.IDUnidadTiempo, U.Nombre AS NombreUnidad, "
        strSQL &= " A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, A.PesoContenedor, A.LargoContenedor, A.AnchoContenedor, A.AltoContenedor, A.VolumenContenedor, "
        strSQL &= " A.TiempoCarga, A.TiempoDescarga, A.DUN14"

        strSQL &= " FROM Armado AS A INNER JOIN"
        strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL &= " UnidadTiempo AS U ON A.IDUnidadTiempo = U.IDUnidadTiempo"

        strSQL &= " WHERE IDArmado = " & _IDArmado.ToString

        dsArmado = CDB.SeleccionaDB(strSQL, "ArmadoOrigen")
        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr

        If Not _Err Then
            dtArmado = dsArmado.Tables(0)
            ' The list is cleared only after a successful query, so on error the dropdown keeps
            ' its previous items.
            ComboBox.Items.Clear()

            If dtArmado.Rows.Count > 0 Then
                For Each drArmado In dtArmado.Rows
                    ' Each item shows the counts, for example CajaXConjunto = 40 || UnidadXCaja =
                    ' 12, and carries the key as its value, so the selected value is an IDArmado.
                    ComboBox.Items.Add("CajaXConjunto = " & drArmado.Item("CajaXConjunto") & " || " & "UnidadXCaja = " & drArmado.Item("UnidadXCaja"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = drArmado.Item("IDArmado")
                Next
            End If
        End If

        If Not dsArmado Is Nothing Then
            dsArmado.Dispose()
            dsArmado = Nothing
        End If

        If Not dtArmado Is Nothing Then
            dtArmado.Dispose()
            dtArmado = Nothing
        End If
    End Sub

    Private Sub _CargaComboDBSinOrigen(ByRef ComboBox As DropDownList)
        ' Fills a dropdown with every layout of the current company and product, largest units per
        ' set first, so the first item is the layout MaximaPresentacion would choose.
        Dim CDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsArmado As DataSet
        Dim dtArmado As DataTable
        Dim drArmado As DataRow

        ' Only the key and the counts are selected, since the item text and value need nothing
        ' else.
        strSQL = "SELECT A.IDArmado, A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto"

        strSQL &= " FROM Armado AS A INNER JOIN Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto"

        strSQL &= " WHERE A.IDCompania = " & _IDCompania.ToString
        strSQL &= " AND A.IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"

        strSQL &= " ORDER BY (A.UnidadXCaja * A.CajaXConjunto) Desc"

        dsArmado = CDB.SeleccionaDB(strSQL, "Armado")
        _Err = CDB.Err
        _ErrorStr = CDB.ErrorStr

        If Not _Err Then
            dtArmado = dsArmado.Tables(0)
            ComboBox.Items.Clear()

            If dtArmado.Rows.Count > 0 Then
                For Each drArmado In dtArmado.Rows
                    ComboBox.Items.Add("CajaXConjunto = " & drArmado.Item("CajaXConjunto") & " || " & "UnidadXCaja = " & drArmado.Item("UnidadXCaja"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = drArmado.Item("IDArmado")
                Next
            End If
        End If

        If Not dsArmado Is Nothing Then
            dsArmado.Dispose()
            dsArmado = Nothing
        End If

        If Not dtArmado Is Nothing Then
            dtArmado.Dispose()
            dtArmado = Nothing
        End If
    End Sub

    'Reinicia los atributos de la clase para ser usado nuevamente
    Private Sub _Reinicia()
        ' Numbers go back to 0 and strings to Nothing, which the write, search and count methods
        ' all treat as unset.
        _IDArmado = Nothing
        _IDCompania = Nothing
        _IDProducto = Nothing
        _IDUnidadTiempo = Nothing
        _CajaXConjunto = Nothing
        _UnidadXCaja = Nothing
        _CamaConjunto = Nothing
        _PesoContenedor = Nothing
        _LargoContenedor = Nothing
        _AnchoContenedor = Nothing
        _AltoContenedor = Nothing
        _VolumenContenedor = Nothing
        _TiempoCarga = Nothing
        _TiempoDescarga = Nothing
        _DUN14 = Nothing

        ' The error state is cleared too, so a reused instance starts without the previous call's
        ' failure.
        _Err = Nothing
        _ErrorStr = Nothing
    End Sub

    ' Comandos para la opcion de Cuentas ----------------------------------------------
    Private Function _CreaCadenaCuentaPorLlave() As String
        ' Counts rows with the current key, giving 0 when the key is not stored.
        Dim strSQL As String

        strSQL = "SELECT Count(*) AS nRegistros"

        strSQL &= " FROM Armado"

        strSQL &= " WHERE IDArmado = " & _IDArmado.ToString

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaPorArmadoProducto() As String
        ' Counts layouts of the current company and product with the same boxes per set and units
        ' per box, which tells whether such a layout already exists.
        Dim strSQL As String

        strSQL = "SELECT Count(*) AS nRegistros"

        strSQL &= " FROM Armado"

        strSQL &= " WHERE IDCompania = " & _IDCompania.ToString
        strSQL &= " AND IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"

        strSQL &= " AND CajaXConjunto = " & _CajaXConjunto.ToString
        strSQL &= " AND UnidadXCaja = " & UnidadXCaja.ToString

        ' The layer count narrows the check only when it is not zero.
        If _CamaConjunto <> Nothing Then
            strSQL &= " AND CamaConjunto = " & _CamaConjunto.ToString
        End If

        Return strSQL
    End Function

    Private Function _CreaCadenaCuentaPorProducto() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) AS nRegistros"

        strSQL &= " FROM Armado"

        strSQL &= " WHERE IDCompania = " & _IDCompania.ToString
        strSQL &= " AND IDProducto = '" & Replace(_IDProducto, "'", "''") & "'"

        Return strSQL
    End Function

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        ' Maps the count option to the SQL text that counts it.
        Dim strSQL As String

        Select Case OpcionCuenta
            Case Armado_Class.OpcionCuenta.CuentaPorLlave
                strSQL = _CreaCadenaCuentaPorLlave()
            Case Armado_Class.OpcionCuenta.CuentaPorArmadoProducto
                strSQL = _CreaCadenaCuentaPorArmadoProducto()
            Case Armado_Class.OpcionCuenta.CuentaPorProducto
                strSQL = _CreaCadenaCuentaPorProducto()
        End Select
        Return strSQL
    End Function

    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        ' Returns nRegistros from the first row as a Double, so a count of 3 comes back as 3.0; it
        ' returns 0 when the query fails or gives NULL.
        Dim dtConsulta As DataTable
        Dim dsConsulta As DataSet
        Dim _Cuantos As Integer = Nothing

        Dim cadOuter As String
        Dim CDB As Object
        Dim strSQL As String

        CDB = TipoDB("strConnSQL")

        cadOuter = CadenaOuter()

        strSQL = _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        'Indica si esta dentro de una transacción anterior
        If _EsTransaccion = True Then
            dsConsulta = CDB.SeleccionaDB(strSQL, "Armado", Comando)
        ElseIf _ConConexion Then
            dsConsulta = CDB.SeleccionaDB(strSQL, "Armado", Conexion)
        Else
            dsConsulta = CDB.SeleccionaDB(strSQL, "Armado")
        End If

        ' The error fields are written only when the query fails; a successful count leaves them
        ' as they were.
        If Not CDB.err Then
            dtConsulta = dsConsulta.Tables(0)

            If dtConsulta.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which the Integer turns into 0.
                _Cuantos = IIf(dtConsulta.Rows(0).IsNull("nRegistros"), Nothing, dtConsulta.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = CDB.Err
            _ErrorStr = CDB.ErrorStr
        End If

        If Not dsConsulta Is Nothing Then
            dsConsulta.Dispose()
            dsConsulta = Nothing
        End If

        If Not dtConsulta Is Nothing Then
            dtConsulta.Dispose()
            dtConsulta = Nothing
        End If
        Return _Cuantos
    End Function

    '----------------------------------------------------------------
    ' Acceso Entidades-NO Tablas
    '----------------------------------------------------------------
    Private Sub _MaximaPresentacion()
        ' Sets CajaXConjunto and UnidadXCaja to those of the product's largest layout; IDCompania
        ' and IDProducto must be set first, and other properties are left as they were.
        Dim dsArmado As DataSet
        Dim dtArmado As DataTable
        Dim lngFila As Integer = Nothing

        ' Goes through the public Selecciona, whose MaxPresentacion text orders by units per set
        ' descending, so rows 24 by 30 and 12 by 40 give 24 units and 30 boxes.
        dsArmado = Selecciona(TipoConsulta.MaxPresentacion)

        ' A failed query and an empty result both end with the same message, which replaces any
        ' text the database object reported.
        If Not Err Then
            dtArmado = dsArmado.Tables(0)

            If dtArmado.Rows.Count > 0 Then
                CajaXConjunto = dtArmado.Rows(lngFila).Item("CajaXConjunto")
                UnidadXCaja = dtArmado.Rows(lngFila).Item("UnidadXCaja")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Armado para el IDCompania" & IDCompania.ToString & " IDProducto " & IDProducto
            End If
        Else
            _Err = True
            _ErrorStr = "Falta información en la entidad Armado para el IDCompania" & IDCompania.ToString & " IDProducto " & IDProducto
        End If

        If Not dsArmado Is Nothing Then
            dsArmado.Dispose()
            dsArmado = Nothing
        End If
        If Not dtArmado Is Nothing Then
            dtArmado.Dispose()
            dtArmado = Nothing
        End If
    End Sub

#Region "Metodos Publicos"

    Public Sub Agrega()
        ' The public methods forward straight to their private counterparts and add no checks of
        ' their own.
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

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Function SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet
        SeleccionaBusca = _SeleccionaBusca(OpcionConsulta)
    End Function

    Public Sub SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function


    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        ' The field names in each list follow the order of TipoBusqueda or TipoBusquedaAlias, and
        ' bAlias must match the value later passed to ComboSeleccion.
        If Not bAlias Then
            _ComboBusqueda("IDArmado, IDProducto, Producto, CajaXConjunto, UnidadXCaja, CamaConjunto", ddlBusqueda)
        Else
            _ComboBusqueda("IDArmado,CajaXConjunto,UnidadXCaja", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    Public Sub CargaComboDBSinOrigen(ByRef ComboBox As DropDownList)
        _CargaComboDBSinOrigen(ComboBox)
    End Sub

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

    ' Para ver si existe
    Public Sub MaximaPresentacion()
        ' Leaves _Err set to True and a message when the product has no layout, and otherwise
        ' loads the largest layout's counts.
        _MaximaPresentacion()
    End Sub

#End Region

End Class
