''' <summary>
''' Maps rows of the Fila table, keyed by IDBodega, IDUbicacion, IDCompania and IDProducto, onto the
''' four key properties, builds SQL text from them and hands it to the late-bound object returned by
''' TipoDB("strConnSQL"). Each public method only delegates to its private counterpart. The data
''' methods report failure by setting _Err and _ErrorStr rather than throwing, so callers check
''' those after each call. Once Comando is assigned, every later query passes it along so the work
''' can join the caller's transaction. Callers set the key properties first, then call Agrega,
''' Elimina, a Selecciona variant or CuentaPorCondicion; Reinicia clears the keys and error state.
''' </summary>
Public Class Fila_Class

    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Passed unchanged to EjecutaDB and SeleccionaDB; this class never reads or checks its
    ''' contents.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True on the first assignment to Comando, whatever value is assigned, and nothing in
    ''' this class sets it back to False, not even Reinicia.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Integer
    Private _IDUbicacion As Long
    Private _IDCompania As Integer
    Private _IDProducto As String

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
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

    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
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

    Private Sub _Agrega()

        ' Late-bound, so EjecutaDB, Err and ErrorStr are resolved only at run time.
        Dim DBA As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "INSERT INTO Fila(IDBodega, IDUbicacion, IDCompania, IDProducto)"
        ' Single quotes in IDProducto are doubled, so O'Neil is written as 'O''Neil'. The numeric
        ' keys go in through ToString.
        sSQL = sSQL & " VALUES (" & IDBodega.ToString & "," & IDUbicacion.ToString & "," & _
                IDCompania.ToString & ",'" & Replace(IDProducto, "'", "''") & "')"

        ' Every data method uses this branch: with a Comando the statement runs on it, otherwise
        ' the data-access object runs it by itself.
        If _EsTransaccion = True Then
            DBA.EjecutaDB(sSQL, Comando)
        Else
            DBA.EjecutaDB(sSQL)
        End If

        ' Agrega returns nothing, so this pair is the only way a caller learns whether the insert
        ' succeeded.
        _Err = DBA.Err
        _ErrorStr = DBA.ErrorStr

    End Sub

    Private Sub _Elimina()

        Dim DBA As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        ' The filter uses all four key columns, so only rows matching every one of them are
        ' removed.
        sSQL = "DELETE FROM Fila"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString
        sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        sSQL = sSQL & " AND IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        If _EsTransaccion = True Then
            DBA.EjecutaDB(sSQL, Comando)
        Else
            DBA.EjecutaDB(sSQL)
        End If

        _Err = DBA.Err
        _ErrorStr = DBA.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet

        Dim DBA As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim DSR As DataSet

        ' Lists every row for one IDBodega and IDCompania. IDUbicacion and IDProducto are not used
        ' in this filter.
        sSQL = "SELECT IDBodega, IDUbicacion, IDCompania, IDProducto"
        sSQL = sSQL & " FROM Fila"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString
        sSQL = sSQL & " AND IDCompania = " & IDCompania.ToString
        sSQL = sSQL & _CadenaOrdena()

        If _EsTransaccion = True Then
            DSR = DBA.SeleccionaDB(sSQL, "Fila", Comando)
        Else
            DSR = DBA.SeleccionaDB(sSQL, "Fila")
        End If

        _Err = DBA.Err
        _ErrorStr = DBA.ErrorStr

        Return DSR

    End Function

    ''' <summary>
    ''' Returns the caller's ORDER BY only when every comma-separated part of CampoOrdena is one of
    ''' the four columns and TipoOrdena is empty, ASC or DESC. Anything else gives the default
    ''' order. Example: CampoOrdena "idproducto, IDBodega" with TipoOrdena "desc" gives " ORDER BY
    ''' idproducto, IDBodega DESC", and SQL applies DESC to IDBodega only.
    ''' </summary>
    Private Function _CadenaOrdena() As String

        Dim sOrdenDefecto As String = " ORDER BY IDBodega, IDUbicacion, IDCompania, IDProducto"
        Dim sColumnas() As String = {"IDBODEGA", "IDUBICACION", "IDCOMPANIA", "IDPRODUCTO"}
        ' Appending "" turns a Nothing value into an empty string before Trim.
        Dim sCampo As String = Trim(CampoOrdena & "")
        Dim sTipo As String = UCase(Trim(TipoOrdena & ""))

        If sCampo = "" OrElse (sTipo <> "" AndAlso sTipo <> "ASC" AndAlso sTipo <> "DESC") Then
            Return sOrdenDefecto
        End If
        For Each sParte As String In sCampo.Split(","c)
            ' Each part is trimmed and upper-cased, so the column check ignores case and spaces.
            If Array.IndexOf(sColumnas, UCase(Trim(sParte))) < 0 Then
                Return sOrdenDefecto
            End If
        Next

        ' When sTipo is empty the clause ends in a space, which the SQL ignores.
        Return " ORDER BY " & sCampo & " " & sTipo

    End Function

    ''' <summary>
    ''' Exact-key lookup used by SeleccionaProceso. The result holds the rows that match all four
    ''' values.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim DBA As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim DSR As DataSet

        sSQL = "SELECT IDBodega, IDUbicacion, IDCompania, IDProducto"
        sSQL = sSQL & " FROM Fila"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString
        sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        sSQL = sSQL & " AND IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        If _EsTransaccion = True Then
            DSR = DBA.SeleccionaDB(sSQL, "Fila", Comando)
        Else
            DSR = DBA.SeleccionaDB(sSQL, "Fila")
        End If

        _Err = DBA.Err
        _ErrorStr = DBA.ErrorStr

        Return DSR

    End Function

    Private Function _SeleccionaBusca() As DataSet

        Dim DBA As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim DSR As DataSet

        sSQL = "SELECT IDBodega, IDUbicacion, IDCompania, IDProducto"
        sSQL = sSQL & " FROM Fila"
        sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString
        sSQL = sSQL & " AND IDCompania = " & IDCompania.ToString
        ' Only these two CampoBusca values add a filter; any other value leaves just the bodega
        ' and company conditions.
        Select Case CampoBusca
            Case "IDBodega"
                Dim nValorBusca As Long
                ' A non-numeric ValorBusca such as "abc" adds AND 1 = 0, so the query returns no
                ' rows instead of failing. Because IDBodega is already filtered above, rows come
                ' back only when both values agree.
                If Long.TryParse(ValorBusca, nValorBusca) Then
                    sSQL = sSQL & " AND IDBodega = " & nValorBusca.ToString
                Else
                    sSQL = sSQL & " AND 1 = 0"
                End If
            Case "IDProducto"
                ' Prefix match: ValorBusca "AB" becomes LIKE 'AB%'. Quotes are doubled, but % and
                ' _ typed by the caller still act as LIKE wildcards.
                sSQL = sSQL & " AND IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        sSQL = sSQL & _CadenaOrdena()

        If _EsTransaccion = True Then
            DSR = DBA.SeleccionaDB(sSQL, "Fila", Comando)
        Else
            DSR = DBA.SeleccionaDB(sSQL, "Fila")
        End If

        _Err = DBA.Err
        _ErrorStr = DBA.ErrorStr

        Return DSR

    End Function

    ''' <summary>
    ''' Copies the first row that matches the full key back into the properties. If no row matches,
    ''' it sets _Err and builds a message listing the key values.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim DSR As DataSet = _SeleccionaLlave()
        Dim DRW As DataTable = Nothing

        ' If the query itself failed, _SeleccionaLlave has already set _Err and the properties are
        ' left unchanged.
        If _Err = False Then
            DRW = DSR.Tables(0)
            If DRW.Rows.Count > 0 Then
                IDBodega = DRW.Rows(0).Item("IDBodega")
                IDUbicacion = DRW.Rows(0).Item("IDUbicacion")
                IDCompania = DRW.Rows(0).Item("IDCompania")
                IDProducto = DRW.Rows(0).Item("IDProducto")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Fila para el IDBodega " & " IDBodega " _
                            & IDBodega.ToString & " IDUbicacion " & IDUbicacion.ToString & " IDCompania " & IDCompania.ToString & " IDProducto " & IDProducto
            End If
        End If

        If Not IsNothing(DSR) Then
            DSR.Dispose()
            DSR = Nothing
        End If
        If Not IsNothing(DRW) Then
            DRW.Dispose()
            DRW = Nothing
        End If

    End Sub

    ''' <summary>
    ''' A key that is zero or Nothing means "no filter". WHERE 1 = 1 lets each optional condition
    ''' start with AND. Example: IDBodega 3 with the other keys unset gives WHERE 1 = 1 AND IDBodega
    ''' = 3. For the same reason, a stored key value of 0 cannot be searched for.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim DBA As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim DSR As DataSet

        sSQL = "SELECT IDBodega, IDUbicacion, IDCompania, IDProducto"
        sSQL = sSQL & " FROM Fila"
        sSQL = sSQL & " WHERE 1 = 1"

        If IDBodega <> 0 Then
            sSQL = sSQL & " AND IDBodega = " & IDBodega.ToString
        End If
        If IDUbicacion <> 0 Then
            sSQL = sSQL & " AND IDUbicacion = " & IDUbicacion.ToString
        End If
        If IDCompania <> 0 Then
            sSQL = sSQL & " AND IDCompania = " & IDCompania.ToString
        End If

        ' In VB a String compared with Nothing treats Nothing as "", so an empty IDProducto also
        ' skips this filter.
        If IDProducto <> Nothing Then
            sSQL = sSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End If

        ' If either value is Nothing or empty, the default order is used. Otherwise _CadenaOrdena
        ' still validates both and may fall back to the default.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL = sSQL & " ORDER BY IDBodega, IDUbicacion, IDCompania, IDProducto"
        Else
            sSQL = sSQL & _CadenaOrdena()
        End If

        If _EsTransaccion = True Then
            DSR = DBA.SeleccionaDB(sSQL, "Fila", Comando)
        Else
            DSR = DBA.SeleccionaDB(sSQL, "Fila")
        End If

        _Err = DBA.Err
        _ErrorStr = DBA.ErrorStr

        Return DSR

    End Function

    ''' <summary>
    ''' Maps a TipoBusqueda value (0 or 1) to its column name. For any other number the result is
    ''' never assigned, so Nothing is returned.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                _ComboSeleccion = "IDBodega"
            Case TipoBusqueda.IDUbicacion
                _ComboSeleccion = "IDUbicacion"
        End Select

    End Function

    ''' <summary>
    ''' Comando and _EsTransaccion are left unchanged, so calls after Reinicia still pass the
    ''' earlier Comando.
    ''' </summary>
    Private Sub _Reinicia()

        IDBodega = 0
        IDUbicacion = 0
        IDCompania = 0
        IDProducto = Nothing
        _Err = False
        _ErrorStr = Nothing

    End Sub

    ''' <summary>
    ''' Only CuentaPorLlave produces SQL, a count over the full four-column key. For any other
    ''' option the function returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " FROM Fila"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " WHERE IDBodega = " & IDBodega.ToString
                _CreaCuentaCondicion = _CreaCuentaCondicion & " AND IDUbicacion = " & IDUbicacion.ToString
                _CreaCuentaCondicion = _CreaCuentaCondicion & " AND IDCompania = " & IDCompania.ToString
                _CreaCuentaCondicion = _CreaCuentaCondicion & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End Select

    End Function

    ''' <summary>
    ''' Returns how many rows match the full key, and 0 when no row comes back. _Err and _ErrorStr
    ''' are written only when the query fails, so after a successful count they keep their earlier
    ''' values.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        Dim DBA As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim DSR As DataSet
        Dim DRW As DataTable = Nothing
        Dim nRegistros As Integer = 0
        Dim sqlOuter As String

        sqlOuter = General_Module.CadenaOuter()

        sSQL = _CreaCuentaCondicion(OpcionCuenta, sqlOuter)

        If _EsTransaccion = True Then
            DSR = DBA.SeleccionaDB(sSQL, "Fila", Comando)
        Else
            DSR = DBA.SeleccionaDB(sSQL, "Fila")
        End If

        If Not DBA.err Then
            DRW = DSR.Tables(0)
            If DRW.Rows.Count > 0 Then
                ' IIf evaluates both branches. A NULL count picks Nothing, which becomes 0 when
                ' stored in the Integer.
                nRegistros = IIf(DRW.Rows(0).IsNull("nRegistros"), Nothing, DRW.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = DBA.Err
            _ErrorStr = DBA.ErrorStr
        End If

        If Not IsNothing(DSR) Then
            DSR.Dispose()
            DSR = Nothing
        End If
        If Not IsNothing(DRW) Then
            DRW.Dispose()
            DRW = Nothing
        End If

        ' The Integer count is widened to Double for the return type.
        Return nRegistros

    End Function

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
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
        _ComboBusqueda("Ubicacion", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    ''' <summary>
    ''' CuentaPorLlave is its only member, and it is the only option _CreaCuentaCondicion handles.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    ''' <summary>
    ''' Its members have the values 0 and 1, which is what callers pass as integers to
    ''' ComboSeleccion.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        IDUbicacion
    End Enum

    Public Function CuentaPorCondicion(OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
