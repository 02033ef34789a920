' Stores and queries rows of the KardexSalida table, each identified by seven values: warehouse,
' company, start date, end date, product, exit type and transaction type. Callers set the key
' properties and Cantidad, then call a public method that forwards to a private one. That method
' builds a literal SQL string and runs it through the database object returned by TipoDB. Each
' database call copies that object's Err and ErrorStr into _Err and _ErrorStr, so callers test
' those after every call instead of catching exceptions. Assigning Comando makes all later
' statements run through the caller's command, and SeleccionaProceso loads one matching row back
' into the properties, including the read-only names.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class KardexSalida_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Untyped holder for the caller's command object; this class only passes it on to EjecutaDB
    ''' and SeleccionaDB.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Starts False and becomes True on the first assignment to Comando; nothing in this class sets
    ''' it back, so every later call on the instance uses that command.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Public Property Comando()
        Get

            Return _Comando

        End Get
        Set(ByVal value)

            _Comando = value
            ' Any assignment, even of Nothing, switches the instance into transaction mode.
            _EsTransaccion = True

        End Set
    End Property

    Private _IDBodega As Long
    Public Property IDBodega() As Long
        Get

            Return _IDBodega

        End Get
        Set(ByVal value As Long)

            _IDBodega = value

        End Set
    End Property

    Private _IDCompania As Long
    Public Property IDCompania() As Long
        Get

            Return _IDCompania

        End Get
        Set(ByVal value As Long)

            _IDCompania = value

        End Set
    End Property

    Private _FechaInicial As Date
    Public Property FechaInicial() As Date
        Get

            Return _FechaInicial

        End Get
        Set(ByVal value As Date)

            _FechaInicial = value

        End Set
    End Property

    Private _FechaFinal As Date
    Public Property FechaFinal() As Date
        Get

            Return _FechaFinal

        End Get
        Set(ByVal value As Date)

            _FechaFinal = value

        End Set
    End Property

    Private _IDProducto As String
    Public Property IDProducto() As String
        Get

            Return _IDProducto

        End Get
        Set(ByVal value As String)

            _IDProducto = value

        End Set
    End Property

    Private _IDTipoSalida As Integer
    Public Property IDTipoSalida() As Integer
        Get

            Return _IDTipoSalida

        End Get
        Set(ByVal value As Integer)

            _IDTipoSalida = value

        End Set
    End Property

    Private _IDTipoTransaccion As Integer
    Public Property IDTipoTransaccion() As Integer
        Get

            Return _IDTipoTransaccion

        End Get
        Set(ByVal value As Integer)

            _IDTipoTransaccion = value

        End Set
    End Property

    Private _Cantidad As Double
    Public Property Cantidad() As Double
        Get

            ' Rounded on both read and write to nDECIMALES places, so the stored value and every
            ' SQL literal built from it share one precision; with nDECIMALES = 2, assigning
            ' 3.14159 stores 3.14.
            Return Math.Round(_Cantidad, nDECIMALES)

        End Get
        Set(ByVal value As Double)

            _Cantidad = Math.Round(value, nDECIMALES)

        End Set
    End Property

    Private _NombreBodega As String
    ''' <summary>
    ''' The Nombre properties have no setters; only SeleccionaProceso fills them from the joined
    ''' name columns, and they stay Nothing until it does.
    ''' </summary>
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

    Private _NombreProducto As String
    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

    Private _NombreTipoSalida As String
    Public ReadOnly Property NombreTipoSalida() As String
        Get
            Return _NombreTipoSalida
        End Get
    End Property


    Private _NombreTipoTransaccion As String
    Public ReadOnly Property NombreTipoTransaccion() As String
        Get
            Return _NombreTipoTransaccion
        End Get
    End Property

    ''' <summary>
    ''' Inserts one row from the eight writable properties, inlined as literals. IDProducto is the
    ''' only quoted text and has each single quote doubled, so O'Neil becomes 'O''Neil'. Both dates
    ''' go through FormateaFechaHora, which keeps the time part.
    ''' </summary>
    Private Sub _Agrega()

        Dim DB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO KardexSalida (IDBodega,IDCompania,FechaInicial,FechaFinal,IDProducto,"
        strSQL += " IDTipoSalida,IDTipoTransaccion,Cantidad)"
        strSQL += " VALUES ("
        strSQL += IDBodega.ToString + ","
        strSQL += IDCompania.ToString + ","
        strSQL += FormateaFechaHora(FechaInicial) + ","
        strSQL += FormateaFechaHora(FechaFinal) + ",'"
        strSQL += Replace(IDProducto, "'", "''") + "',"
        strSQL += IDTipoSalida.ToString + ","
        strSQL += IDTipoTransaccion.ToString + ","
        ' Invariant culture keeps a dot as decimal separator; under a comma culture 2.5 would
        ' become 2,5 and the VALUES list would gain an extra item.
        strSQL += Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture) + ")"

        ' Running on the caller's Comando puts the statement inside the caller's unit of work, so
        ' it commits or rolls back with the rest of it.
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        ' Errors are reported, not thrown; a successful call also overwrites any earlier error
        ' state with DB's values.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub
    ''' <summary>
    ''' Deletes the row matching all seven key columns; Cantidad plays no part. An unset key
    ''' property is still compared, as 0, DateTime.MinValue or an empty product code, rather than
    ''' being dropped from the filter.
    ''' </summary>
    Private Sub _Elimina()

        Dim DB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM KardexSalida"
        strSQL += " WHERE IDBodega = " + IDBodega.ToString
        strSQL += " AND IDCompania = " + IDCompania.ToString
        strSQL += " AND FechaInicial = " + FormateaFechaHora(FechaInicial)
        strSQL += " AND FechaFinal = " + FormateaFechaHora(FechaFinal)
        strSQL += " AND IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        strSQL += " AND IDTipoSalida = " + IDTipoSalida.ToString
        strSQL += " AND IDTipoTransaccion = " + IDTipoTransaccion.ToString


        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub
    ''' <summary>
    ''' Changes only Cantidad for the row whose seven key columns match the properties; changing a
    ''' key column means deleting the row and adding it again.
    ''' </summary>
    Private Sub _Modifica()

        Dim DB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE KardexSalida"
        strSQL += " SET Cantidad = " + Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture)
        strSQL += " WHERE IDBodega = " + IDBodega.ToString
        strSQL += " AND IDCompania = " + IDCompania.ToString
        strSQL += " AND FechaInicial = " + FormateaFechaHora(FechaInicial)
        strSQL += " AND FechaFinal = " + FormateaFechaHora(FechaFinal)
        strSQL += " AND IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        strSQL += " AND IDTipoSalida = " + IDTipoSalida.ToString
        strSQL += " AND IDTipoTransaccion = " + IDTipoTransaccion.ToString


        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub
    ''' <summary>
    ''' Returns rows filtered only by properties that are set: a zero IDBodega or IDCompania, or a
    ''' date equal to Nothing (DateTime.MinValue), adds no condition. Product and type properties
    ''' are ignored here.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim DB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dts As DataSet

        ' strSQL starts as Nothing; VB concatenation treats Nothing as an empty string, so +=
        ' builds the statement normally.
        strSQL += " SELECT KS.IDBodega, B.Nombre AS NombreBodega, KS.IDCompania, C.Nombre AS NombreCompania, KS.FechaInicial, KS.FechaFinal, KS.IDProducto, "
        strSQL += " P.Nombre AS NombreProducto, KS.IDTipoSalida, TS.Nombre AS NombreTipoSalida, KS.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KS.Cantidad,  CKS.Tipo"
        strSQL += " FROM KardexSalida AS KS INNER JOIN"
        strSQL += " Bodega AS B ON KS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON KS.IDCompania = C.IDCompania INNER JOIN"
        ' Products are matched on company and product code together, so one product code under two
        ' companies resolves to each company's own name.
        strSQL += " Producto AS P ON KS.IDCompania = P.IDCompania AND KS.IDProducto = P.IDProducto INNER JOIN"
        ' All joins are INNER, so a row with no match in any of the warehouse, company, product or
        ' type tables is left out of the result.
        strSQL += " CreaKardexSalida AS CKS ON KS.IDTipoSalida = CKS.IDTipoSalida AND KS.IDTipoTransaccion = CKS.IDTipoTransaccion INNER JOIN"
        strSQL += " SalidaTransaccion AS ST ON CKS.IDTipoSalida = ST.IDTipoSalida AND CKS.IDTipoTransaccion = ST.IDTipoTransaccion INNER JOIN"
        strSQL += " TipoSalida AS TS ON ST.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " TipoTransaccion AS TT ON ST.IDTipoTransaccion = TT.IDTipoTransaccion"

        ' WHERE 1 = 1 lets each optional filter below begin with AND regardless of which ones
        ' apply.
        strSQL += " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL += " AND KS.IDBodega = " + IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL += " AND KS.IDCompania = " + IDCompania.ToString
        End If

        If FechaInicial <> Nothing Then
            strSQL += " AND FechaInicial = " + FormateaFechaHora(FechaInicial)
        End If
        If FechaFinal <> Nothing Then
            strSQL += " AND FechaFinal = " + FormateaFechaHora(FechaFinal)
        End If

        ' The sort text is inserted verbatim, so it is checked first; on failure the method
        ' returns Nothing with _Err set and runs no query, so callers must test _Err before using
        ' the result.
        If Not _OrdenValido() Then
            _Err = True
            _ErrorStr = "Orden no válido en la entidad KardexSalida"
            Return Nothing
        End If
        strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena

        If _EsTransaccion Then
            dts = DB.SeleccionaDB(strSQL, "KardexSalida", Comando)
        Else
            dts = DB.SeleccionaDB(strSQL, "KardexSalida")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return dts

    End Function
    ''' <summary>
    ''' Accepts CampoOrdena only as a comma list of names built from letters, digits, underscores,
    ''' dots and square brackets, each optionally followed by ASC or DESC. TipoOrdena may only be
    ''' blank, ASC or DESC; both checks ignore case. For example "KS.IDBodega DESC, [FechaFinal]"
    ''' with "asc" passes. An empty CampoOrdena fails, and so does one with a space inside a name, a
    ''' parenthesis or a semicolon.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' Concatenating with "" turns a Nothing property into an empty string, so Regex.IsMatch
        ' never receives Nothing.
        Dim campo As String = "" & CampoOrdena
        Dim tipo As String = "" & TipoOrdena
        Return Regex.IsMatch(campo, "^\s*[\w.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) _
            AndAlso Regex.IsMatch(tipo, "^\s*(ASC|DESC)?\s*$", RegexOptions.IgnoreCase)
    End Function
    ''' <summary>
    ''' Fetches the row for the full seven-part key, with the same joins and columns as Selecciona.
    ''' Unlike Selecciona, every key value is always applied, so unset properties are compared as 0,
    ''' DateTime.MinValue or an empty product code.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim DB = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dts As DataSet

        strSQL += " SELECT KS.IDBodega, B.Nombre AS NombreBodega, KS.IDCompania, C.Nombre AS NombreCompania, KS.FechaInicial, KS.FechaFinal, KS.IDProducto, "
        strSQL += " P.Nombre AS NombreProducto, KS.IDTipoSalida, TS.Nombre AS NombreTipoSalida, KS.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KS.Cantidad,  CKS.Tipo"
        strSQL += " FROM KardexSalida AS KS INNER JOIN"
        strSQL += " Bodega AS B ON KS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON KS.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Producto AS P ON KS.IDCompania = P.IDCompania AND KS.IDProducto = P.IDProducto INNER JOIN"
        strSQL += " CreaKardexSalida AS CKS ON KS.IDTipoSalida = CKS.IDTipoSalida AND KS.IDTipoTransaccion = CKS.IDTipoTransaccion INNER JOIN"
        strSQL += " SalidaTransaccion AS ST ON CKS.IDTipoSalida = ST.IDTipoSalida AND CKS.IDTipoTransaccion = ST.IDTipoTransaccion INNER JOIN"
        strSQL += " TipoSalida AS TS ON ST.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " TipoTransaccion AS TT ON ST.IDTipoTransaccion = TT.IDTipoTransaccion"
        strSQL += " WHERE KS.IDBodega = " + IDBodega.ToString
        strSQL += " AND KS.IDCompania = " + IDCompania.ToString
        strSQL += " AND FechaInicial = " + FormateaFechaHora(FechaInicial)
        strSQL += " AND FechaFinal = " + FormateaFechaHora(FechaFinal)
        strSQL += " AND KS.IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        strSQL += " AND KS.IDTipoSalida = " + IDTipoSalida.ToString
        strSQL += " AND KS.IDTipoTransaccion = " + IDTipoTransaccion.ToString


        If _EsTransaccion Then
            dts = DB.SeleccionaDB(strSQL, "KardexSalida", Comando)
        Else
            dts = DB.SeleccionaDB(strSQL, "KardexSalida")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return dts

    End Function
    ''' <summary>
    ''' Same filters as Selecciona, plus one condition chosen by CampoBusca and read from
    ''' ValorBusca. An unknown or empty CampoBusca adds nothing. Name and product-code searches
    ''' match by prefix; ID and quantity searches match exactly.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim strSQL As String
        Dim DB = TipoDB("strConnSQL")
        Dim dts As DataSet

        strSQL += " SELECT KS.IDBodega, B.Nombre AS NombreBodega, KS.IDCompania, C.Nombre AS NombreCompania, KS.FechaInicial, KS.FechaFinal, KS.IDProducto, "
        strSQL += " P.Nombre AS NombreProducto, KS.IDTipoSalida, TS.Nombre AS NombreTipoSalida, KS.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KS.Cantidad, CKS.Tipo"
        strSQL += " FROM KardexSalida AS KS INNER JOIN"
        strSQL += " Bodega AS B ON KS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON KS.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Producto AS P ON KS.IDCompania = P.IDCompania AND KS.IDProducto = P.IDProducto INNER JOIN"
        strSQL += " CreaKardexSalida AS CKS ON KS.IDTipoSalida = CKS.IDTipoSalida AND KS.IDTipoTransaccion = CKS.IDTipoTransaccion INNER JOIN"
        strSQL += " SalidaTransaccion AS ST ON CKS.IDTipoSalida = ST.IDTipoSalida AND CKS.IDTipoTransaccion = ST.IDTipoTransaccion INNER JOIN"
        strSQL += " TipoSalida AS TS ON ST.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " TipoTransaccion AS TT ON ST.IDTipoTransaccion = TT.IDTipoTransaccion"
        strSQL += " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL += " AND KS.IDBodega = " + IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL += " AND KS.IDCompania = " + IDCompania.ToString
        End If


        If FechaInicial <> Nothing Then
            strSQL += " AND FechaInicial = " + FormateaFechaHora(FechaInicial)
        End If
        If FechaFinal <> Nothing Then
            strSQL += " AND FechaFinal = " + FormateaFechaHora(FechaFinal)
        End If


        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads the leading number and Str formats it, so "12abc" becomes " 12" and
                ' non-numeric text becomes " 0"; the inlined value is always numeric.
                strSQL += " AND KS.IDBodega= " + Str(Val(ValorBusca))
            Case "Bodega"
                ' Quotes are doubled and % is appended, so "San" matches every warehouse name
                ' starting with San. A % or _ typed into ValorBusca still acts as a LIKE wildcard.
                strSQL += " AND B.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "FechaInicial"
                ' CDate raises an exception when ValorBusca cannot be read as a date in the
                ' current culture, so this case can throw instead of setting _Err.
                strSQL += " AND FechaInicial = " + FormateaFecha(CDate(ValorBusca))
            Case "FechaFinal"
                strSQL += " AND FechaFinal = " + FormateaFecha(CDate(ValorBusca))
            Case "IDProducto"
                strSQL += " AND KS.IDProducto LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "Producto"
                strSQL += " AND P.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "IDTipoSalida"
                strSQL += " AND KS.IDTipoSalida = " + Str(Val(ValorBusca))
            Case "TipoSalida"
                strSQL += " AND TS.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "IDTipoTransaccion"
                strSQL += " AND KS.IDTipoTransaccion = " + Str(Val(ValorBusca))
            Case "TipoTransaccion"
                strSQL += " AND TT.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "Cantidad"
                strSQL += " AND Cantidad= " + Str(Val(ValorBusca))
        End Select

        If Not _OrdenValido() Then
            _Err = True
            _ErrorStr = "Orden no válido en la entidad KardexSalida"
            Return Nothing
        End If
        strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena

        If _EsTransaccion Then
            dts = DB.SeleccionaDB(strSQL, "KardexSalida", Comando)
        Else
            dts = DB.SeleccionaDB(strSQL, "KardexSalida")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return dts

    End Function
    ''' <summary>
    ''' Loads the row found by SeleccionaLlave into this instance. Callers set the seven key
    ''' properties, call SeleccionaProceso, then read Cantidad and the Nombre properties. If the
    ''' lookup reports an error, the properties stay as they were. If it finds no row, _Err is set
    ''' and _ErrorStr lists the key values that were searched.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsKardexSalida As DataSet
        Dim dtbKardexSalida As DataTable

        dtsKardexSalida = _SeleccionaLlave()

        If Not _Err Then
            ' The DataSet is only touched after the lookup reported no error.
            dtbKardexSalida = dtsKardexSalida.Tables(0)
            If dtbKardexSalida.Rows.Count > 0 Then
                ' Only the first row is read. The key properties are reassigned from the database,
                ' and assigning Cantidad rounds it again to nDECIMALES.
                IDBodega = CLng(dtbKardexSalida.Rows(0).Item("IDBodega"))
                _NombreBodega = CStr(dtbKardexSalida.Rows(0).Item("NombreBodega"))

                IDCompania = CLng(dtbKardexSalida.Rows(0).Item("IDCompania"))
                _NombreCompania = CStr(dtbKardexSalida.Rows(0).Item("NombreCompania"))

                FechaInicial = CDate(dtbKardexSalida.Rows(0).Item("FechaInicial"))
                FechaFinal = CDate(dtbKardexSalida.Rows(0).Item("FechaFinal"))

                IDProducto = CStr(dtbKardexSalida.Rows(0).Item("IDProducto"))
                _NombreProducto = CStr(dtbKardexSalida.Rows(0).Item("NombreProducto"))

                IDTipoSalida = CInt(dtbKardexSalida.Rows(0).Item("IDTipoSalida"))
                _NombreTipoSalida = CStr(dtbKardexSalida.Rows(0).Item("NombreTipoSalida"))

                IDTipoTransaccion = CInt(dtbKardexSalida.Rows(0).Item("IDTipoTransaccion"))
                _NombreTipoTransaccion = CStr(dtbKardexSalida.Rows(0).Item("NombreTipoTransaccion"))


                Cantidad = CDbl(dtbKardexSalida.Rows(0).Item("Cantidad"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad KardexSalida para el " _
                        + "IDBodega " + IDBodega.ToString + " " _
                        + "IDCompania " + IDCompania.ToString + " " _
                        + "FechaInicial " + CStr(FechaInicial) + " " _
                        + "FechaFinal " + CStr(FechaFinal) + " " _
                        + "IDProducto " + IDProducto + " " _
                        + "TipoSalida " + IDTipoSalida.ToString + " " _
                        + "IDTipoTransaccion " + IDTipoTransaccion.ToString
            End If
        End If

    End Sub
    ''' <summary>
    ''' Listing query that filters by warehouse, company and dates like Selecciona, and also by
    ''' exact IDProducto when that is set. The result table is named Kardex rather than
    ''' KardexSalida, so callers that read it by name must use Kardex.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim strSQL As String
        Dim DB = TipoDB("strConnSQL")
        Dim dts As DataSet

        strSQL += " SELECT  KS.IDBodega, B.Nombre AS NombreBodega, KS.IDCompania, C.Nombre AS NombreCompania, KS.FechaInicial, KS.FechaFinal, KS.IDProducto, "
        strSQL += " P.Nombre AS NombreProducto, KS.IDTipoSalida, TS.Nombre AS NombreTipoSalida, KS.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KS.Cantidad,  CKS.Tipo"
        strSQL += " FROM KardexSalida AS KS INNER JOIN"
        strSQL += " Bodega AS B ON KS.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON KS.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " Producto AS P ON KS.IDCompania = P.IDCompania AND KS.IDProducto = P.IDProducto INNER JOIN"
        strSQL += " CreaKardexSalida AS CKS ON KS.IDTipoSalida = CKS.IDTipoSalida AND KS.IDTipoTransaccion = CKS.IDTipoTransaccion INNER JOIN"
        strSQL += " SalidaTransaccion AS ST ON CKS.IDTipoSalida = ST.IDTipoSalida AND CKS.IDTipoTransaccion = ST.IDTipoTransaccion INNER JOIN"
        strSQL += " TipoSalida AS TS ON ST.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL += " TipoTransaccion AS TT ON ST.IDTipoTransaccion = TT.IDTipoTransaccion"
        strSQL += " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL += " AND KS.IDBodega = " + IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL += " AND KS.IDCompania = " + IDCompania.ToString
        End If

        If FechaInicial <> Nothing Then
            strSQL += " AND FechaInicial = " + FormateaFechaHora(FechaInicial)
        End If

        If FechaFinal <> Nothing Then
            strSQL += " AND FechaFinal = " + FormateaFechaHora(FechaFinal)
        End If

        ' For a String, <> Nothing also treats "" as Nothing, so an empty product code adds no
        ' filter.
        If IDProducto <> Nothing Then
            strSQL += " AND KS.IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        End If


        ' If either sort property is Nothing or empty, the key columns give the order and
        ' _OrdenValido is not called; only an explicit sort is checked.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " ORDER BY KS.IDBodega,KS.IDCompania,FechaInicial,FechaFinal,KS.IDProducto"
        Else
            If Not _OrdenValido() Then
                _Err = True
                _ErrorStr = "Orden no válido en la entidad KardexSalida"
                Return Nothing
            End If
            strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        If _EsTransaccion Then
            dts = DB.SeleccionaDB(strSQL, "Kardex", Comando)
        Else
            dts = DB.SeleccionaDB(strSQL, "Kardex")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return dts

    End Function
    ''' <summary>
    ''' Translates a search-list index into the CampoBusca name that _SeleccionaBusca recognises;
    ''' for example, 1 gives "Producto" and 4 gives "IDTipoTransaccion". An index outside 0 to 6
    ''' leaves Combo unassigned and returns Nothing, which makes _SeleccionaBusca add no extra
    ''' filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim Combo As String

        Select Case Seleccion
            Case TipoBusqueda.IDProducto
                Combo = "IDProducto"
            Case TipoBusqueda.Producto
                Combo = "Producto"
            Case TipoBusqueda.IDTipoSalida
                Combo = "IDTipoSalida"
            Case TipoBusqueda.TipoSalida
                Combo = "TipoSalida"
            Case TipoBusqueda.IDTipoTransaccion
                Combo = "IDTipoTransaccion"
            Case TipoBusqueda.TipoTransaccion
                Combo = "TipoTransaccion"
            Case TipoBusqueda.Cantidad
                Combo = "Cantidad"
        End Select
        Return Combo

    End Function

    ''' <summary>
    ''' Values 0 to 6 follow the order of the seven names ComboBusqueda passes to _ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda As Integer

        IDProducto = 0
        Producto = 1
        IDTipoSalida = 2
        TipoSalida = 3
        IDTipoTransaccion = 4
        TipoTransaccion = 5
        Cantidad = 6

    End Enum

    ''' <summary>
    ''' Each public member only forwards to its private counterpart, so behaviour and error
    ''' reporting are the ones described there.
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
    ''' ddlBusqueda is untyped and passed ByRef together with the comma-separated names, whose order
    ''' matches the TipoBusqueda values used by ComboSeleccion.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda)
        _ComboBusqueda("IDProducto,Producto,IDTipoSalida,NombreTipoSalida,IDTipoTransaccion,NombreTipoTransaccion,Cantidad", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
