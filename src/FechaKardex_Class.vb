' Keeps the key of a FechaKardex row (warehouse ID, company ID, start date, end date) and turns it
' into SQL statements. Reads join the row to Bodega and Compania to get their names. Each data
' method gets a DB object from TipoDB("strConnSQL") and builds its SQL by string concatenation. It
' runs the statement alone, or inside the caller's transaction once Comando has been set, then
' copies DB.Err and DB.ErrorStr into _Err and _ErrorStr for the caller to check. Callers set the
' key properties first, then call one public method; ordered queries also read CampoOrdena and
' TipoOrdena through _ClausulaOrden.
Imports System.Data
Imports System.Data.SqlClient

Public Class FechaKardex_Class
    Inherits EntidadGenerica_Class

#Region "Propiedades"

    ''' <summary>
    ''' Command object of an outer transaction; every statement in the class is passed to it once it
    ''' is set.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Stays False until the Comando setter runs; nothing in the class sets it back to False.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _FechaInicial As Date
    Private _FechaFinal As Date

    Private _NombreBodega As String
    Private _NombreCompania As String

    Private Enum TipoBusqueda
        IDBodega
        Bodega
        FechaInicial
        FechaFinal
    End Enum

    Enum OpcionCuenta
        CuentaPorBodegaCompania
    End Enum

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Any assignment switches on transaction mode, even assigning Nothing.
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

    ''' <summary>
    ''' Filled only by SeleccionaProceso from the joined Bodega row; it stays empty after any other
    ''' call.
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

#End Region

