' Reads and writes rows of the CalendarioCompra table, each identified by the four values
' IDBodega, IDCompania, IDDivisionProducto and Dia. The caller fills the public properties, then
' calls a public method, which hands off to a private twin that builds a SQL string from those
' properties. The string runs through the object returned by TipoDB("strConnSQL"), and that
' object's Err and ErrorStr are copied into _Err and _ErrorStr, so callers check those after every
' call. Once Comando is assigned, every later statement is sent with that command instead of on
' its own. SeleccionaProceso reads one row back into the properties, including the three read-only
' names.
Imports System
''' <summary>
''' Holds one calendar row's key and settings plus the joined warehouse, company and division names;
''' the same instance is reused across calls, so properties left over from an earlier call still
''' shape the next query.
''' </summary>
Public Class CalendarioCompra_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Passed as the extra argument to EjecutaDB and SeleccionaDB whenever _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and is set only by the Comando setter; neither Reinicia nor any other member
    ''' sets it back.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    Private _IDDivisionProducto As Integer
    Private _Dia As String
    Private _DiasCalculo As Integer
    Private _FechaInicio As Date
    Private _FechaFin As Date
    Private _TipoPromedio As String
    Private _TipoCalculo As String
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreDivisionProducto As String
    Private _IDUsuario As String

    ''' <summary>
    ''' Assigning any value, even Nothing, sets _EsTransaccion, so all later statements on this
    ''' instance take the overload that receives Comando.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Integer)
            _IDBodega = value
        End Set
    End Property
    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Integer)
            _IDCompania = value
        End Set
    End Property
    Public Property IDDivisionProducto() As Integer
        Get
            Return _IDDivisionProducto
        End Get
        Set(ByVal value As Integer)
            _IDDivisionProducto = value
        End Set
    End Property
    Public Property Dia() As String
        Get
            Return _Dia
        End Get
        Set(ByVal value As String)
            _Dia = value
        End Set
    End Property
    Public Property DiasCalculo() As Integer
        Get
            Return _DiasCalculo
        End Get
        Set(ByVal value As Integer)
            _DiasCalculo = value
        End Set
    End Property
    Public Property FechaInicio() As Date
        Get
            Return _FechaInicio
        End Get
        Set(ByVal value As Date)
            _FechaInicio = value
        End Set
    End Property
    Public Property FechaFin() As Date
        Get
            Return _FechaFin
        End Get
        Set(ByVal value As Date)
            _FechaFin = value
        End Set
    End Property
    Public Property TipoPromedio() As String
        Get
            Return _TipoPromedio
        End Get
        Set(ByVal value As String)
            _TipoPromedio = value
        End Set
    End Property
    Public Property TipoCalculo() As String
        Get
            Return _TipoCalculo
        End Get
        Set(ByVal value As String)
            _TipoCalculo = value
        End Set
    End Property
    ''' <summary>
    ''' The three name properties have no setter; only SeleccionaProceso fills them, from the joined
    ''' Bodega, Compania and DivisionProducto rows.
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
    Public ReadOnly Property NombreDivisionProducto() As String
        Get
            Return _NombreDivisionProducto
        End Get
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property

    ''' <summary>
    ''' CuentaPorLlave is the only option, and it counts rows that match the full four-part key.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave = 0
    End Enum
    ''' <summary>
    ''' The member names double as CampoBusca values: ToString on Dia gives "Dia", which is one of
    ''' the cases matched in _SeleccionaBusca.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDDivisionProducto = 2
        DivisionProducto = 3
        Dia = 4
        IDCompania = 5
        Compania = 6
    End Enum
    ''' <summary>
    ''' ConPermisoUsuario limits rows to the companies linked to IDUsuario for the current IDBodega.
    ''' </summary>
    Public Enum TipoConsulta
        ConPermisoUsuario = 0
    End Enum
    ''' <summary>
    ''' Fechas rewrites only FechaInicio and FechaFin, leaving the other columns of the row as they
    ''' are.
    ''' </summary>
    Public Enum TipoModificacion
        Fechas = 0
    End Enum

    ''' <summary>
    ''' Inserts a row built from all nine column properties; the key properties are written as
    ''' given, with no check here for an existing row with the same key.
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO CalendarioCompra(IDBodega, IDCompania, IDDivisionProducto, Dia,"
        strSQL &= " DiasCalculo, FechaInicio, FechaFin, TipoPromedio, TipoCalculo)"
        strSQL &= " VALUES (" & IDBodega.ToString & ","
        strSQL &= IDCompania.ToString & ","
        strSQL &= IDDivisionProducto.ToString & ",'"
        ' Doubling each single quote keeps the text inside its SQL literal, so a value O'X is
        ' written as 'O''X'.
        strSQL &= Replace(Dia, "'", "''") & "',"
        strSQL &= DiasCalculo.ToString & ","
        strSQL &= FormateaFecha(FechaInicio) & ","
        strSQL &= FormateaFecha(FechaFin) & ",'"
        strSQL &= Replace(TipoPromedio, "'", "''") & "','"
        strSQL &= Replace(TipoCalculo, "'", "''") & "')"

        ' The same branch appears in every reader and writer: with a Comando set, the statement
        ' joins that command's work; otherwise EjecutaDB runs it alone.
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        ' Errors are copied instead of raised, so a failed insert leaves the properties unchanged
        ' and only _Err and _ErrorStr report it.
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by the full key; a key with no match reaches EjecutaDB just the same, and what that
    ''' reports comes back in Err.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM CalendarioCompra"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDDivisionProducto = " & IDDivisionProducto.ToString
        strSQL &= " AND Dia = '" & Replace(Dia, "'", "''") & "'"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Rewrites the five non-key columns of the row matched by the four key properties; the key
    ''' itself cannot be changed this way.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE CalendarioCompra"
        strSQL &= " SET DiasCalculo = " & DiasCalculo.ToString & ","
        strSQL &= " FechaInicio     = " & FormateaFecha(FechaInicio) & ","
        strSQL &= " FechaFin        = " & FormateaFecha(FechaFin) & ","
        strSQL &= " TipoPromedio    = '" & Replace(TipoPromedio, "'", "''") & "',"
        strSQL &= " TipoCalculo     = '" & Replace(TipoCalculo, "'", "''") & "'"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDDivisionProducto = " & IDDivisionProducto.ToString
        strSQL &= " AND Dia = '" & Replace(Dia, "'", "''") & "'"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Builds the partial UPDATE for the chosen TipoModificacion; a value with no Case returns just
    ''' "UPDATE CalendarioCompra SET".
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As CalendarioCompra_Class.TipoModificacion) As String
        Dim sSQL As String

        sSQL = "UPDATE CalendarioCompra SET"
        Select Case TipoModificacion
            Case CalendarioCompra_Class.TipoModificacion.Fechas
                sSQL &= " FechaInicio     = " & FormateaFecha(FechaInicio) & ","
                sSQL &= " FechaFin        = " & FormateaFecha(FechaFin)
                sSQL &= " WHERE IDBodega = " & IDBodega.ToString
                sSQL &= " AND IDCompania = " & IDCompania.ToString
                sSQL &= " AND IDDivisionProducto = " & IDDivisionProducto.ToString
                sSQL &= " AND Dia = '" & Replace(Dia, "'", "''") & "'"
        End Select

        Return sSQL
    End Function
    ''' <summary>
    ''' Same run-and-copy-errors pattern as the full Modifica, but the SQL comes from
    ''' _CreaCadenaModificacion.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoModificacion As CalendarioCompra_Class.TipoModificacion)
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = _CreaCadenaModificacion(TipoModificacion)

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists calendar rows with their warehouse, company and division names. The joins are written
    ''' in the WHERE clause, so a calendar row whose IDs have no match in the Bodega, Compania or
    ''' DivisionProducto tables is left out.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT CC.IDBodega, B.Nombre NombreBodega, CC.IDCompania, C.Nombre NombreCompania,"
        strSQL &= " CC.IDDivisionProducto, D.Nombre NombreDivisionProducto, CC.Dia,"
        strSQL &= " DiasCalculo, FechaInicio, FechaFin, TipoPromedio, TipoCalculo"
        strSQL &= " FROM CalendarioCompra CC, Bodega B, Compania C, DivisionProducto D"
        strSQL &= " WHERE CC.IDBodega = B.IDBodega"
        strSQL &= " AND CC.IDCompania = C.IDCompania"
        strSQL &= " AND CC.IDDivisionProducto = D.IDDivisionProducto"
        ' With IDCompania 0 every company is listed; with 7, only company 7.
        If Me.IDCompania <> 0 Then strSQL &= " AND CC.IDCompania = " & IDCompania.ToString
        ' CampoOrdena and TipoOrdena are placed into the SQL as they are, so they must be set
        ' before this call and must name a selected column and sort direction.
        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        If _EsTransaccion Then
            _Selecciona = objDB.SeleccionaDB(strSQL, "CalendarioCompra", Comando)
        Else
            _Selecciona = objDB.SeleccionaDB(strSQL, "CalendarioCompra")
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Builds the SQL for the chosen TipoConsulta; it needs IDBodega, IDDivisionProducto and
    ''' IDUsuario to be set, and it ignores the IDCompania property.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As CalendarioCompra_Class.TipoConsulta) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case CalendarioCompra_Class.TipoConsulta.ConPermisoUsuario
                strSQL = "SELECT CC.IDBodega, B.Nombre NombreBodega, CC.IDCompania, C.Nombre NombreCompania,"
                strSQL &= " CC.IDDivisionProducto, D.Nombre NombreDivisionProducto, CC.Dia,"
                strSQL &= " DiasCalculo, FechaInicio, FechaFin, TipoPromedio, TipoCalculo"
                strSQL &= " FROM CalendarioCompra CC, Bodega B, Compania C, DivisionProducto D"
                strSQL &= " WHERE CC.IDBodega = B.IDBodega"
                strSQL &= " AND CC.IDCompania = C.IDCompania"
                strSQL &= " AND CC.IDDivisionProducto = D.IDDivisionProducto"

                strSQL &= " AND CC.IDBodega = " & IDBodega.ToString
                strSQL &= " AND CC.IDDivisionProducto = " & IDDivisionProducto.ToString

                ' The company filter comes from UsuarioBodegaCompania. With IDBodega 3 and user
                ' "u1", only companies paired with warehouse 3 for "u1" appear, and a user with no
                ' pairs gets no rows.
                strSQL &= " AND CC.IDCompania IN "
                strSQL &= " (SELECT IDCompania FROM UsuarioBodegaCompania"
                strSQL &= " WHERE IDBodega = " & IDBodega.ToString
                strSQL &= " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "')"
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' Unlike the Selecciona overload with no arguments, this query has no ORDER BY, so CampoOrdena
    ''' and TipoOrdena have no effect here.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As CalendarioCompra_Class.TipoConsulta) As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            _Selecciona = objDB.SeleccionaDB(strSQL, "CalendarioCompra", Comando)
        Else
            _Selecciona = objDB.SeleccionaDB(strSQL, "CalendarioCompra")
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Returns the row for the full four-part key, together with the three names; SeleccionaProceso
    ''' reads its first row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT CC.IDBodega, B.Nombre NombreBodega, CC.IDCompania, C.Nombre NombreCompania,"
        strSQL &= " CC.IDDivisionProducto, D.Nombre NombreDivisionProducto, CC.Dia,"
        strSQL &= " DiasCalculo, FechaInicio, FechaFin, TipoPromedio, TipoCalculo, TipoCalculo"
        strSQL &= " FROM CalendarioCompra CC, Bodega B, Compania C, DivisionProducto D"
        strSQL &= " WHERE CC.IDBodega = B.IDBodega"
        strSQL &= " AND CC.IDCompania = C.IDCompania"
        strSQL &= " AND CC.IDDivisionProducto = D.IDDivisionProducto"
        strSQL &= " AND CC.IDBodega = " & IDBodega.ToString
        strSQL &= " AND CC.IDCompania = " & IDCompania.ToString
        strSQL &= " AND CC.IDDivisionProducto = " & IDDivisionProducto.ToString
        strSQL &= " AND CC.Dia = '" & Replace(Dia, "'", "''") & "'"

        If _EsTransaccion Then
            _SeleccionaLlave = objDB.SeleccionaDB(strSQL, "CalendarioCompra", Comando)
        Else
            _SeleccionaLlave = objDB.SeleccionaDB(strSQL, "CalendarioCompra")
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Search query for a list screen: CampoBusca picks the column and ValorBusca the text. A
    ''' nonzero IDCompania narrows the result first, whatever column is searched.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT CC.IDBodega, B.Nombre NombreBodega, CC.IDCompania, C.Nombre NombreCompania,"
        strSQL &= " CC.IDDivisionProducto, D.Nombre NombreDivisionProducto, CC.Dia,"
        strSQL &= " DiasCalculo, FechaInicio, FechaFin, TipoPromedio, TipoCalculo, TipoCalculo"
        strSQL &= " FROM CalendarioCompra CC, Bodega B, Compania C, DivisionProducto D"
        strSQL &= " WHERE CC.IDBodega = B.IDBodega"
        strSQL &= " AND CC.IDCompania = C.IDCompania"
        strSQL &= " AND CC.IDDivisionProducto = D.IDDivisionProducto"
        If Me.IDCompania <> 0 Then strSQL &= " AND CC.IDCompania = " & IDCompania.ToString
        ' Text columns match by prefix, so ValorBusca "Nor" finds names beginning with Nor. ID
        ' columns go through _FiltroEntero, and a CampoBusca not listed adds no filter.
        Select Case CampoBusca
            Case "IDBodega"
                strSQL &= _FiltroEntero("CC.IDBodega")
            Case "Bodega"
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDCompania"
                strSQL &= _FiltroEntero("CC.IDCompania")
            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDivisionProducto"
                strSQL &= _FiltroEntero("CC.IDDivisionProducto")
            Case "DivisionProducto"
                strSQL &= " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Dia"
                strSQL &= " AND CC.Dia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion Then
            _SeleccionaBusca = objDB.SeleccionaDB(strSQL, "CalendarioCompra", Comando)
        Else
            _SeleccionaBusca = objDB.SeleccionaDB(strSQL, "CalendarioCompra")
        End If

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Turns ValorBusca into an exact whole-number filter on Campo.
    ''' </summary>
    Private Function _FiltroEntero(ByVal Campo As String) As String
        Dim nValor As Integer

        ' "12" gives " AND CC.IDBodega = 12". Text that does not parse, such as "12a", gives the
        ' always-false " AND 1 = 0", so the search returns no rows and does not fail.
        If Integer.TryParse(ValorBusca, nValor) Then
            Return " AND " & Campo & " = " & nValor.ToString
        End If
        Return " AND 1 = 0"
    End Function
    ''' <summary>
    ''' Loads the row for the current key into the properties. IDBodega, IDCompania,
    ''' IDDivisionProducto and Dia must be set first, and the row's values replace them.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim objDB As Data.DataSet
        Dim objTabla As Data.DataTable

        objDB = _SeleccionaLlave()
        If Not _Err Then
            objTabla = objDB.Tables(0)
            ' Only the first row is read; the four key values are written back from the database
            ' along with the other columns.
            If objTabla.Rows.Count > 0 Then
                IDBodega = CInt(objTabla.Rows(0).Item("IDBodega"))
                _NombreBodega = CStr(objTabla.Rows(0).Item("NombreBodega"))
                IDCompania = CInt(objTabla.Rows(0).Item("IDCompania"))
                _NombreCompania = CStr(objTabla.Rows(0).Item("NombreCompania"))
                IDDivisionProducto = CInt(objTabla.Rows(0).Item("IDDivisionProducto"))
                _NombreDivisionProducto = CStr(objTabla.Rows(0).Item("NombreDivisionProducto"))
                DiasCalculo = CInt(objTabla.Rows(0).Item("DiasCalculo"))
                Dia = CStr(objTabla.Rows(0).Item("Dia"))
                FechaInicio = CDate(objTabla.Rows(0).Item("FechaInicio"))
                FechaFin = CDate(objTabla.Rows(0).Item("FechaFin"))
                TipoPromedio = CStr(objTabla.Rows(0).Item("TipoPromedio"))
                TipoCalculo = CStr(objTabla.Rows(0).Item("TipoCalculo"))
            Else
                ' An empty result is reported as an error, with a message naming the key that was
                ' looked up; the properties keep their previous values.
                _Err = True
                _ErrorStr = "Falta información en la entidad CalendarioCompra para el " _
                    & "IDBodega " & IDBodega.ToString & " " _
                    & "IDCompania " & IDCompania.ToString & " " _
                    & "IDDivisionProducto " & IDDivisionProducto.ToString & " " _
                    & "Dia " & Dia
            End If
        End If

        ' Both objects are released whether or not the lookup found a row.
        If Not objDB Is Nothing Then
            objDB.Dispose()
            objDB = Nothing
        End If
        If Not objTabla Is Nothing Then
            objTabla.Dispose()
            objTabla = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Filtered listing in which each key property acts as an optional filter: zero IDs and an
    ''' unset Dia add no condition, so after Reinicia every row is returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT CC.IDBodega, B.Nombre NombreBodega, CC.IDCompania, C.Nombre NombreCompania,"
        strSQL &= " CC.IDDivisionProducto, D.Nombre NombreDivisionProducto, CC.Dia,"
        strSQL &= " DiasCalculo, FechaInicio, FechaFin, TipoPromedio, TipoCalculo"
        strSQL &= " FROM CalendarioCompra CC, Bodega B, Compania C, DivisionProducto D"
        strSQL &= " WHERE CC.IDBodega = B.IDBodega"
        strSQL &= " AND CC.IDCompania = C.IDCompania"
        strSQL &= " AND CC.IDDivisionProducto = D.IDDivisionProducto"
        ' IDBodega 5 and IDDivisionProducto 2 with the rest unset give rows for warehouse 5,
        ' division 2, across all companies and days.
        If Me.IDBodega <> 0 Then strSQL &= " AND CC.IDBodega = " & IDBodega.ToString
        If Me.IDCompania <> 0 Then strSQL &= " AND CC.IDCompania = " & IDCompania.ToString
        If Me.IDDivisionProducto <> 0 Then strSQL &= " AND CC.IDDivisionProducto = " & IDDivisionProducto.ToString
        If Me.Dia <> Nothing Then strSQL &= " AND CC.Dia = '" & Replace(Dia, "'", "''") & "'"
        ' A sort is used only when both CampoOrdena and TipoOrdena are set; if either is missing,
        ' rows come back in key order.
        If Me.CampoOrdena = Nothing _
            Or Me.TipoOrdena = Nothing Then
            strSQL &= " ORDER BY CC.IDBodega, CC.IDCompania, CC.IDDivisionProducto, CC.Dia"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = objDB.SeleccionaDB(strSQL, "CalendarioCompra", Comando)
        Else
            _SeleccionaBuscaGeneral = objDB.SeleccionaDB(strSQL, "CalendarioCompra")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Maps a TipoBusqueda number to its name for use as CampoBusca: 3 gives "DivisionProducto".
    ''' IDCompania (5), Compania (6) and any other number match no Case, so the function returns
    ''' Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Return TipoBusqueda.IDBodega.ToString
            Case TipoBusqueda.Bodega
                Return TipoBusqueda.Bodega.ToString
            Case TipoBusqueda.IDDivisionProducto
                Return TipoBusqueda.IDDivisionProducto.ToString
            Case TipoBusqueda.DivisionProducto
                Return TipoBusqueda.DivisionProducto.ToString
            Case TipoBusqueda.Dia
                Return TipoBusqueda.Dia.ToString
        End Select
    End Function
    ''' <summary>
    ''' Clears the four key properties and the error state. DiasCalculo, the dates, TipoPromedio,
    ''' TipoCalculo, IDUsuario, the names and Comando are kept.
    ''' </summary>
    Private Sub _Reinicia()
        IDBodega = 0
        IDCompania = 0
        IDDivisionProducto = 0
        Dia = Nothing
        _Err = False
        _ErrorStr = Nothing
    End Sub
    ''' <summary>
    ''' Builds the count query for the chosen option. CuentaPorLlave counts rows equal to all four
    ''' key properties, so a nonzero result means a row with this key exists.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As CalendarioCompra_Class.OpcionCuenta, _
        ByVal cadOuter As String) As String
        Dim nSeleccion As String
        Dim strSQL As String

        nSeleccion = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))
        Select Case OpcionCuenta
            Case CalendarioCompra_Class.OpcionCuenta.CuentaPorLlave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL &= " FROM CalendarioCompra"

                strSQL &= " WHERE IDBodega = " & IDBodega.ToString
                strSQL &= " AND IDDivisionProducto = " & IDDivisionProducto.ToString
                strSQL &= " AND IDCompania = " & IDCompania.ToString
                strSQL &= " AND Dia = '" & Replace(Dia, "'", "''") & "'"
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' Runs the count query and returns its single value. It returns 0 when the query fails, finds
    ''' no row or gives NULL.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As CalendarioCompra_Class.OpcionCuenta) As Double
        Dim cadConsulta As String
        Dim objDB As Object
        Dim objDS As DataSet
        Dim objTabla As Data.DataTable
        Dim cadOuter As String
        Dim dblCuantos As Integer = 0

        objDB = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        ' cadConsulta starts unassigned, so the result is just the SQL string returned by
        ' _CreaCuentaCondicion.
        cadConsulta = cadConsulta & _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            objDS = objDB.SeleccionaDB(cadConsulta, "CalendarioCompra", Comando)
        Else
            objDS = objDB.SeleccionaDB(cadConsulta, "CalendarioCompra")
        End If

        ' The error state is copied only on failure; a successful count leaves _Err and _ErrorStr
        ' as earlier calls set them.
        If Not objDB.err Then
            objTabla = objDS.Tables(0)
            If objTabla.Rows.Count > 0 Then
                ' Nothing assigned to the Integer becomes 0, so a NULL count returns 0.
                dblCuantos = IIf(objTabla.Rows(0).IsNull("nRegistros"), Nothing, objTabla.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = objDB.Err
            _ErrorStr = objDB.ErrorStr
        End If

        If Not objDS Is Nothing Then
            objDS.Dispose()
            objDS = Nothing
        End If
        If Not objTabla Is Nothing Then
            objTabla.Dispose()
            objTabla = Nothing
        End If

        ' The Integer count is widened to Double on return.
        Return dblCuantos
    End Function

    ''' <summary>
    ''' The public methods below only forward to their private twins, so behaviour and preconditions
    ''' are those described on each private method.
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
    Public Sub Modifica(ByVal TipoModificacion As CalendarioCompra_Class.TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub
    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function
    Public Function Selecciona(ByVal OpcionConsulta As CalendarioCompra_Class.TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function
    ''' <summary>
    ''' Passes the five search names, joined as "IDBodega, Bodega, IDDivisionProducto,
    ''' DivisionProducto, Dia", together with the caller's control to _ComboBusqueda. IDCompania and
    ''' Compania are not in the list, although _SeleccionaBusca handles them.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda(TipoBusqueda.IDBodega.ToString & ", " _
            & TipoBusqueda.Bodega.ToString & ", " _
            & TipoBusqueda.IDDivisionProducto.ToString & ", " _
            & TipoBusqueda.DivisionProducto.ToString & ", " _
            & TipoBusqueda.Dia.ToString, ddlBusqueda)
    End Sub
    ''' <summary>
    ''' Used with ComboBusqueda: the chosen item's position in the list matches its TipoBusqueda
    ''' number, and the name returned is a valid CampoBusca for SeleccionaBusca.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    ''' <summary>
    ''' Returns a count for the chosen option; check _Err as well, because a failed query also
    ''' returns 0.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As CalendarioCompra_Class.OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
