''' <summary>
''' Maps one row of the RutaDestino table, which links a Ruta row to a Destino row with a sequence,
''' kilometres and a comparison value, and runs SQL for it through the database object returned by
''' the inherited TipoDB("strConnSQL"). Each data-access method forwards to a private counterpart.
''' That counterpart builds a SQL string from the current property values, executes it, and copies
''' the database object's Err and ErrorStr into the inherited _Err and _ErrorStr, which callers read
''' afterwards. The key is the pair IDRuta plus IDDestino, so both must be set before Elimina,
''' Modifica, SeleccionaLlave or SeleccionaProceso. Listing and searching read the inherited
''' CampoOrdena, TipoOrdena, CampoBusca and ValorBusca, which are set beforehand.
''' </summary>
Public Class RutaDestino_Class : Inherits EntidadGenerica_Class


    Private _IDRuta As Integer
    Public Property IDRuta() As Integer
        Get
            Return _IDRuta
        End Get
        Set(ByVal Value As Integer)
            _IDRuta = Value
        End Set
    End Property
    Private _IDDestino As String
    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property
    Private _Secuencia As Integer
    Public Property Secuencia() As Integer
        Get
            Return _Secuencia
        End Get
        Set(ByVal Value As Integer)
            _Secuencia = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounded to the inherited nDECIMALES places on both set and get, so SQL always receives the
    ''' rounded value; e.g. with nDECIMALES = 2, setting 12.346 stores 12.35.
    ''' </summary>
    Private _Kilometros As Double
    Public Property Kilometros() As Double
        Get
            Return System.Math.Round(_Kilometros, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Kilometros = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private _ValorComparativo As Double
    Public Property ValorComparativo() As Double
        Get
            Return System.Math.Round(_ValorComparativo, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _ValorComparativo = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Read-only; only SeleccionaProceso fills this and NombreDestino, from the joined Ruta and
    ''' Destino names.
    ''' </summary>
    Private _NombreRuta As String
    Public ReadOnly Property NombreRuta() As String
        Get
            Return _NombreRuta
        End Get
    End Property
    Private _NombreDestino As String
    Public ReadOnly Property NombreDestino() As String
        Get
            Return _NombreDestino
        End Get
    End Property

    ''' <summary>
    ''' Names are compared as text against CampoBusca in _SeleccionaBusca and returned by
    ''' _ComboSeleccion from their position (IDRuta = 0 through ValorComparativo = 6); ComboBusqueda
    ''' lists them in the same order.
    ''' </summary>
    Private Enum TipoBusqueda
        IDRuta
        Ruta
        IDDestino
        Destino
        Secuencia
        Kilometros
        ValorComparativo
    End Enum

    ''' <summary>
    ''' Chooses the filtered query that _CreaCadenaConsulta builds; PorDestino is the only value.
    ''' </summary>
    Public Enum TipoConsulta
        PorDestino
    End Enum

    Private Sub _Agrega()
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "INSERT INTO RutaDestino(" _
            & "IDRuta, " _
            & "IDDestino, " _
            & "Secuencia, " _
            & "Kilometros, " _
            & "ValorComparativo)"

        ' A zero Kilometros or ValorComparativo is written as SQL NULL, so zero and missing are
        ' stored alike. IDDestino is quoted with embedded quotes doubled, e.g. O'Neil becomes
        ' 'O''Neil'.
        strSQL += " VALUES (" _
            & IDRuta.ToString & "," _
            & "'" & Replace(IDDestino, "'", "''") & "'," _
            & Secuencia.ToString & "," _
            & IIf(Kilometros = 0, "NULL", Kilometros.ToString) & "," _
            & IIf(ValorComparativo = 0, "NULL", ValorComparativo.ToString) & ")"

        oDB.EjecutaDB(strSQL)

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by both key columns; IDDestino is text, so it is quoted with single quotes doubled.
    ''' </summary>
    Private Sub _Elimina()
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "DELETE FROM RutaDestino"
        strSQL += " WHERE IDRuta = " & IDRuta.ToString
        strSQL += " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        oDB.EjecutaDB(strSQL)

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Only the non-key columns are in SET; IDRuta and IDDestino just locate the row and are not
    ''' changed here. Zero values become NULL as in _Agrega.
    ''' </summary>
    Private Sub _Modifica()
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "UPDATE RutaDestino "

        strSQL += " SET Secuencia     = " & Secuencia.ToString & "," _
            & " Kilometros        = " & IIf(Kilometros = 0, "NULL", Kilometros.ToString) & "," _
            & " ValorComparativo  = " & IIf(ValorComparativo = 0, "NULL", ValorComparativo.ToString)

        strSQL += " WHERE IDRuta = " & IDRuta.ToString
        strSQL += " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        oDB.EjecutaDB(strSQL)

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every row with the Ruta and Destino names; the INNER JOINs leave out RutaDestino
    ''' rows without a matching Ruta or Destino.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT RD.IDRuta, R.Nombre AS NombreRuta, RD.IDDestino, D.Nombre AS NombreDestino," _
            & " RD.Secuencia, RD.Kilometros, RD.ValorComparativo"

        strSQL += " FROM RutaDestino AS RD INNER JOIN"
        strSQL += " Ruta AS R ON RD.IDRuta = R.IDRuta INNER JOIN"
        strSQL += " Destino AS D ON RD.IDDestino = D.IDDestino"

        ' CampoOrdena and TipoOrdena are inserted as written, e.g. "Secuencia" and "DESC" give
        ' ORDER BY Secuencia DESC.
        strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Dim dtsADO As DataSet = oDB.SeleccionaDB(strSQL, "RutaDestino")

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dtsADO
    End Function
    ''' <summary>
    ''' Builds the same joined SELECT as _Selecciona, but filtered on the current IDDestino and with
    ''' no ORDER BY.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strTemp As String
        Select Case OpcionConsulta
            Case TipoConsulta.PorDestino
                strTemp = "SELECT RD.IDRuta, R.Nombre AS NombreRuta, RD.IDDestino, D.Nombre AS NombreDestino," _
                    & " RD.Secuencia, RD.Kilometros, RD.ValorComparativo"

                strTemp += " FROM RutaDestino AS RD INNER JOIN"
                strTemp += " Ruta AS R ON RD.IDRuta = R.IDRuta INNER JOIN"
                strTemp += " Destino AS D ON RD.IDDestino = D.IDDestino"

                strTemp += " WHERE RD.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End Select
        Return strTemp
    End Function
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = _CreaCadenaConsulta(OpcionConsulta)

        Dim dtsADO As DataSet = oDB.SeleccionaDB(strSQL, "RutaDestino")

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dtsADO
    End Function
    ''' <summary>
    ''' Restricts the joined SELECT to the current IDRuta and IDDestino pair; SeleccionaProceso
    ''' reads the first row it returns.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT RD.IDRuta, R.Nombre AS NombreRuta, RD.IDDestino, D.Nombre AS NombreDestino," _
            & " RD.Secuencia, RD.Kilometros, RD.ValorComparativo"

        strSQL += " FROM RutaDestino AS RD INNER JOIN"
        strSQL += " Ruta AS R ON RD.IDRuta = R.IDRuta INNER JOIN"
        strSQL += " Destino AS D ON RD.IDDestino = D.IDDestino"

        strSQL += " WHERE RD.IDRuta = " & IDRuta.ToString
        strSQL += " AND RD.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        Dim dtsADO As DataSet = oDB.SeleccionaDB(strSQL, "RutaDestino")

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dtsADO
    End Function


    Private Function _SeleccionaBusca() As DataSet
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT  RD.IDRuta, R.Nombre AS NombreRuta, RD.IDDestino, D.Nombre AS NombreDestino," _
            & " RD.Secuencia, RD.Kilometros, RD.ValorComparativo"

        strSQL += " FROM RutaDestino AS RD INNER JOIN"
        strSQL += " Ruta AS R ON RD.IDRuta = R.IDRuta INNER JOIN"
        strSQL += " Destino AS D ON RD.IDDestino = D.IDDestino"

        ' WHERE 1 = 1 lets each search case append with AND; if CampoBusca matches none of the
        ' TipoBusqueda names, no filter is added and all rows are returned.
        strSQL += " WHERE 1 = 1"
        Select Case CampoBusca
            Case TipoBusqueda.IDRuta.ToString
                strSQL += " AND RD.IDRuta = " & _ValorNumerico(ValorBusca)
            Case TipoBusqueda.Ruta.ToString
                ' Text fields use prefix matching, e.g. ValorBusca "Nor" becomes LIKE 'Nor%';
                ' numeric fields go through _ValorNumerico instead.
                strSQL += " AND R.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDDestino.ToString
                strSQL += " AND RD.IDDestino LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.Destino.ToString
                strSQL += " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.Secuencia.ToString
                strSQL += " AND Secuencia  = " & _ValorNumerico(ValorBusca)
            Case TipoBusqueda.Kilometros.ToString
                strSQL += " AND Kilometros = " & _ValorNumerico(ValorBusca)
            Case TipoBusqueda.ValorComparativo.ToString
                strSQL += " AND ValorComparativo = " & _ValorNumerico(ValorBusca)
        End Select
        strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Dim dtsADO As DataSet = oDB.SeleccionaDB(strSQL, "RutaDestino")

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dtsADO
    End Function
    ''' <summary>
    ''' Parses with NumberStyles.Float and the invariant culture, so "1e3" gives "1000" and "12.5"
    ''' gives "12.5". Text that does not parse, such as "abc" or "12,5" (thousands separators are
    ''' not allowed), gives the word NULL, producing a condition like Secuencia = NULL.
    ''' </summary>
    Private Function _ValorNumerico(ByVal Valor As String) As String
        Dim dValor As Decimal
        If Decimal.TryParse(Valor, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dValor) Then
            Return dValor.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function
    ''' <summary>
    ''' Loads the row for the current key into all properties, including the read-only names. If the
    ''' query sets _Err, or no row matches, the properties keep their previous values; no row sets
    ''' _Err and a message naming both key values.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsADO As DataSet = _SeleccionaLlave()
        Dim dtbADO As DataTable
        If Not _Err Then
            dtbADO = dtsADO.Tables(0)
            If dtbADO.Rows.Count > 0 Then
                IDRuta = dtbADO.Rows(0)("IDRuta")
                _NombreRuta = dtbADO.Rows(0)("NombreRuta")
                IDDestino = dtbADO.Rows(0)("IDDestino")
                _NombreDestino = dtbADO.Rows(0)("NombreDestino")
                Secuencia = dtbADO.Rows(0)("Secuencia")
                ' A NULL column yields Nothing, which becomes 0 in a Double, mirroring how _Agrega
                ' and _Modifica store zero as NULL.
                Kilometros = IIf(dtbADO.Rows(0).IsNull("Kilometros"), Nothing, dtbADO.Rows(0)("Kilometros"))
                ValorComparativo = IIf(dtbADO.Rows(0).IsNull("ValorComparativo"), Nothing, dtbADO.Rows(0)("ValorComparativo"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad RutaDestino para el IDRuta " & IDRuta.ToString & " IDDestino " & IDDestino
            End If
        End If
        ' The DataSet and DataTable are disposed whether or not a row was found.
        If Not dtsADO Is Nothing Then
            dtsADO.Dispose()
            dtsADO = Nothing
        End If
        If Not dtbADO Is Nothing Then
            dtbADO.Dispose()
            dtbADO = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest Secuencia over the whole table, not per IDRuta.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "SELECT Max(Secuencia) FROM RutaDestino"
        Dim strValor As String = oDB.CampoDB(strSQL)

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        ' Val reads the leading number of the returned text, e.g. "17" gives 17, and gives 0 when
        ' there is none.
        Return Val(strValor)
    End Function

    ''' <summary>
    ''' Maps a position to its TipoBusqueda name, e.g. 3 gives "Destino"; any other number matches
    ''' no case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Int32) As String

        Select Case Seleccion
            Case TipoBusqueda.IDRuta
                Return TipoBusqueda.IDRuta.ToString
            Case TipoBusqueda.Ruta
                Return TipoBusqueda.Ruta.ToString
            Case TipoBusqueda.IDDestino
                Return TipoBusqueda.IDDestino.ToString
            Case TipoBusqueda.Destino
                Return TipoBusqueda.Destino.ToString
            Case TipoBusqueda.Secuencia
                Return TipoBusqueda.Secuencia.ToString
            Case TipoBusqueda.Kilometros
                Return TipoBusqueda.Kilometros.ToString
            Case TipoBusqueda.ValorComparativo
                Return TipoBusqueda.ValorComparativo.ToString
        End Select
    End Function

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
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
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

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    ''' <summary>
    ''' Passes the search field names, in TipoBusqueda order, to the inherited _ComboBusqueda to
    ''' fill ddlBusqueda. _SeleccionaBusca recognises exactly these names in CampoBusca.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDRuta, Ruta, IDDestino, Destino, Secuencia, Kilometros, ValorComparativo", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Int32) As String
        Return _ComboSeleccion(Seleccion)
    End Function


End Class