#Region "Metodos Generador"

    ''' <summary>
    ''' Inserts one row from the four key properties. IDs go in as plain numbers and both dates go
    ''' through FormateaFechaHora, so the time part is kept.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnSQL")
        strSQL = "INSERT INTO FechaKardex (" & _
                "IDBodega,IDCompania,FechaInicial,FechaFinal)" & _
                " VALUES (" & _
                IDBodega.ToString & "," & _
                IDCompania.ToString & "," & _
                FormateaFechaHora(FechaInicial) & "," & _
                FormateaFechaHora(FechaFinal) & ")"
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes only the row whose four key columns all match, so the dates must equal the stored
    ''' values, including the time.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnSQL")
        strSQL = "DELETE FROM FechaKardex"

        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        strSQL = strSQL & " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes every date range stored for the warehouse and company pair, whatever the dates.
    ''' </summary>
    Private Sub _EliminaXBodegaCia()
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnSQL")
        strSQL = "DELETE FROM FechaKardex"

        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString & " AND IDCompania = " & IDCompania.ToString
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    Private Function _Selecciona() As DataSet
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT  FK.IDBodega, B.Nombre AS NombreBodega, FK.IDCompania, C.Nombre AS NombreCompania, FK.FechaInicial, FK.FechaFinal"
        strSQL = strSQL & " FROM FechaKardex AS FK INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON FK.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON FK.IDCompania = C.IDCompania"

        ' "1 = 1" lets each optional filter start with AND whether or not an earlier filter was
        ' added.
        strSQL = strSQL & " WHERE 1 = 1"
        ' An IDCompania of 0 adds no company filter, so all companies are returned.
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND FK.IDCompania = " & IDCompania.ToString
        End If
        ' The sort always comes from _ClausulaOrden, so CampoOrdena and TipoOrdena control the
        ' order here.
        strSQL = strSQL & " ORDER BY " & _ClausulaOrden()

        If _EsTransaccion Then
            _Selecciona = DB.SeleccionaDB(strSQL, "FechaKardex", Comando)
        Else
            _Selecciona = DB.SeleccionaDB(strSQL, "FechaKardex")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function
    ''' <summary>
    ''' Matches the full four-part key exactly; _SeleccionaProceso uses it to reload a single row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT FK.IDBodega, B.Nombre AS NombreBodega, FK.IDCompania, C.Nombre AS NombreCompania, FK.FechaInicial, FK.FechaFinal"
        strSQL = strSQL & " FROM FechaKardex AS FK INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON FK.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON FK.IDCompania = C.IDCompania"

        strSQL = strSQL & " WHERE FK.IDBodega = " & IDBodega.ToString & " AND FK.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        strSQL = strSQL & " AND FechaFinal = " & FormateaFechaHora(FechaFinal)

        If _EsTransaccion Then
            _SeleccionaLlave = DB.SeleccionaDB(strSQL, "FechaKardex", Comando)
        Else
            _SeleccionaLlave = DB.SeleccionaDB(strSQL, "FechaKardex")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function
    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT FK.IDBodega, B.Nombre AS NombreBodega, FK.IDCompania, C.Nombre AS NombreCompania, FK.FechaInicial, FK.FechaFinal"
        strSQL = strSQL & " FROM FechaKardex AS FK INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON FK.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON FK.IDCompania = C.IDCompania"

        strSQL = strSQL & " WHERE 1 = 1"
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND FK.IDCompania = " & IDCompania.ToString
        End If
        ' CampoBusca and ValorBusca pick one extra filter; these case labels are the names
        ' _ComboSeleccion returns. Any other value adds no filter.
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads the leading number and ignores the rest: "12abc" gives 12 and "abc"
                ' gives 0. Invariant culture keeps a decimal point out of the SQL's way.
                strSQL = strSQL & " AND FK.IDBodega= " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Bodega"
                ' Prefix match on the warehouse name, with quotes doubled: Casa'A becomes LIKE
                ' 'Casa''A%'.
                strSQL = strSQL & " AND B.Nombre LIKE " & Chr(39) & Replace(ValorBusca, "'", "''") & "%" & Chr(39)
            Case "FechaInicial"
                ' Date-only formatting through FormateaFecha, unlike the date-and-time formatting
                ' used elsewhere; CDate throws if ValorBusca is not a date.
                strSQL = strSQL & " AND FechaInicial = " & FormateaFecha(CDate(ValorBusca))
            Case "FechaFinal"
                strSQL = strSQL & " AND FechaFinal = " & FormateaFecha(CDate(ValorBusca))
        End Select
        strSQL = strSQL & " ORDER BY " & _ClausulaOrden()

        If _EsTransaccion Then
            _SeleccionaBusca = DB.SeleccionaDB(strSQL, "FechaKardex", Comando)
        Else
            _SeleccionaBusca = DB.SeleccionaDB(strSQL, "FechaKardex")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function
    ''' <summary>
    ''' Loads the row for the current key into the properties. If the query fails, the properties
    ''' stay unchanged and the DB error stays in _Err; if no row matches, _Err becomes True with a
    ''' message naming the key.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DS As DataSet
        Dim DT As DataTable

        DS = _SeleccionaLlave()
        If _Err = False Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                ' Overwrites the key properties with the stored values and fills the two read-only
                ' name fields.
                IDBodega = CLng(DT.Rows(0).Item("IDBodega"))
                _NombreBodega = CStr(DT.Rows(0).Item("NombreBodega"))
                IDCompania = CLng(DT.Rows(0).Item("IDCompania"))
                _NombreCompania = CStr(DT.Rows(0).Item("NombreCompania"))

                FechaInicial = CDate(DT.Rows(0).Item("FechaInicial"))
                FechaFinal = CDate(DT.Rows(0).Item("FechaFinal"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad FechaKardex para el " & _
                 "IDBodega " & IDBodega.ToString & " IDCompania " & IDCompania.ToString & _
                 " FechaInicial " & CStr(FechaInicial) & " FechaFinal " & CStr(FechaFinal)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Every part of the key is optional here. A zero ID or a default date drops that filter, so a
    ''' fresh instance returns every row.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnSQL")

        strSQL = "SELECT FK.IDBodega, B.Nombre AS NombreBodega, FK.IDCompania, C.Nombre AS NombreCompania, FK.FechaInicial, FK.FechaFinal"
        strSQL = strSQL & " FROM FechaKardex AS FK INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON FK.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON FK.IDCompania = C.IDCompania"

        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND FK.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND FK.IDCompania = " & IDCompania.ToString
        End If

        ' Comparing with Nothing tests for the default Date (1 January 0001), so only dates that
        ' have been set filter the rows.
        If FechaInicial <> Nothing Then
            strSQL = strSQL & " AND FechaInicial = " & FormateaFechaHora(FechaInicial)
        End If
        If FechaFinal <> Nothing Then
            strSQL = strSQL & " AND FechaFinal = " & FormateaFechaHora(FechaFinal)
        End If

        ' If either sort property is unset, a fixed key order is used and _ClausulaOrden is
        ' skipped; Or evaluates both sides.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY FK.IDBodega,FK.IDCompania,FechaInicial,FechaFinal"
        Else
            strSQL = strSQL & " ORDER BY " & _ClausulaOrden()
        End If

        If _EsTransaccion Then
            ' The result table is named "Kardex" here, not "FechaKardex" as in the other reads, so
            ' callers reading it by name must use that name.
            _SeleccionaBuscaGeneral = DB.SeleccionaDB(strSQL, "Kardex", Comando)
        Else
            _SeleccionaBuscaGeneral = DB.SeleccionaDB(strSQL, "Kardex")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    ''' <summary>
    ''' Brackets every dotted part of every comma-separated field and doubles any "]" inside it. A
    ''' sort type other than ASC or DESC, in any case, is dropped. Example: "FK.IDBodega, B.Nombre"
    ''' with "desc" gives "[FK].[IDBodega], [B].[Nombre] desc".
    ''' </summary>
    Private Function _ClausulaOrden() As String
        Dim Campos() As String = ("" & CampoOrdena).Split(","c)
        For i As Integer = 0 To Campos.Length - 1
            Dim Partes() As String = Campos(i).Trim().Split("."c)
            For j As Integer = 0 To Partes.Length - 1
                Partes(j) = "[" & Partes(j).Trim().Replace("]", "]]") & "]"
            Next
            Campos(i) = String.Join(".", Partes)
        Next
        Dim Tipo As String = ("" & TipoOrdena).Trim()
        If String.Compare(Tipo, "ASC", True) <> 0 AndAlso String.Compare(Tipo, "DESC", True) <> 0 Then
            Tipo = ""
        End If
        ' The result always ends with a space followed by the type, which may be empty.
        Return String.Join(", ", Campos) & " " & Tipo
    End Function

    ''' <summary>
    ''' Turns a search-list index into a CampoBusca name; an index outside 0 to 3 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case 0 : _ComboSeleccion = "IDBodega"
            Case 1 : _ComboSeleccion = "Bodega"
            Case 2 : _ComboSeleccion = "FechaInicial"
            Case 3 : _ComboSeleccion = "FechaFinal"
        End Select
    End Function

    ''' <summary>
    ''' The public methods only forward to the private ones of the same name.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub EliminaXBodegaCia()
        _EliminaXBodegaCia()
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

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The list order lines up with indexes 0 to 3 in _ComboSeleccion, so the two must change
        ' together.
        _ComboBusqueda("IDBodega, Bodega, FechaInicial, FechaFinal", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region

End Class
