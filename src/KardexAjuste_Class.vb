' Stores and queries adjustment rows of the KardexAjuste table. Each row is keyed by warehouse,
' company, start date, end date, product and transaction type, and carries a quantity. The public
' methods only forward to private ones, which build SQL text from the current property values, get
' a helper from TipoDB and copy its Err and ErrorStr into the inherited error state. After Comando
' is assigned, every statement is run with that object. Callers set the key or filter properties
' before a call, and SeleccionaProceso loads a found row back into them, including the read-only
' names.
Imports System.Math
Imports System.Data.SqlClient
Public Class KardexAjuste_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Untyped holder for the object passed as the extra argument to EjecutaDB and SeleccionaDB. It
    ''' is read only while _EsTransaccion is True.
    ''' </summary>
    Private _Comando
    ''' <summary>
    ''' Starts False and is set only by the Comando setter. No code in this class sets it back to
    ''' False.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _FechaInicial As Date
    Private _FechaFinal As Date
    Private _IDProducto As String
    Private _IDTipoTransaccion As Integer
    Private _Cantidad As Double

    ''' <summary>
    ''' These four names are filled only by _SeleccionaProceso from the joined tables. No statement
    ''' here writes them to the database.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreTipoTransaccion As String

    ''' <summary>
    ''' Assigning any value, Nothing included, makes every later call on this instance pass this
    ''' object to the helper.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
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
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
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
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounds on both set and get with Math.Round, which uses round-half-to-even. For example, with
    ''' two digits 0.125 is stored as 0.12, not 0.13.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Return Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Round(Value, nDECIMALES)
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
    Public ReadOnly Property NombreTipoTransaccion() As String
        Get
            Return _NombreTipoTransaccion
        End Get
    End Property

    ''' <summary>
    ''' Inserts one row built from the current properties. The helper's outcome is reported only
    ''' through _Err and _ErrorStr; no exception is caught here.
    ''' </summary>
    Private Sub _Agrega()
        Dim cDB = TipoDB("strConnSQL")
        Dim sSQL = "INSERT INTO KardexAjuste (IDBodega,IDCompania,FechaInicial,FechaFinal,IDProducto,"
        sSQL &= " IDTipoTransaccion,Cantidad)"
        sSQL &= " VALUES ("
        sSQL &= IDBodega.ToString & ","
        sSQL &= IDCompania.ToString & ","
        ' The two dates go through FormateaFechaHora, the same helper used in every key comparison
        ' below. This keeps inserted values and later WHERE tests in one format.
        sSQL &= FormateaFechaHora(FechaInicial) & ","
        sSQL &= FormateaFechaHora(FechaFinal) & ",'"
        ' Doubles each single quote so a product code such as O'Brien stays inside the SQL string
        ' literal.
        sSQL &= Replace(IDProducto, "'", "''") & "',"
        sSQL &= IDTipoTransaccion.ToString & ","
        ' The invariant culture always writes a period as the decimal separator. A comma-decimal
        ' culture would turn 12.5 into 12,5, which the VALUES list would read as two values.
        sSQL &= Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
        ' Same branching as in every method below: with a Comando the statement joins the caller's
        ' work, otherwise the helper is called with the SQL alone.
        If _EsTransaccion Then
            cDB.EjecutaDB(sSQL, Comando)
        Else
            cDB.EjecutaDB(sSQL)
        End If
        ' Copied right after the call, so callers check this entity's error fields, not the
        ' helper's.
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Sub
 
    ''' <summary>
    ''' Deletes by all six key columns at once. If any key property is left at its default, that
    ''' default is matched literally rather than skipped.
    ''' </summary>
    Private Sub _Elimina()
        Dim cDB = TipoDB("strConnSQL")
        Dim sSQL = "DELETE FROM KardexAjuste"
        sSQL &= " WHERE IDBodega = " & IDBodega.ToString
        sSQL &= " AND IDCompania = " & IDCompania.ToString
        sSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        sSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        sSQL &= " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        If _EsTransaccion Then
            cDB.EjecutaDB(sSQL, Comando)
        Else
            cDB.EjecutaDB(sSQL)
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Updates only Cantidad. To change any key column, delete the row and add it again.
    ''' </summary>
    Private Sub _Modifica()
        Dim cDB = TipoDB("strConnSQL")
        Dim sSQL = "UPDATE KardexAjuste"
        sSQL &= " SET Cantidad = " & Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture)
        sSQL &= " WHERE IDBodega = " & IDBodega.ToString
        sSQL &= " AND IDCompania = " & IDCompania.ToString
        sSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        sSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        sSQL &= " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        If _EsTransaccion Then
            cDB.EjecutaDB(sSQL, Comando)
        Else
            cDB.EjecutaDB(sSQL)
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists rows with the names of their warehouse, company, product and transaction type, plus
    ''' Tipo from CreaKardexAjuste. The inner joins drop any row without a match in all five joined
    ''' tables.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim cDB = TipoDB("strConnSQL")
        Dim sSQL As String = " SELECT KA.IDBodega, B.Nombre AS NombreBodega, KA.IDCompania, C.Nombre AS NombreCompania, KA.FechaInicial, KA.FechaFinal, KA.IDProducto, "
        sSQL &= " P.Nombre AS NombreProducto, KA.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KA.Cantidad, CKA.Tipo"
        sSQL &= " FROM KardexAjuste AS KA INNER JOIN"
        sSQL &= " Bodega AS B ON KA.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON KA.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON KA.IDCompania = P.IDCompania AND KA.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " CreaKardexAjuste AS CKA ON KA.IDTipoTransaccion = CKA.IDTipoTransaccion INNER JOIN"
        sSQL &= " TipoTransaccion AS TT ON CKA.IDTipoTransaccion = TT.IDTipoTransaccion"

        ' The always-true condition lets each optional filter below begin with AND, whichever of
        ' them apply.
        sSQL &= " WHERE 1 = 1"
        ' A zero ID means no filter. For example, IDBodega 0 with IDCompania 3 lists every
        ' warehouse of company 3.
        If IDBodega <> 0 Then sSQL &= " AND KA.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then sSQL &= " AND KA.IDCompania = " & IDCompania.ToString
        ' A Date compared with Nothing tests for its default value (January 1 of year 1), so an
        ' unset date adds no condition.
        If FechaInicial <> Nothing Then sSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        If FechaFinal <> Nothing Then sSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        ' Always sorts through _OrdenSQL, so CampoOrdena and TipoOrdena must be set before
        ' calling.
        sSQL &= " ORDER BY " & _OrdenSQL()

        Dim oDataSet As DataSet
        If _EsTransaccion Then
            oDataSet = cDB.SeleccionaDB(sSQL, "KardexAjuste", Comando)
        Else
            oDataSet = cDB.SeleccionaDB(sSQL, "KardexAjuste")
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
        Return oDataSet
    End Function
    ''' <summary>
    ''' Fetches the single row matching all six key properties, with the same joined names as
    ''' _Selecciona. No key field is optional here.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim cDB = TipoDB("strConnSQL")
        Dim sSQL As String = " SELECT  KA.IDBodega, B.Nombre AS NombreBodega, KA.IDCompania, C.Nombre AS NombreCompania, KA.FechaInicial, KA.FechaFinal, KA.IDProducto, "
        sSQL &= " P.Nombre AS NombreProducto, KA.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KA.Cantidad, CKA.Tipo"
        sSQL &= " FROM KardexAjuste AS KA INNER JOIN"
        sSQL &= " Bodega AS B ON KA.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON KA.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON KA.IDCompania = P.IDCompania AND KA.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " CreaKardexAjuste AS CKA ON KA.IDTipoTransaccion = CKA.IDTipoTransaccion INNER JOIN"
        sSQL &= " TipoTransaccion AS TT ON CKA.IDTipoTransaccion = TT.IDTipoTransaccion AND KA.IDTipoTransaccion = TT.IDTipoTransaccion"

        sSQL &= " WHERE KA.IDBodega = " & IDBodega.ToString
        sSQL &= " AND KA.IDCompania = " & IDCompania.ToString
        sSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        sSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        sSQL &= " AND KA.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sSQL &= " AND KA.IDTipoTransaccion = " & IDTipoTransaccion.ToString

        Dim oDataSet As DataSet
        If _EsTransaccion Then
            oDataSet = cDB.SeleccionaDB(sSQL, "KardexAjuste", Comando)
        Else
            oDataSet = cDB.SeleccionaDB(sSQL, "KardexAjuste")
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
        Return oDataSet
    End Function
    ''' <summary>
    ''' Applies the same optional filters as _Selecciona, then one extra condition chosen by
    ''' CampoBusca with ValorBusca as its value. A CampoBusca matching no case adds no condition.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim cDB = TipoDB("strConnSQL")

        Dim sSQL As String = " SELECT KA.IDBodega, B.Nombre AS NombreBodega, KA.IDCompania, C.Nombre AS NombreCompania, KA.FechaInicial, KA.FechaFinal, KA.IDProducto, "
        sSQL &= " P.Nombre AS NombreProducto, KA.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KA.Cantidad, CKA.Tipo"
        sSQL &= " FROM KardexAjuste AS KA INNER JOIN"
        sSQL &= " Bodega AS B ON KA.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON KA.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON KA.IDCompania = P.IDCompania AND KA.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " CreaKardexAjuste AS CKA ON KA.IDTipoTransaccion = CKA.IDTipoTransaccion INNER JOIN"
        sSQL &= " TipoTransaccion AS TT ON CKA.IDTipoTransaccion = TT.IDTipoTransaccion"

        sSQL &= " WHERE 1 = 1"

        If IDBodega <> 0 Then sSQL &= " AND KA.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then sSQL &= " AND KA.IDCompania = " & IDCompania.ToString
        If FechaInicial <> Nothing Then sSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        If FechaFinal <> Nothing Then sSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)

        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads only the leading number of the text: "12abc" gives 12 and "abc" gives
                ' 0, so a non-numeric value searches for ID 0.
                sSQL &= " AND KA.IDBodega= " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Bodega"
                ' Text fields use a prefix match: "Cen" finds any name starting with Cen.
                sSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "FechaInicial"
                ' CDate throws on text that is not a date, and this method does not catch it.
                sSQL &= " AND FechaInicial = " & FormateaFecha(CDate(ValorBusca))
            Case "FechaFinal"
                sSQL &= " AND FechaFinal = " & FormateaFecha(CDate(ValorBusca))
            ' These cases compare against the enum member names ("IDProducto", "Producto" and so
            ' on), so renaming a member changes which CampoBusca value matches.
            Case System.Enum.GetName(GetType(TipoBusqueda), TipoBusqueda.IDProducto)
                sSQL &= " AND KA.IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case System.Enum.GetName(GetType(TipoBusqueda), TipoBusqueda.Producto)
                sSQL &= " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case System.Enum.GetName(GetType(TipoBusqueda), TipoBusqueda.IDTipoTransaccion)
                sSQL &= " AND KA.IDTipoTransaccion = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case System.Enum.GetName(GetType(TipoBusqueda), TipoBusqueda.TipoTransaccion)
                sSQL &= " AND TT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case System.Enum.GetName(GetType(TipoBusqueda), TipoBusqueda.Cantidad)
                sSQL &= " AND Cantidad= " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End Select

        sSQL &= " ORDER BY " & _OrdenSQL()
        Dim oDataSet As DataSet
        If _EsTransaccion Then
            oDataSet = cDB.SeleccionaDB(sSQL, "KardexAjuste", Comando)
        Else
            oDataSet = cDB.SeleccionaDB(sSQL, "KardexAjuste")
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
        Return oDataSet
    End Function
    ''' <summary>
    ''' Used only for its member names in _SeleccionaBusca; the numeric values are never read.
    ''' </summary>
    Private Enum TipoBusqueda
        IDProducto
        Producto
        IDTipoTransaccion
        TipoTransaccion
        Cantidad
    End Enum

    ''' <summary>
    ''' Looks up the row for the current key and copies it into the properties. The key must be
    ''' fully set first, because _SeleccionaLlave filters on all six fields.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim oDataSet = _SeleccionaLlave()
        ' On a query error the properties are left unchanged and the helper's error stays in _Err.
        If Not _Err Then
            Dim oDataTable = oDataSet.Tables(0)
            If oDataTable.Rows.Count > 0 Then
                ' Only the first row is read. Key fields are written through their setters, and
                ' names go straight into the private fields because their properties have no
                ' setter.
                IDBodega = oDataTable.Rows(0)("IDBodega")
                _NombreBodega = oDataTable.Rows(0)("NombreBodega")
                IDCompania = oDataTable.Rows(0)("IDCompania")
                _NombreCompania = oDataTable.Rows(0)("NombreCompania")
                FechaInicial = oDataTable.Rows(0)("FechaInicial")
                FechaFinal = oDataTable.Rows(0)("FechaFinal")
                IDProducto = oDataTable.Rows(0)("IDProducto")
                _NombreProducto = oDataTable.Rows(0)("NombreProducto")
                IDTipoTransaccion = oDataTable.Rows(0)("IDTipoTransaccion")
                _NombreTipoTransaccion = oDataTable.Rows(0)("NombreTipoTransaccion")
                Cantidad = oDataTable.Rows(0)("Cantidad")
            Else
                ' No matching row counts as an error, with a message naming every key value
                ' searched.
                _Err = True
                _ErrorStr = "Falta información en la entidad KardexAjuste" & _
                                " para el IDBodega " & IDBodega.ToString & _
                                " IDCompania " & IDCompania.ToString & _
                                " FechaInicial " & FechaInicial & _
                                " FechaFinal " & FechaFinal & _
                                " IDProducto " & IDProducto & _
                                " IDTipoTransaccion " & IDTipoTransaccion.ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like _Selecciona, but it can also filter by exact product code and has a fixed default sort
    ''' order.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim cDB = TipoDB("strConnSQL")

        Dim sSQL As String = " SELECT KA.IDBodega, B.Nombre AS NombreBodega, KA.IDCompania, C.Nombre AS NombreCompania, KA.FechaInicial, KA.FechaFinal, KA.IDProducto, "
        sSQL &= " P.Nombre AS NombreProducto, KA.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, KA.Cantidad, CKA.Tipo"
        sSQL &= " FROM KardexAjuste AS KA INNER JOIN"
        sSQL &= " Bodega AS B ON KA.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON KA.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON KA.IDCompania = P.IDCompania AND KA.IDProducto = P.IDProducto INNER JOIN"
        sSQL &= " CreaKardexAjuste AS CKA ON KA.IDTipoTransaccion = CKA.IDTipoTransaccion INNER JOIN"
        sSQL &= " TipoTransaccion AS TT ON CKA.IDTipoTransaccion = TT.IDTipoTransaccion"

        sSQL &= " WHERE 1 = 1"

        If IDBodega <> 0 Then sSQL &= " AND KA.IDBodega = " & IDBodega.ToString
        If IDCompania <> 0 Then sSQL &= " AND KA.IDCompania = " & IDCompania.ToString
        If FechaInicial <> Nothing Then sSQL &= " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        If FechaFinal <> Nothing Then sSQL &= " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        ' An exact match, unlike the prefix LIKE used for products in _SeleccionaBusca.
        If IDProducto <> Nothing Then
            sSQL &= " AND KA.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End If
        ' If either CampoOrdena or TipoOrdena is unset, the fixed key order is used instead of
        ' _OrdenSQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL &= " ORDER BY KA.IDBodega,KA.IDCompania,FechaInicial,FechaFinal,KA.IDProducto"
        Else
            sSQL &= " ORDER BY " & _OrdenSQL()
        End If

        Dim oDataSet As DataSet
        If _EsTransaccion Then
            oDataSet = cDB.SeleccionaDB(sSQL, "KardexAjuste", Comando)
        Else
            oDataSet = cDB.SeleccionaDB(sSQL, "KardexAjuste")
        End If
        _Err = cDB.Err
        _ErrorStr = cDB.ErrorStr
        Return oDataSet
    End Function
    Private Function _OrdenSQL() As String
        ' Each field of the comma list and each dotted part of it is bracketed and any "]" is
        ' doubled. "KA.IDProducto" becomes [KA].[IDProducto], so the column name cannot end the
        ' ORDER BY clause early.
        Dim campos As String() = CStr(CampoOrdena).Trim().Split(","c)
        For c As Integer = 0 To campos.Length - 1
            Dim partes As String() = campos(c).Trim().Split("."c)
            For i As Integer = 0 To partes.Length - 1
                ' Brackets already present are stripped before wrapping, so [KA].[IDProducto] is
                ' not wrapped twice.
                partes(i) = "[" & partes(i).Trim().TrimStart("["c).TrimEnd("]"c).Replace("]", "]]") & "]"
            Next
            campos(c) = String.Join(".", partes)
        Next
        ' Any direction other than DESC, in any letter case, becomes ASC. In SQL the direction
        ' binds only to the last listed column. For example, "KA.IDBodega, Cantidad" with "desc"
        ' yields "[KA].[IDBodega], [Cantidad] DESC", so the warehouse column still sorts
        ' ascending.
        Dim direccion As String = If(String.Equals(CStr(TipoOrdena).Trim(), "DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")
        Return String.Join(", ", campos) & " " & direccion
    End Function
    ''' <summary>
    ''' Maps a selected index to a search field name: 0 to IDProducto through 4 to Cantidad. Any
    ''' other index returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim CampoSelec As String
        Select Case Seleccion
            Case 0 : CampoSelec = CStr("IDProducto")
            Case 1 : CampoSelec = CStr("Producto")
            Case 2 : CampoSelec = CStr("IDTipoTransaccion")
            Case 3 : CampoSelec = CStr("TipoTransaccion")
            Case 4 : CampoSelec = CStr("Cantidad")
        End Select
        Return CampoSelec
    End Function

    ''' <summary>
    ''' Each public member below only calls its private counterpart, so all behaviour lives in the
    ''' private methods above.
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
    Public Function Selecciona() As System.Data.DataSet
        Return _Selecciona()
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As System.Data.DataSet
        Return _SeleccionaBusca()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    ''' <summary>
    ''' Passes the comma-separated field labels and the caller's control, by reference, to the
    ''' inherited _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDProducto,Producto,IDTipoTransaccion,NombreTipoTransaccion,Cantidad", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
End Class
