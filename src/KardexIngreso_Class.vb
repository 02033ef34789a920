' Maps one KardexIngreso row onto properties and builds SQL text from them to insert it, delete
' it, update its quantity and run several queries. The row is keyed by warehouse, company, start
' and end dates, product, ingress type and transaction type. Each operation gets a late-bound
' database object from TipoDB and runs the statement either alone or through the command stored in
' Comando. It then copies that object's Err and ErrorStr into the entity, so the outcome is read
' from _Err after each call. Queries join the name tables so SeleccionaProceso can fill the
' read-only Nombre* properties by reloading the record on its full key. Search and sort inputs
' come from CampoBusca, ValorBusca, CampoOrdena and TipoOrdena, and ComboSeleccion turns a list
' position into a CampoBusca name.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Math
Imports LORSANIX.General_Module
Imports LORSANIX.EntidadGenerica_Class

Public Class KardexIngreso_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Holds the command object passed as the extra argument to every EjecutaDB and SeleccionaDB
    ''' call once transaction mode is on; it is typed Object and is only passed along, never
    ''' inspected here.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and only the Comando setter sets it to True; nothing here resets it, so once a
    ''' command is assigned every later operation on this instance runs through it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' The seven fields from _IDBodega to _IDTipoTransaccion form the key used in the WHERE clauses
    ''' of delete, update and key lookup; _Cantidad is the only column that _Modifica writes.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _FechaInicial As DateTime
    Private _FechaFinal As DateTime
    Private _IDProducto As String
    Private _IDTipoIngreso As Integer
    Private _IDTipoTransaccion As Integer
    Private _Cantidad As Double

    ''' <summary>
    ''' Only _SeleccionaProceso writes these, from the joined name columns, and they are exposed
    ''' read-only; they stay Nothing until a key lookup finds a row.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreTipoIngreso As String
    Private _NombreTipoTransaccion As String

    ''' <summary>
    ''' Numbers the searchable fields 0 to 6; _ComboSeleccion maps each value to one of the
    ''' CampoBusca texts that _SeleccionaBusca recognises.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDProducto = 0
        Producto = 1
        IDTipoIngreso = 2
        TipoIngreso = 3
        IDTipoTransaccion = 4
        TipoTransaccion = 5
        Cantidad = 6
    End Enum

    '******************************************************************************
    '* PROPIEDAD: ComandoDB ()
    '* DESCRIPCION: COMANDO PARA ENLACE CON DB
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Assigning any value, Nothing included, switches the instance into transaction mode
            ' for all later calls.
            _EsTransaccion = True
        End Set
    End Property

    '******************************************************************************
    '* PROPIEDAD: IDBodega ()
    '* DESCRIPCION: IDBODEGA DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    '******************************************************************************
    '* PROPIEDAD: IDCompania ()
    '* DESCRIPCION: IDCOMPANIA DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property

    '******************************************************************************
    '* PROPIEDAD: FechaInicial ()
    '* DESCRIPCION: FECHAINICIAL DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Property FechaInicial() As DateTime
        Get
            Return _FechaInicial
        End Get
        Set(ByVal value As DateTime)
            _FechaInicial = value
        End Set
    End Property

    '******************************************************************************
    '* PROPIEDAD: FechaFinal ()
    '* DESCRIPCION: FECHAFINAL DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Property FechaFinal() As DateTime
        Get
            Return _FechaFinal
        End Get
        Set(ByVal value As DateTime)
            _FechaFinal = value
        End Set
    End Property

    '******************************************************************************
    '* PROPIEDAD: IDProducto ()
    '* DESCRIPCION: IDPRODUCTO DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property

    '******************************************************************************
    '* PROPIEDAD: IDTipoIngreso ()
    '* DESCRIPCION: IDTIPOINGRESO DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDTipoIngreso = value
        End Set
    End Property

    '******************************************************************************
    '* PROPIEDAD: IDTipoTransaccion ()
    '* DESCRIPCION: IDTIPOTRANSACCION DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal value As Integer)
            _IDTipoTransaccion = value
        End Set
    End Property

    '******************************************************************************
    '* PROPIEDAD: Cantidad ()
    '* DESCRIPCION: CANTIDAD DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Property Cantidad() As Double
        Get
            ' Rounding happens on both set and get, to nDECIMALES places with Math.Round's default
            ' round-half-to-even rule; with 2 places, 2.125 becomes 2.12 and 2.375 becomes 2.38.
            Return Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Cantidad = Round(value, nDECIMALES)
        End Set
    End Property

    '******************************************************************************
    '* PROPIEDAD: NombreBodega ()
    '* DESCRIPCION: NOMBREBODEGA DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    '******************************************************************************
    '* PROPIEDAD: NombreCompania ()
    '* DESCRIPCION: NOMBRECOMPANIA DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    '******************************************************************************
    '* PROPIEDAD: NombreProducto ()
    '* DESCRIPCION: NOMBREPRODUCTO DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

    '******************************************************************************
    '* PROPIEDAD: NombreTipoIngreso ()
    '* DESCRIPCION: NOMBRETIPOINGRESO DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    ReadOnly Property NombreTipoIngreso() As String
        Get
            Return _NombreTipoIngreso
        End Get
    End Property

    '******************************************************************************
    '* PROPIEDAD: NombreTipoTransaccion ()
    '* DESCRIPCION: NOMBRETIPOTRANSACCION DE LA TABLA KardexIngreso
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    ReadOnly Property NombreTipoTransaccion() As String
        Get
            Return _NombreTipoTransaccion
        End Get
    End Property

    '******************************************************************************
    '* METODO: _Agrega ()
    '* DESCRIPCION: AGREGA UN REGISTRO A LA DB Y A LA CLASE
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Private Sub _Agrega()
        ' TipoDB is asked for a database object by the setting name strConnSQL; because db is
        ' typed Object, EjecutaDB, Err and ErrorStr are resolved at run time.
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Values are concatenated straight into the statement, so each one is formatted for SQL
        ' here. Numbers go through ToString and dates through FormateaFechaHora, whose result gets
        ' no added quotes. IDProducto is wrapped in quotes with inner single quotes doubled, so
        ' A'1 becomes 'A''1'.
        strSQL = "INSERT INTO KardexIngreso (IDBodega,IDCompania,FechaInicial,FechaFinal,IDProducto,"
        strSQL &= " IDTipoIngreso,IDTipoTransaccion,Cantidad)"
        strSQL &= " VALUES ("
        strSQL &= IDBodega.ToString & ","
        strSQL &= IDCompania.ToString & ","
        strSQL &= FormateaFechaHora(FechaInicial) & ","
        strSQL &= FormateaFechaHora(FechaFinal) & ",'"
        strSQL &= Replace(IDProducto, "'", "''") & "',"
        strSQL &= IDTipoIngreso.ToString & ","
        strSQL &= IDTipoTransaccion.ToString & ","
        ' The invariant culture keeps the decimal point a period; under a comma-decimal culture
        ' 1234.5 would render as 1234,5 and be read as two values in the VALUES list.
        strSQL &= Cantidad.ToString(CultureInfo.InvariantCulture) & ")"

        ' With a command assigned, the statement runs through it; otherwise EjecutaDB gets the SQL
        ' alone.
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If
        ' Nothing is returned; the outcome is only reflected in _Err and _ErrorStr, which
        ' overwrite whatever the previous call left there.
        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub

    '******************************************************************************
    '* METODO: _Elimina ()
    '* DESCRIPCION: ELIMINA UN REGISTRO A LA DB
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Private Sub _Elimina()
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String

        ' The WHERE clause names all seven key fields, as _Modifica and _SeleccionaLlave do, so
        ' every one must be set, including both dates down to the stored time, or no row matches.
        strSQL = "DELETE FROM KardexIngreso"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        strSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        strSQL &= " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL &= " AND IDTipoIngreso = " & IDTipoIngreso.ToString
        strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub

    '******************************************************************************
    '* METODO: _Modifica ()
    '* DESCRIPCION: MODIFICA UN REGISTRO EN LA DB Y EN LA CLASE
    '* MODIFICACIONES: CREACION
    '******************************************************************************

    Private Sub _Modifica()
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Only Cantidad is written; changing a key property before this call targets a different
        ' row rather than altering the key of the loaded one.
        strSQL = "UPDATE KardexIngreso"
        strSQL &= " SET Cantidad = " & Cantidad.ToString(CultureInfo.InvariantCulture)
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        strSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        strSQL &= " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL &= " AND IDTipoIngreso = " & IDTipoIngreso.ToString
        strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub

    '******************************************************************************
    '* METODO: _Selecciona ()
    '* DESCRIPCION: REGRESA UN DATASET CON TODOS LOS REGISTROS DE LA TABLA 
    '* MODIFICACIONES: CREACION
    '******************************************************************************

    Private Function _Selecciona() As DataSet
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Every query here uses this same join; because all joins are INNER, a row appears only if
        ' its warehouse, company, product (matched on both company and product), CreaKardexIngreso
        ' pair and IngresoTransaccion pair all exist.
        strSQL = "SELECT KI.IDBodega, B.Nombre AS NombreBodega, KI.IDCompania, C.Nombre AS NombreCompania, KI.FechaInicial, KI.FechaFinal, KI.IDProducto, "
        strSQL &= " P.Nombre AS NombreProducto, KI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, KI.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KI.Cantidad, CKI.Tipo"
        strSQL &= " FROM KardexIngreso AS KI INNER JOIN"
        strSQL &= " Bodega AS B ON KI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON KI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Producto AS P ON KI.IDCompania = P.IDCompania AND KI.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " CreaKardexIngreso AS CKI ON KI.IDTipoIngreso = CKI.IDTipoIngreso AND KI.IDTipoTransaccion = CKI.IDTipoTransaccion INNER JOIN"
        strSQL &= " IngresoTransaccion AS IT ON CKI.IDTipoIngreso = IT.IDTipoIngreso AND CKI.IDTipoTransaccion = IT.IDTipoTransaccion INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON IT.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " TipoTransaccion AS TT ON IT.IDTipoTransaccion = TT.IDTipoTransaccion"
        ' This predicate holds for every row the join keeps, letting each optional filter below
        ' begin with AND.
        strSQL &= " WHERE KI.IDBodega = KI.IDBodega"
        ' A property left at its default means no filter, since Nothing is 0 for these IDs and
        ' DateTime.MinValue for the dates; as a result an ID of 0 cannot be used as a filter
        ' value.
        If Not IDBodega = Nothing Then strSQL &= " AND KI.IDBodega = " & IDBodega.ToString
        If Not IDCompania = Nothing Then strSQL &= " AND KI.IDCompania = " & IDCompania.ToString
        ' Date filters test exact equality, including the time part that FormateaFechaHora
        ' produces, not a range.
        If Not FechaInicial = Nothing Then strSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        If Not FechaFinal = Nothing Then strSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        ' The ORDER BY suffix comes from _ClausulaOrden, which falls back to key order when the
        ' requested sort fails its check.
        strSQL &= _ClausulaOrden()

        Dim ds As DataSet
        If _EsTransaccion Then
            ' The result table is requested under the name KardexIngreso, the same for every query
            ' in this class.
            ds = db.SeleccionaDB(strSQL, "KardexIngreso", Comando)
        Else
            ds = db.SeleccionaDB(strSQL, "KardexIngreso")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' Builds the ORDER BY from CampoOrdena and TipoOrdena only if the field has just letters,
    ''' digits, underscore, period, comma and square brackets, and the direction is blank, ASC or
    ''' DESC in any case. P.Nombre with desc gives ORDER BY P.Nombre desc, while a field of Nombre
    ''' DESC fails on its space and key order is used.
    ''' </summary>
    Private Function _ClausulaOrden() As String
        ' Appending an empty string turns a Nothing CampoOrdena into an empty string so the loop
        ' can run over it.
        Dim campo As String = CampoOrdena & ""
        Dim tipo As String = (TipoOrdena & "").Trim().ToUpperInvariant()
        Dim valido As Boolean = (tipo = "" OrElse tipo = "ASC" OrElse tipo = "DESC")
        For Each ch As Char In campo
            If Not (Char.IsLetterOrDigit(ch) OrElse ch = "_"c OrElse ch = "."c OrElse ch = ","c OrElse ch = "["c OrElse ch = "]"c) Then
                valido = False
            End If
        Next
        If valido Then
            ' The original CampoOrdena and TipoOrdena are emitted, not the trimmed copy, so a
            ' direction such as " asc " passes the check and is written with its spaces.
            Return " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Return " ORDER BY KI.IDBodega,KI.IDCompania,FechaInicial,FechaFinal,KI.IDProducto"
    End Function

    '******************************************************************************
    '* METODO: _SeleccionaLlave ()
    '* DESCRIPCION: REGRESA TODOS LOS REGISTROS DE LA TABLA, DE ACUERDO A SU LLAVE
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Private Function _SeleccionaLlave() As DataSet
        ' Unlike _Selecciona, this adds every key field unconditionally, so zero IDs and
        ' DateTime.MinValue dates are matched literally and only rows equal on all seven key
        ' values come back.
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT  KI.IDBodega, B.Nombre AS NombreBodega, KI.IDCompania, C.Nombre AS NombreCompania, KI.FechaInicial, KI.FechaFinal, KI.IDProducto, "
        strSQL &= " P.Nombre AS NombreProducto, KI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, KI.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KI.Cantidad, CKI.Tipo"
        strSQL &= " FROM KardexIngreso AS KI INNER JOIN"
        strSQL &= " Bodega AS B ON KI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON KI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Producto AS P ON KI.IDCompania = P.IDCompania AND KI.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " CreaKardexIngreso AS CKI ON KI.IDTipoIngreso = CKI.IDTipoIngreso AND KI.IDTipoTransaccion = CKI.IDTipoTransaccion INNER JOIN"
        strSQL &= " IngresoTransaccion AS IT ON CKI.IDTipoIngreso = IT.IDTipoIngreso AND CKI.IDTipoTransaccion = IT.IDTipoTransaccion INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON IT.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " TipoTransaccion AS TT ON IT.IDTipoTransaccion = TT.IDTipoTransaccion"
        strSQL &= " WHERE KI.IDBodega = KI.IDBodega"
        strSQL &= " AND KI.IDBodega = " & IDBodega.ToString
        strSQL &= " AND KI.IDCompania = " & IDCompania.ToString
        strSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        strSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        strSQL &= " AND KI.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        strSQL &= " AND KI.IDTipoIngreso = " & IDTipoIngreso.ToString
        strSQL &= " AND KI.IDTipoTransaccion = " & IDTipoTransaccion.ToString

        Dim ds As DataSet
        If _EsTransaccion Then
            ds = db.SeleccionaDB(strSQL, "KardexIngreso", Comando)
        Else
            ds = db.SeleccionaDB(strSQL, "KardexIngreso")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds

    End Function

    '******************************************************************************
    '* METODO: _SeleccionaBusca ()
    '* DESCRIPCION: REGRESA TODOS LOS REGISTROS QUE COINCIDAN EN EL CRITERIO DE BUSQUEDA
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Private Function _SeleccionaBusca() As DataSet
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT KI.IDBodega, B.Nombre AS NombreBodega, KI.IDCompania, C.Nombre AS NombreCompania, KI.FechaInicial, KI.FechaFinal, KI.IDProducto, "
        strSQL &= " P.Nombre AS NombreProducto, KI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, KI.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KI.Cantidad, CKI.Tipo"
        strSQL &= " FROM KardexIngreso AS KI INNER JOIN"
        strSQL &= " Bodega AS B ON KI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON KI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Producto AS P ON KI.IDCompania = P.IDCompania AND KI.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " CreaKardexIngreso AS CKI ON KI.IDTipoIngreso = CKI.IDTipoIngreso AND KI.IDTipoTransaccion = CKI.IDTipoTransaccion INNER JOIN"
        strSQL &= " IngresoTransaccion AS IT ON CKI.IDTipoIngreso = IT.IDTipoIngreso AND CKI.IDTipoTransaccion = IT.IDTipoTransaccion INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON IT.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " TipoTransaccion AS TT ON IT.IDTipoTransaccion = TT.IDTipoTransaccion"
        strSQL &= " WHERE KI.IDBodega = KI.IDBodega"
        If Not IDBodega = Nothing Then strSQL &= " AND KI.IDBodega = " & IDBodega.ToString
        If Not IDCompania = Nothing Then strSQL &= " AND KI.IDCompania = " & IDCompania.ToString
        If Not FechaInicial = Nothing Then strSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        If Not FechaFinal = Nothing Then strSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)

        ' CampoBusca adds at most one extra condition; any value not listed, Nothing included,
        ' adds none, leaving only the default-based filters above.
        Select Case CampoBusca
            Case "IDBodega"
                ' Numeric cases parse ValorBusca with the invariant culture and write the parsed
                ' number back, so only a valid number reaches the SQL; text such as 12a throws a
                ' FormatException from this method before any query runs.
                strSQL &= " AND KI.IDBodega= " & Long.Parse(CStr(ValorBusca), CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
            Case "Bodega"
                ' Name and code cases are prefix matches: Tor becomes LIKE 'Tor%' and matches
                ' Tornillo, and a quote is doubled, so D'Agua becomes 'D''Agua%'.
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "FechaInicial"
                ' These two cases use FormateaFecha rather than FormateaFechaHora; CDate converts
                ' ValorBusca by the current culture and throws on text it cannot read as a date.
                strSQL &= " AND FechaInicial = " & FormateaFecha(CDate(ValorBusca))
            Case "FechaFinal"
                strSQL &= " AND FechaFinal = " & FormateaFecha(CDate(ValorBusca))
            Case "IDProducto"
                strSQL &= " AND KI.IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Producto"
                strSQL &= " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoIngreso"
                strSQL &= " AND KI.IDTipoIngreso = " & Integer.Parse(CStr(ValorBusca), CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
            Case "TipoIngreso"
                strSQL &= " AND TI.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoTransaccion"
                strSQL &= " AND KI.IDTipoTransaccion = " & Integer.Parse(CStr(ValorBusca), CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
            Case "TipoTransaccion"
                strSQL &= " AND TT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Cantidad"
                ' The R format writes the parsed double so it reads back as the same value, e.g.
                ' 0.1 stays 0.1; the condition is exact equality on Cantidad.
                strSQL &= " AND Cantidad= " & Double.Parse(CStr(ValorBusca), CultureInfo.InvariantCulture).ToString("R", CultureInfo.InvariantCulture)

        End Select
        strSQL &= _ClausulaOrden()

        Dim ds As DataSet
        If _EsTransaccion Then
            ds = db.SeleccionaDB(strSQL, "KardexIngreso", Comando)
        Else
            ds = db.SeleccionaDB(strSQL, "KardexIngreso")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds

    End Function

    '******************************************************************************
    '* METODO: _SeleccionaProceso ()
    '* DESCRIPCION: LLENA LAS VARIABLES DE LA CLASE CON ALGUN REGISTRO ESPECIFICO
    '* MODIFICACIONES: CREACION
    '******************************************************************************
    Private Sub _SeleccionaProceso()
        ' The key properties must be set before this call, because the row is loaded through
        ' _SeleccionaLlave.
        Dim ds As DataSet
        ds = _SeleccionaLlave()
        ' If the query itself failed, no property changes and the query's error stays in _Err.
        If Not _Err Then
            Dim dt As DataTable
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Values from the first row go through the property setters, so Cantidad is
                ' rounded again and the key properties get back the values they were queried with.
                ' The Nombre* fields are written directly because they have no setters.
                IDBodega = dt.Rows(0)("IDBodega")
                _NombreBodega = dt.Rows(0)("NombreBodega")
                IDCompania = dt.Rows(0)("IDCompania")
                _NombreCompania = dt.Rows(0)("NombreCompania")
                FechaInicial = dt.Rows(0)("FechaInicial")
                FechaFinal = dt.Rows(0)("FechaFinal")
                IDProducto = dt.Rows(0)("IDProducto")
                _NombreProducto = dt.Rows(0)("NombreProducto")
                IDTipoIngreso = dt.Rows(0)("IDTipoIngreso")
                _NombreTipoIngreso = dt.Rows(0)("NombreTipoIngreso")
                IDTipoTransaccion = dt.Rows(0)("IDTipoTransaccion")
                _NombreTipoTransaccion = dt.Rows(0)("NombreTipoTransaccion")
                Cantidad = dt.Rows(0)("Cantidad")
            Else
                ' An empty result is raised as an error here, with all seven key values in the
                ' message, so a missing record reaches the caller the same way a failed query
                ' does.
                _Err = True
                _ErrorStr = "Falta información en la entidad KardexIngreso para el IDBodega " & IDBodega.ToString & " IDCompania " & IDCompania.ToString & " FechaInicial " & FechaInicial & " FechaFinal " & FechaFinal & " IDProducto " & IDProducto & " TipoIngreso " & IDTipoIngreso.ToString & " IDTipoTransaccion " & IDTipoTransaccion.ToString
            End If
        End If

    End Sub

    '******************************************************************************
    '* METODO: _SeleccionaBuscaGeneral() 
    '* DESCRIPCION: REGRESA TODOS LOS REGISTROS QUE COINCIDAN EN LA BUSQUEDA GENERAL
    '* MODIFICACIONES: CREACION
    '******************************************************************************

    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim db As Object
        db = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT KI.IDBodega, B.Nombre AS NombreBodega, KI.IDCompania, C.Nombre AS NombreCompania, KI.FechaInicial, KI.FechaFinal, KI.IDProducto, "
        strSQL &= " P.Nombre AS NombreProducto, KI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, KI.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KI.Cantidad, CKI.Tipo"
        strSQL &= " FROM KardexIngreso AS KI INNER JOIN"
        strSQL &= " Bodega AS B ON KI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON KI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Producto AS P ON KI.IDCompania = P.IDCompania AND KI.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " CreaKardexIngreso AS CKI ON KI.IDTipoIngreso = CKI.IDTipoIngreso AND KI.IDTipoTransaccion = CKI.IDTipoTransaccion INNER JOIN"
        strSQL &= " IngresoTransaccion AS IT ON CKI.IDTipoIngreso = IT.IDTipoIngreso AND CKI.IDTipoTransaccion = IT.IDTipoTransaccion INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON IT.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " TipoTransaccion AS TT ON IT.IDTipoTransaccion = TT.IDTipoTransaccion"
        strSQL &= " WHERE KI.IDBodega = KI.IDBodega"
        If Not IDBodega = Nothing Then strSQL &= " AND KI.IDBodega = " & IDBodega.ToString
        If Not IDCompania = Nothing Then strSQL &= " AND KI.IDCompania = " & IDCompania.ToString
        If Not FechaInicial = Nothing Then strSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        If Not FechaFinal = Nothing Then strSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        ' Comparing with Nothing is also true for an empty string in VB, so both mean no product
        ' filter; of the queries with optional filters, only this one can filter on product.
        If IDProducto <> Nothing Then strSQL &= " AND KI.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        ' A blank CampoOrdena or TipoOrdena, Nothing or empty, goes straight to key order; only
        ' when both are given is _ClausulaOrden used, and it can still fall back to the same
        ' order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY KI.IDBodega,KI.IDCompania,FechaInicial,FechaFinal,KI.IDProducto"
        Else
            strSQL &= _ClausulaOrden()
        End If

        Dim ds As DataSet
        If _EsTransaccion Then
            ds = db.SeleccionaDB(strSQL, "KardexIngreso", Comando)
        Else
            ds = db.SeleccionaDB(strSQL, "KardexIngreso")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return ds

    End Function

    '******************************************************************************
    '* METODO: _ComboSeleccion ()
    '* DESCRIPCION: DEVUELVE EN UNA LISTA EL NOMBRE DEL CAMPO (PARA SELECCION DEL USUARIO)
    '* MODIFICACIONES: 28-02-2006
    '******************************************************************************
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        ' A value outside 0 to 6 matches no case and leaves res unassigned, so Nothing is
        ' returned.
        Dim res As String
        Select Case Seleccion
            Case TipoBusqueda.IDProducto
                res = "IDProducto"
            Case TipoBusqueda.Producto
                res = "Producto"
            Case TipoBusqueda.IDTipoIngreso
                res = "IDTipoIngreso"
            Case TipoBusqueda.TipoIngreso
                res = "TipoIngreso"
            Case TipoBusqueda.IDTipoTransaccion
                res = "IDTipoTransaccion"
            Case TipoBusqueda.TipoTransaccion
                res = "TipoTransaccion"
            Case TipoBusqueda.Cantidad
                res = "Cantidad"
        End Select
        Return res
    End Function

    '*********************************************************************************'
    '**************************  METODOS PUBLICOS ************************************'
    '*********************************************************************************'
    Public Sub Agrega()
        ' The public methods only forward to the private ones, so every one of them reports its
        ' outcome through _Err and _ErrorStr rather than a return value or exception, parse and
        ' CDate failures in SeleccionaBusca excepted.
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        ' Lists rows filtered only by those of warehouse, company and the two dates that are not
        ' at their defaults.
        Return _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        ' Returns nothing itself; the loaded row lands in the properties and any failure in _Err
        ' and _ErrorStr.
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The seven names are passed as one comma-separated string in the same order as the
        ' TipoBusqueda values, so position n in this list lines up with the value ComboSeleccion
        ' handles for n.
        _ComboBusqueda("IDProducto,Producto,IDTipoIngreso," & _
                       "NombreTipoIngreso,IDTipoTransaccion,NombreTipoTransaccion,Cantidad", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
End Class
