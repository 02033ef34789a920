' Keeps the rows of the EstacionImpresora table, each linking a warehouse (IDBodega), a station
' (IDEstacion) and a printer (IDImpresora): it inserts, deletes, lists, searches and loads them.
' Every data method gets an access object from TipoDB("strConnSQL") and builds its SQL from the
' current ID properties or from the inherited search and sort values. It then copies that object's
' Err and ErrorStr into _Err and _ErrorStr, so callers check those after each call. When Comando
' has been set, every statement runs through that command instead of a standalone call.
' SeleccionaProceso loads the first matching row into the properties, including the read-only
' names.
Option Explicit On

Public Class EstacionImpresora_Class

    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Opaque command object handed unchanged to EjecutaDB and SeleccionaDB so the statements join
    ''' the caller's open transaction.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Decides whether the data methods pass Comando along; only the Comando setter turns it on.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Integer
    Private _IDEstacion As Integer
    Private _IDImpresora As Integer
    Private _NombreBodega As String
    Private _NombreEstacion As String
    Private _NombreImpresora As String

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' No shown code sets this back to False, so after the first assignment every later
            ' statement on this instance uses Comando, even if Comando is later set to Nothing.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDEstacion() As Integer
        Get
            Return _IDEstacion
        End Get
        Set(ByVal Value As Integer)
            _IDEstacion = Value
        End Set
    End Property

    Public Property IDImpresora() As Integer
        Get
            Return _IDImpresora
        End Get
        Set(ByVal Value As Integer)
            _IDImpresora = Value
        End Set
    End Property

    ''' <summary>
    ''' The three names have no setter; _SeleccionaProceso is the only shown code that fills them,
    ''' from the joined Bodega, Estacion and Impresora rows.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreEstacion() As String
        Get
            Return _NombreEstacion
        End Get
    End Property

    Public ReadOnly Property NombreImpresora() As String
        Get
            Return _NombreImpresora
        End Get
    End Property

    ''' <summary>
    ''' Inserts one link using the current three IDs; the integers are written straight into the
    ''' text, e.g. 2, 5, 7 gives VALUES (2,5,7).
    ''' </summary>
    Private Sub _Agrega()
        Dim strSQL As String
        Dim Accesso As Object

        Accesso = TipoDB("strConnSQL")

        strSQL = "INSERT INTO EstacionImpresora(IDBodega, IDEstacion, IDImpresora)"
        strSQL = strSQL & " VALUES (" & IDBodega.ToString & _
            "," & IDEstacion.ToString & _
            "," & IDImpresora.ToString & ")"

        If _EsTransaccion Then
            Accesso.EjecutaDB(strSQL, Comando)
        Else
            Accesso.EjecutaDB(strSQL)
        End If

        _Err = Accesso.Err
        _ErrorStr = Accesso.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes only the row that matches all three IDs, so it removes at most the one link named by
    ''' the current properties.
    ''' </summary>
    Private Sub _Elimina()
        Dim strSQL As String
        Dim Accesso As Object

        Accesso = TipoDB("strConnSQL")

        strSQL = "DELETE FROM EstacionImpresora"
        strSQL = strSQL & " WHERE IDBodega = " & _
            IDBodega.ToString & _
            " AND IDEstacion = " & _
            IDEstacion.ToString & _
            " AND IDImpresora = " & _
            IDImpresora.ToString

        If _EsTransaccion Then
            Accesso.EjecutaDB(strSQL, Comando)
        Else
            Accesso.EjecutaDB(strSQL)
        End If

        _Err = Accesso.Err
        _ErrorStr = Accesso.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists every link with its three names, sorted by _CreaOrden. The inner joins drop any link
    ''' whose warehouse, station or printer row is missing.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim Ds As DataSet
        Dim strSQL As String
        Dim Accesso As Object

        Accesso = TipoDB("strConnSQL")

        strSQL = "SELECT  EI.IDBodega, B.Nombre AS NombreBodega, EI.IDEstacion, E.Nombre AS NombreEstacion, EI.IDImpresora, I.Nombre AS NombreImpresora"
        strSQL = strSQL & " FROM EstacionImpresora AS EI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON EI.IDBodega = B.IDBodega INNER JOIN"
        ' Stations and printers are joined on IDBodega as well as their own ID, so the same
        ' station number in two warehouses stays apart.
        strSQL = strSQL & " Estacion AS E ON EI.IDBodega = E.IDBodega AND EI.IDEstacion = E.IDEstacion INNER JOIN"
        strSQL = strSQL & " Impresora AS I ON EI.IDBodega = I.IDBodega AND EI.IDImpresora = I.IDImpresora"

        strSQL = strSQL & _CreaOrden()

        If _EsTransaccion Then
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora", _
                                      Comando)
        Else
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora")
        End If

        _Err = Accesso.Err
        _ErrorStr = Accesso.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' SeleccionaLlave loads the single row for all three IDs; SeleccionaXEstacion (value 1) loads
    ''' the rows for one warehouse and station.
    ''' </summary>
    Public Enum OpcionConsulta As Integer
        SeleccionaLlave = 0
        SeleccionaXEstacion
    End Enum

    ''' <summary>
    ''' Returns full SQL, not just a WHERE clause. Only SeleccionaXEstacion has a case; any other
    ''' option leaves Condicion as Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As       _
        EstacionImpresora_Class.OpcionConsulta     _
        ) As String
        Dim Condicion As String

        Select Case OpcionConsulta
            Case Is = EstacionImpresora_Class.OpcionConsulta.SeleccionaXEstacion
                Condicion = "SELECT EI.IDBodega, B.Nombre AS NombreBodega, EI.IDEstacion, E.Nombre AS NombreEstacion, EI.IDImpresora, I.Nombre AS NombreImpresora"
                Condicion = Condicion & " FROM EstacionImpresora AS EI INNER JOIN"
                Condicion = Condicion & " Bodega AS B ON EI.IDBodega = B.IDBodega INNER JOIN"
                Condicion = Condicion & " Estacion AS E ON EI.IDBodega = E.IDBodega AND EI.IDEstacion = E.IDEstacion INNER JOIN"
                Condicion = Condicion & " Impresora AS I ON EI.IDBodega = I.IDBodega AND EI.IDImpresora = I.IDImpresora"

                Condicion = Condicion & " WHERE EI.IDBodega =" & IDBodega.ToString
                Condicion = Condicion & " AND EI.IDEstacion = " & IDEstacion.ToString

                ' This query uses a fixed order instead of _CreaOrden, so the first row is the
                ' lowest IDImpresora for that station.
                Condicion = Condicion & " ORDER BY EI.IDBodega, EI.IDImpresora"
        End Select

        Return Condicion
    End Function

    ''' <summary>
    ''' Runs the SQL built by _CreaCondicion. Selecciona sends SeleccionaLlave to _SeleccionaLlave,
    ''' so only the other options reach this method.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim Ds As DataSet
        Dim strSQL As String
        Dim Accesso As Object

        Accesso = TipoDB("strConnSQL")

        strSQL = _CreaCondicion(OpcionConsulta)

        If _EsTransaccion Then
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora", _
                                      Comando)
        Else
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora")
        End If

        _Err = Accesso.Err
        _ErrorStr = Accesso.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' Exact lookup on all three IDs; with the join it returns at most the one existing link, with
    ''' names attached.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Ds As DataSet
        Dim strSQL As String
        Dim Accesso As Object

        Accesso = TipoDB("strConnSQL")

        strSQL = "SELECT EI.IDBodega, B.Nombre AS NombreBodega, EI.IDEstacion, E.Nombre AS NombreEstacion, EI.IDImpresora, I.Nombre AS NombreImpresora"
        strSQL = strSQL & " FROM EstacionImpresora AS EI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON EI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Estacion AS E ON EI.IDBodega = E.IDBodega AND EI.IDEstacion = E.IDEstacion INNER JOIN"
        strSQL = strSQL & " Impresora AS I ON EI.IDBodega = I.IDBodega AND EI.IDImpresora = I.IDImpresora"
        strSQL = strSQL & " WHERE EI.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND EI.IDEstacion = " & IDEstacion.ToString
        strSQL = strSQL & " AND EI.IDImpresora = " & IDImpresora.ToString

        If _EsTransaccion Then
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora", _
                                      Comando)
        Else
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora")
        End If

        _Err = Accesso.Err
        _ErrorStr = Accesso.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' Filters by the inherited CampoBusca and ValorBusca, whose field names are the strings
    ''' _ComboSeleccion returns. A CampoBusca with no case leaves only WHERE 1 = 1, so every row
    ''' comes back.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim Ds As DataSet
        Dim strSQL As String
        Dim Accesso As Object

        Accesso = TipoDB("strConnSQL")

        strSQL = "SELECT  EI.IDBodega, B.Nombre AS NombreBodega, EI.IDEstacion, E.Nombre AS NombreEstacion, EI.IDImpresora, I.Nombre AS NombreImpresora"
        strSQL = strSQL & " FROM EstacionImpresora AS EI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON EI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Estacion AS E ON EI.IDBodega = E.IDBodega AND EI.IDEstacion = E.IDEstacion INNER JOIN"
        strSQL = strSQL & " Impresora AS I ON EI.IDBodega = I.IDBodega AND EI.IDImpresora = I.IDImpresora"
        strSQL = strSQL & " WHERE 1 = 1"

        Select Case CampoBusca
            Case Is = "IDBodega"
                ' Val reads the leading number and ignores the rest, e.g. "12abc" gives 12 and an
                ' empty value gives 0. InvariantCulture keeps a dot as the decimal separator.
                strSQL = strSQL & " AND EI.IDBodega = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case Is = "Bodega"
                ' Names match as a prefix and single quotes are doubled, e.g. O'Neil becomes LIKE
                ' 'O''Neil%'.
                strSQL = strSQL & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case Is = "IDEstacion"
                strSQL = strSQL & " AND EI.IDEstacion = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case Is = "Estacion"
                strSQL = strSQL & " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case Is = "IDImpresora"
                strSQL = strSQL & " AND EI.IDImpresora = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case Is = "Impresora"
                strSQL = strSQL & " AND I.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        strSQL = strSQL & _CreaOrden()

        If _EsTransaccion Then
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora", _
                                      Comando)
        Else
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora")
        End If

        _Err = Accesso.Err
        _ErrorStr = Accesso.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' Loads the first returned row into the IDs and names. If the query itself fails, the
    ''' properties keep their values and the access error stays in _Err.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As EstacionImpresora_Class.OpcionConsulta)
        Dim Ds As DataSet
        Dim Dt As DataTable

        Select Case OpcionConsulta
            Case Is = EstacionImpresora_Class.OpcionConsulta.SeleccionaLlave
                Ds = _SeleccionaLlave()
            Case Is = EstacionImpresora_Class.OpcionConsulta.SeleccionaXEstacion
                Ds = _Selecciona(OpcionConsulta)
        End Select

        ' A query that succeeds but returns no row is turned into an error here, with a message
        ' naming the IDs that were searched.
        If _Err = False Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                IDBodega = CInt(Dt.Rows(0)("IDBodega"))
                _NombreBodega = CStr(Dt.Rows(0)("NombreBodega"))
                IDEstacion = CInt(Dt.Rows(0)("IDEstacion"))
                _NombreEstacion = CStr(Dt.Rows(0)("NombreEstacion"))
                IDImpresora = CInt(Dt.Rows(0)("IDImpresora"))
                _NombreImpresora = CStr(Dt.Rows(0)("NombreImpresora"))

            Else
                _Err = True
                Select Case OpcionConsulta
                    Case Is = EstacionImpresora_Class.OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad EstacionImpresora para el IDBodega " & IDBodega.ToString & " IDEstacion " & IDEstacion.ToString & " IDImpresora " & IDImpresora.ToString
                    Case Is = EstacionImpresora_Class.OpcionConsulta.SeleccionaXEstacion
                        _ErrorStr = "Falta información en la entidad EstacionImpresora para el IDBodega " & IDBodega.ToString & " IDEstacion " & IDEstacion.ToString
                End Select
            End If
        End If

        ' Both objects are disposed whether or not a row was found, so nothing from the query is
        ' kept past this call.
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Filter by example: an ID left at 0 adds no condition. For instance IDBodega 3 with the other
    ''' two at 0 gives WHERE 1 = 1 AND EI.IDBodega = 3; all three at 0 lists everything.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Ds As DataSet
        Dim strSQL As String
        Dim Accesso As Object

        Accesso = TipoDB("strConnSQL")

        strSQL = "SELECT EI.IDBodega, B.Nombre AS NombreBodega, EI.IDEstacion, E.Nombre AS NombreEstacion, EI.IDImpresora, I.Nombre AS NombreImpresora"
        strSQL = strSQL & " FROM EstacionImpresora AS EI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON EI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Estacion AS E ON EI.IDBodega = E.IDBodega AND EI.IDEstacion = E.IDEstacion INNER JOIN"
        strSQL = strSQL & " Impresora AS I ON EI.IDBodega = I.IDBodega AND EI.IDImpresora = I.IDImpresora"
        strSQL = strSQL & " WHERE 1 = 1"

        ' For an Integer, Nothing compares as 0, so the test reads "ID is not zero".
        If IDBodega <> Nothing Then
            strSQL = strSQL & " AND EI.IDBodega = " & IDBodega.ToString
        End If
        If IDEstacion <> Nothing Then
            strSQL = strSQL & " AND EI.IDEstacion = " & IDEstacion.ToString
        End If
        If IDImpresora <> Nothing Then
            strSQL = strSQL & " AND EI.IDImpresora = " & IDImpresora.ToString
        End If

        strSQL = strSQL & _CreaOrden()

        If _EsTransaccion Then
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora", _
                                      Comando)
        Else
            Ds = Accesso.SeleccionaDB(strSQL, _
                                      "EstacionImpresora")
        End If

        _Err = Accesso.Err
        _ErrorStr = Accesso.ErrorStr
        Return Ds
    End Function

    ''' <summary>
    ''' Values follow the order of the list that ComboBusqueda passes, so a combo index maps
    ''' straight to a member.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDBodega = 0
        Bodega = 1
        IDEstacion = 2
        Estacion = 3
        IDImpresora = 4
        Impresora = 5
    End Enum

    ''' <summary>
    ''' Turns a combo index into the CampoBusca text that _SeleccionaBusca expects, e.g. 3 gives
    ''' "Estacion". Indexes outside 0 to 5 return Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strTexto As String

        Select Case Seleccion
            Case Is = TipoBusqueda.IDBodega
                strTexto = "IDBodega"
            Case Is = TipoBusqueda.Bodega
                strTexto = "Bodega"
            Case Is = TipoBusqueda.IDEstacion
                strTexto = "IDEstacion"
            Case Is = TipoBusqueda.Estacion
                strTexto = "Estacion"
            Case Is = TipoBusqueda.IDImpresora
                strTexto = "IDImpresora"
            Case Is = TipoBusqueda.Impresora
                strTexto = "Impresora"
        End Select

        Return strTexto
    End Function

    ''' <summary>
    ''' Uses the caller's sort only if the direction is ASC or DESC (any case) and the field text
    ''' contains only letters, digits, underscores, dots and brackets, optionally split by commas.
    ''' Anything else falls back to the default key order.
    ''' </summary>
    Private Function _CreaOrden() As String
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            Dim Campo As String = CStr(CampoOrdena).Trim()
            Dim Tipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
            If (Tipo = "ASC" Or Tipo = "DESC") And _
                System.Text.RegularExpressions.Regex.IsMatch(Campo, "^[\[\]A-Za-z0-9_\.]+(\s*,\s*[\[\]A-Za-z0-9_\.]+)*$") Then
                ' Example: field "B.Nombre, EI.IDEstacion" with "desc" gives " ORDER BY B.Nombre,
                ' EI.IDEstacion DESC". In SQL the direction binds only to the last column.
                Return " ORDER BY " & Campo & " " & Tipo
            End If
        End If
        Return " ORDER BY EI.IDBodega, EI.IDEstacion, EI.IDImpresora"
    End Function

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' Without an option this returns all links, sorted by _CreaOrden.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' SeleccionaLlave takes its own fixed query; every other option goes through _CreaCondicion as
    ''' an integer.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As EstacionImpresora_Class.OpcionConsulta) As DataSet
        If OpcionConsulta = EstacionImpresora_Class.OpcionConsulta.SeleccionaLlave Then
            Return _SeleccionaLlave()
        End If
        Return _Selecciona(CInt(OpcionConsulta))
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Check _Err after this call; on success the IDs and names hold the first matching row.
    ''' </summary>
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As EstacionImpresora_Class.OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The order of these names must stay in step with TipoBusqueda and the cases in
        ' _ComboSeleccion and _SeleccionaBusca.
        _ComboBusqueda("IDBodega, Bodega, IDEstacion, Estacion, IDImpresora, Impresora", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
