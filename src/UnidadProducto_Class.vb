' Maps one UnidadProducto row (a numeric id, an input and an output unit-of-measure id, and two
' warehouse factors) onto properties, and builds the SQL to insert, update, delete, list, search,
' count and load such rows. Every statement goes through the helper returned by
' TipoDB("strConnSQL"), and each operation copies the helper's Err and ErrorStr into _Err and
' _ErrorStr, so callers check those after each call. Callers set the properties before calling
' Agrega, Modifica, Elimina, SeleccionaLlave or SeleccionaProceso. Setting Comando routes writes,
' selects and the combo load through that command; setting Conexion affects only the three select
' methods. The public methods only forward to the private underscore methods.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls

Public Class UnidadProducto_Class
Inherits EntidadGenerica_Class


    ''' <summary>
    ''' The values follow the same order as the indexes in _ComboSeleccion and the names accepted by
    ''' _SeleccionaBusca.
    ''' </summary>
    Private Enum TipoBusqueda
        IDUnidadProducto = 0
        IDUnidadMedidaIngreso = 1
        UnidadMedidaIngreso = 2
        IDUnidadMedidaSalida = 3
        UnidadMedidaSalida = 4
        FactorIngresoAlmacen = 5
        FactorSalidaAlmacen = 6
    End Enum

    Private _Comando As Object
    ''' <summary>
    ''' Becomes True the first time Comando is assigned, and nothing in this class sets it back, not
    ''' even _Reinicia.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Public Property Comando() As Object
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
        Get
            Comando = _Comando
        End Get
    End Property

    Private _Conexion As Object
    ''' <summary>
    ''' Only the three select methods read this flag, and they check _EsTransaccion first, so a
    ''' Comando takes precedence over a Conexion.
    ''' </summary>
    Private _ConConexion As Boolean = False
    Public Property Conexion() As Object
        Set(ByVal Value As Object)
            _Conexion = Value
            _ConConexion = True
        End Set
        Get
            Conexion = _Conexion
        End Get
    End Property

    Private _IDUnidadProducto As Integer
    Private _IDUnidadMedidaIngreso As String
    Private _IDUnidadMedidaSalida As String
    Private _FactorIngresoAlmacen As Double
    Private _FactorSalidaAlmacen As Double

    Public Property IDUnidadProducto() As Integer
        Get
            IDUnidadProducto = _IDUnidadProducto
        End Get
        Set(ByVal Value As Integer)
            _IDUnidadProducto = Value
        End Set
    End Property
    Public Property IDUnidadMedidaIngreso() As String 
        Get
            IDUnidadMedidaIngreso = _IDUnidadMedidaIngreso
        End Get
        Set(ByVal Value As String )
            _IDUnidadMedidaIngreso = Value
        End Set
    End Property
    Public Property IDUnidadMedidaSalida() As String 
        Get
            IDUnidadMedidaSalida = _IDUnidadMedidaSalida
        End Get
        Set(ByVal Value As String )
            _IDUnidadMedidaSalida = Value
        End Set
    End Property
    ''' <summary>
    ''' Both the getter and the setter round to nDECIMALES places, so the stored value and the text
    ''' written into SQL never carry more places. For example, with nDECIMALES = 4, assigning
    ''' 0.333333 stores 0.3333.
    ''' </summary>
    Public Property FactorIngresoAlmacen() As Double
        Get
            FactorIngresoAlmacen = Math.Round(_FactorIngresoAlmacen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _FactorIngresoAlmacen = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property FactorSalidaAlmacen() As Double
        Get
            FactorSalidaAlmacen = Math.Round(_FactorSalidaAlmacen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _FactorSalidaAlmacen = Math.Round(Value, nDECIMALES)
        End Set
    End Property


    ''' <summary>
    ''' Inserts the row using IDUnidadProducto exactly as set; the statement does not generate a
    ''' key. Quotes in the unit ids are doubled, so kg'x is written as 'kg''x'.
    ''' </summary>
    Private Sub _Agrega()
        Dim oConn As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO UnidadProducto(IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida,"
        strSQL = strSQL & " FactorIngresoAlmacen, FactorSalidaAlmacen)"

        strSQL = strSQL & " VALUES (" & CStr(Me.IDUnidadProducto)
        strSQL = strSQL & ",'" & Replace(Me.IDUnidadMedidaIngreso, "'", "''")
        strSQL = strSQL & "','" & Replace(Me.IDUnidadMedidaSalida, "'", "''")
        ' Invariant formatting keeps "." as the decimal separator written into the SQL,
        ' whatever the current culture.
        strSQL = strSQL & "'," & Me.FactorIngresoAlmacen.ToString(System.Globalization.CultureInfo.InvariantCulture)
        strSQL = strSQL & "," & Me.FactorSalidaAlmacen.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

        ' Passing Comando makes the statement run on the caller's command, so it joins whatever
        ' transaction that command carries.
        If _EsTransaccion Then
            oConn.EjecutaDB(strSQL, Comando)
        Else
            oConn.EjecutaDB(strSQL)
        End If

        ' The helper's error state is copied even on success, which clears any error left by an
        ' earlier call.
        _Err = oConn.Err
        _ErrorStr = oConn.ErrorStr

    End Sub


    ''' <summary>
    ''' Deletes by key only; the other properties do not matter here.
    ''' </summary>
    Private Sub _Elimina()
        Dim oConn As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM UnidadProducto"
        strSQL = strSQL & " WHERE IDUnidadProducto = " & CStr(Me.IDUnidadProducto)

        If _EsTransaccion Then
            oConn.EjecutaDB(strSQL, Comando)
        Else
            oConn.EjecutaDB(strSQL)
        End If

        _Err = oConn.Err
        _ErrorStr = oConn.ErrorStr
    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row whose key is IDUnidadProducto. Properties left
    ''' unset are written as empty text or 0, so a caller should load the row (SeleccionaProceso) or
    ''' set all four values first.
    ''' </summary>
    Private Sub _Modifica()
        Dim oConn As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE UnidadProducto"
        strSQL = strSQL & " SET IDUnidadMedidaIngreso = '" & Replace(Me.IDUnidadMedidaIngreso, "'", "''") & "',"
        strSQL = strSQL & " IDUnidadMedidaSalida = '" & Replace(Me.IDUnidadMedidaSalida, "'", "''") & "',"
        strSQL = strSQL & " FactorIngresoAlmacen = " & Me.FactorIngresoAlmacen.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & " FactorSalidaAlmacen = " & Me.FactorSalidaAlmacen.ToString(System.Globalization.CultureInfo.InvariantCulture)
        strSQL = strSQL & " WHERE IDUnidadProducto = " & CStr(Me.IDUnidadProducto)

        If _EsTransaccion Then
            oConn.EjecutaDB(strSQL, Comando)
        Else
            oConn.EjecutaDB(strSQL)
        End If

        _Err = oConn.Err
        _ErrorStr = oConn.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists every row and joins UnidadMedida twice: UM1 supplies the name of the input unit and
    ''' UM2 the name of the output unit. Because both joins are INNER, a row whose unit id has no
    ''' match in UnidadMedida is left out.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim oConn As Object = TipoDB("strConnSQL")
        Dim dsResult As DataSet
        Dim strSQL As String

        strSQL = "SELECT UnidadProducto.IDUnidadProducto, UnidadProducto.IDUnidadMedidaIngreso, UM1.Nombre AS UnidadMedidaIngreso, "
        strSQL = strSQL & " UnidadProducto.IDUnidadMedidaSalida, UM2.Nombre AS UnidadMedidaSalida, UnidadProducto.FactorIngresoAlmacen, "
        strSQL = strSQL & " UnidadProducto.FactorSalidaAlmacen"
        strSQL = strSQL & " FROM UnidadProducto INNER JOIN"
        strSQL = strSQL & " UnidadMedida AS UM1 ON UnidadProducto.IDUnidadMedidaIngreso = UM1.IDUnidadMedida INNER JOIN"
        strSQL = strSQL & " UnidadMedida AS UM2 ON UnidadProducto.IDUnidadMedidaSalida = UM2.IDUnidadMedida"
        strSQL = strSQL & _OrdenSQL()

        ' Precedence: the transaction command first, then an explicit connection, then the
        ' helper's own connection.
        If _EsTransaccion Then
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto", Comando)
        ElseIf _ConConexion Then
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto", Conexion)
        Else
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto")
        End If

        _Err = oConn.Err
        _ErrorStr = oConn.ErrorStr

        _Selecciona = dsResult
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from CampoOrdena and TipoOrdena. Each dot-separated part is
    ''' trimmed, stripped of surrounding brackets, has any inner ] doubled, and is re-bracketed. For
    ''' example, "UM1.Nombre" with "desc" gives " ORDER BY [UM1].[Nombre] DESC". Any direction other
    ''' than ASC or DESC is dropped, which leaves the database's default ascending order.
    ''' </summary>
    Private Function _OrdenSQL() As String
        Dim aPartes() As String = CStr(CampoOrdena).Split("."c)
        For i As Integer = 0 To aPartes.Length - 1
            aPartes(i) = "[" & aPartes(i).Trim().TrimStart("["c).TrimEnd("]"c).Replace("]", "]]") & "]"
        Next
        Dim strTipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then strTipo = ""
        Return " ORDER BY " & String.Join(".", aPartes) & " " & strTipo
    End Function

    ''' <summary>
    ''' Same projection and joins as _Selecciona, but filtered to the single key in IDUnidadProducto
    ''' and without ordering. It returns zero rows if the key is absent or its unit ids do not join.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim oConn As Object = TipoDB("strConnSQL")
        Dim dsResult As DataSet
        Dim strSQL As String

        strSQL = "SELECT UnidadProducto.IDUnidadProducto, UnidadProducto.IDUnidadMedidaIngreso, UM1.Nombre AS UnidadMedidaIngreso, "
        strSQL = strSQL & " UnidadProducto.IDUnidadMedidaSalida, UM2.Nombre AS UnidadMedidaSalida, UnidadProducto.FactorIngresoAlmacen, "
        strSQL = strSQL & " UnidadProducto.FactorSalidaAlmacen"
        strSQL = strSQL & " FROM UnidadProducto INNER JOIN"
        strSQL = strSQL & " UnidadMedida AS UM1 ON UnidadProducto.IDUnidadMedidaIngreso = UM1.IDUnidadMedida INNER JOIN"
        strSQL = strSQL & " UnidadMedida AS UM2 ON UnidadProducto.IDUnidadMedidaSalida = UM2.IDUnidadMedida"
        strSQL = strSQL & " WHERE IDUnidadProducto = " & CStr(Me.IDUnidadProducto)

        If _EsTransaccion Then
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto", Comando)
        ElseIf _ConConexion Then
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto", Conexion)
        Else
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto")
        End If

        _Err = oConn.Err
        _ErrorStr = oConn.ErrorStr

        _SeleccionaLlave = dsResult
    End Function

    ''' <summary>
    ''' "WHERE 1 = 1" lets each search case append its condition with a plain " AND". A CampoBusca
    ''' that matches no case adds no filter, so every row is returned, still sorted by _OrdenSQL.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim oConn As Object = TipoDB("strConnSQL")
        Dim dsResult As DataSet
        Dim strSQL As String

        strSQL = "SELECT UnidadProducto.IDUnidadProducto, UnidadProducto.IDUnidadMedidaIngreso, UM1.Nombre AS UnidadMedidaIngreso, "
        strSQL = strSQL & " UnidadProducto.IDUnidadMedidaSalida, UM2.Nombre AS UnidadMedidaSalida, UnidadProducto.FactorIngresoAlmacen, "
        strSQL = strSQL & " UnidadProducto.FactorSalidaAlmacen"
        strSQL = strSQL & " FROM UnidadProducto INNER JOIN"
        strSQL = strSQL & " UnidadMedida AS UM1 ON UnidadProducto.IDUnidadMedidaIngreso = UM1.IDUnidadMedida INNER JOIN"
        strSQL = strSQL & " UnidadMedida AS UM2 ON UnidadProducto.IDUnidadMedidaSalida = UM2.IDUnidadMedida"
        strSQL = strSQL & " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDUnidadProducto"
                ' Val reads only the leading number of ValorBusca and returns 0 if there is none;
                ' for example, "12abc" searches for 12. Invariant formatting keeps "." as the
                ' decimal separator.
                strSQL = strSQL & " AND IDUnidadProducto = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "IDUnidadMedidaIngreso"
                ' Text fields use a prefix match: "Kil" finds any value starting with "Kil".
                ' Quotes are doubled the same way as in the write statements.
                strSQL = strSQL & " AND IDUnidadMedidaIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "UnidadMedidaIngreso"
                strSQL = strSQL & " AND UM1.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDUnidadMedidaSalida"
                strSQL = strSQL & " AND IDUnidadMedidaSalida  LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "UnidadMedidaSalida"
                strSQL = strSQL & " AND UM2.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "FactorIngresoAlmacen"
                strSQL = strSQL & " AND FactorIngresoAlmacen = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "FactorSalidaAlmacen"
                strSQL = strSQL & " AND FactorSalidaAlmacen = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End Select

        strSQL = strSQL & _OrdenSQL()

        If _EsTransaccion Then
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto", Comando)
        ElseIf _ConConexion Then
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto", Conexion)
        Else
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto")
        End If

        _Err = oConn.Err
        _ErrorStr = oConn.ErrorStr

        _SeleccionaBusca = dsResult
    End Function

    ''' <summary>
    ''' Loads the row for IDUnidadProducto into the properties. The factor setters round again on
    ''' assignment. If the query fails, the properties stay as they were; if it returns no rows,
    ''' _Err is set with a message naming the id.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsResult As DataSet
        Dim dtResult As DataTable        

        dsResult =Me._SeleccionaLlave()
        If Not _Err Then
            dtResult = dsResult.Tables(0)
            If dtResult.Rows.Count > 0 Then
                Me.IDUnidadProducto = dtResult.Rows(0)("IDUnidadProducto")
                Me.IDUnidadMedidaIngreso = dtResult.Rows(0)("IDUnidadMedidaIngreso")
                Me.IDUnidadMedidaSalida = dtResult.Rows(0)("IDUnidadMedidaSalida")
                Me.FactorIngresoAlmacen = dtResult.Rows(0)("FactorIngresoAlmacen")
                Me.FactorSalidaAlmacen = dtResult.Rows(0)("FactorSalidaAlmacen")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad UnidadProducto para el Id " & Me.IDUnidadProducto.ToString
            End If
        End If
        
        ' The DataTable belongs to the DataSet, so both are released here after the values have
        ' been copied out.
        If Not dsResult Is Nothing Then
            dsResult.Dispose
            dsResult = Nothing    
        End If
        If Not dtResult Is Nothing Then
            dtResult.Dispose
            dtResult = Nothing    
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest IDUnidadProducto, using Val on the helper's scalar result. It passes
    ''' neither Comando nor Conexion, so it does not run on the caller's transaction command.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim oConn As Object = TipoDB("strConnSQL")
        Dim nResult As Long
        Dim strSQL As String

        strSQL = "SELECT Max(IDUnidadProducto) FROM UnidadProducto"
        nResult = Val(CStr(oConn.CampoDB(strSQL)))

        _Err = oConn.Err
        _ErrorStr = oConn.ErrorStr

        _Maximo = nResult
    End Function

    ''' <summary>
    ''' Turns a search-combo index into the field name that _SeleccionaBusca expects in CampoBusca.
    ''' An index outside 0 to 6 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim aOpciones As String
        Select Case Seleccion
            Case 0 : aOpciones = "IDUnidadProducto"
            Case 1 : aOpciones = "IDUnidadMedidaIngreso"
            Case 2 : aOpciones = "UnidadMedidaIngreso"
            Case 3 : aOpciones = "IDUnidadMedidaSalida"
            Case 4 : aOpciones = "UnidadMedidaSalida"
            Case 5 : aOpciones = "FactorIngresoAlmacen"
            Case 6 : aOpciones = "FactorSalidaAlmacen"
        End Select
        _ComboSeleccion = aOpciones
    End Function

    ''' <summary>
    ''' Fills a DropDownList ordered by key. Conexion is not consulted here, only Comando.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim oConn As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsResult As DataSet
        Dim dtResult As DataTable
        Dim drItem As DataRow

        strSQL = "SELECT IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, "
        strSQL = strSQL & " FactorIngresoAlmacen, FactorSalidaAlmacen"
        strSQL = strSQL & " FROM UnidadProducto"
        strSQL = strSQL & " ORDER BY IDUnidadProducto"

        If _EsTransaccion Then
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto", Comando)
        Else
            dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto")
        End If

        _Err = oConn.Err
        _ErrorStr = oConn.ErrorStr

        If Not _Err Then
            dtResult = dsResult.Tables(0)

            ' The list is cleared only after a successful query, so on error the existing items
            ' stay in place.
            ComboBox.Items.Clear()

            If dtResult.Rows.Count > 0 Then
                For Each drItem In dtResult.Rows
                    ' The shown text is the input unit id, not its name. The next line then sets
                    ' the key as the value of the item just added.
                    ComboBox.Items.Add(drItem("IDUnidadMedidaIngreso"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(drItem("IDUnidadProducto"))
                Next
            End If
        End If

        If Not dsResult Is Nothing Then
            dsResult.Dispose
            dsResult = Nothing    
        End If
        If Not dtResult Is Nothing Then
            dtResult.Dispose
            dtResult = Nothing    
        End If
    End Sub

    ''' <summary>
    ''' Assigning Nothing sets the numeric properties to 0 and the strings to Nothing. Comando,
    ''' Conexion and their flags are left untouched, so a reset object still uses the same
    ''' transaction.
    ''' </summary>
    Private Sub _Reinicia()
        IDUnidadProducto = Nothing
        IDUnidadMedidaIngreso = Nothing
        IDUnidadMedidaSalida = Nothing
        FactorIngresoAlmacen = Nothing
        FactorSalidaAlmacen = Nothing
        _Err = Nothing
        _ErrorStr = Nothing
    End Sub


    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    ''' <summary>
    ''' Builds the count query for the chosen option. An option with no case returns Nothing as the
    ''' SQL.
    ''' </summary>
    Private Function _CreaCuentaCondicion(OpcionCuenta As OpcionCuenta) As String
        Dim strSQL As String

        Select Case OpcionCuenta
            Case UnidadProducto_Class.OpcionCuenta.CuentaPorLlave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM UnidadProducto"
                strSQL = strSQL & " WHERE IDUnidadProducto = " & Me.IDUnidadProducto.ToString
            Case Else
        End Select
        _CreaCuentaCondicion = strSQL
    End Function

    ''' <summary>
    ''' Runs the count query on the helper's own connection, ignoring Comando and Conexion. It
    ''' returns 0 when the query fails or yields no row, and the Integer count is returned as a
    ''' Double.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim oConn As Object
        Dim nResult As Integer = 0
        Dim strSQL As String
        Dim dsResult As DataSet
        Dim dtResult As DataTable

        oConn = TipoDB("strConnSQL")
        strSQL = _CreaCuentaCondicion(OpcionCuenta)
        dsResult = oConn.SeleccionaDB(strSQL, "UnidadProducto")

        ' _Err and _ErrorStr always take the outcome of this count.
        _Err = oConn.Err
        _ErrorStr = oConn.ErrorStr
        If Not oConn.err Then
            dtResult = dsResult.Tables(0)
            If dtResult.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which converts to 0 for the Integer. IIf evaluates
                ' both branches, which is harmless here because reading a NULL field returns
                ' DBNull without error.
                nResult = IIf(dtResult.Rows(0).IsNull("nRegistros"), Nothing, dtResult.Rows(0)("nRegistros"))
            End If
        End If

        If Not dsResult Is Nothing Then
            dsResult.Dispose
            dsResult = Nothing    
        End If
        If Not dtResult Is Nothing Then
            dtResult.Dispose
            dtResult = Nothing    
        End If

        _CuentaPorCondicion = nResult
    End Function



    ''' <summary>
    ''' The public members below only forward to the private implementations above, so any behaviour
    ''' change belongs in the underscore methods.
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
            Selecciona = _Selecciona()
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
    Public Function Maximo() As Long 
            Maximo = _Maximo()
    End Function
    Public Sub ComboBusqueda(ByRef ddlBusqueda as Object ) 
            ' The field names are listed in the same order as the indexes of ComboSeleccion, so a
            ' selected index maps back to the same name for CampoBusca.
            _ComboBusqueda( "IDUnidadProducto, IDUnidadMedidaIngreso, UnidadMedidaIngreso, " _
                            & "IDUnidadMedidaSalida, UnidadMedidaSalida, FactorIngresoAlmacen, " _
                            & "FactorSalidaAlmacen", _
                            ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
            ComboSeleccion = _ComboSeleccion (Seleccion)
    End Function
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
            _CargaComboDB (ComboBox)
    End Sub
    Public Sub Reinicia()
            _Reinicia()
    End Sub

    ''' <summary>
    ''' The result is the number of rows matching the chosen condition. With CuentaPorLlave it is 0
    ''' or more for the current IDUnidadProducto, and any value above 0 means the key already
    ''' exists.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
            CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
