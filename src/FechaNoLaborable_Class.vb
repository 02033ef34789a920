''' <summary>
''' Represents one non-working date, an integer key plus a date, and runs insert, update, delete,
''' select, search, count and max queries on the FechaNoLaborable table. Each query is built as SQL
''' text and handed to the object from TipoDB("strConnSQL"). Most database calls copy that object's
''' Err and ErrorStr into _Err and _ErrorStr, so callers check Err after each call instead of
''' catching exceptions. The public methods in the "firma" region only forward to the private
''' underscore versions. The key must be set before the key-based calls, and search and sort read
''' CampoBusca, ValorBusca, CampoOrdena and TipoOrdena, so those must be set before Selecciona or
''' SeleccionaBusca.
''' </summary>
Public Class FechaNoLaborable_Class
    Inherits EntidadGenerica_Class

#Region "Propiedades"

    ''' <summary>
    ''' The key is put as-is into the WHERE clause of the delete, update, key select and key count.
    ''' </summary>
    Private _IDFechaNoLaborable As Integer
    Public Property IDFechaNoLaborable() As Integer
        Get
            Return _IDFechaNoLaborable
        End Get
        Set(ByVal Value As Integer)
            _IDFechaNoLaborable = Value
        End Set
    End Property

    Private _FechaNoLaborable As Date
    Public Property FechaNoLaborable() As Date
        Get
            Return _FechaNoLaborable
        End Get
        Set(ByVal Value As Date)
            _FechaNoLaborable = Value
        End Set
    End Property

#End Region

    Private Sub _Agrega()
        Dim ObjetoDB = TipoDB("strConnSQL")
        Dim cSQL As String

        ' No key is generated here: the row gets whatever IDFechaNoLaborable holds, so it must be
        ' set before Agrega.
        cSQL = "INSERT INTO FechaNoLaborable(IDFechaNoLaborable,FechaNoLaborable)"
        cSQL = cSQL _
             & " VALUES " _
             & "(" _
             & Me.IDFechaNoLaborable.ToString & "," _
             & FormateaFecha(Me.FechaNoLaborable) _
             & ")"

        ObjetoDB.EjecutaDB(cSQL)
        ' A database failure is reported through Err and ErrorStr rather than raised, and the
        ' previous error state is overwritten.
        _Err = ObjetoDB.Err
        _ErrorStr = ObjetoDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Removes only the row whose key matches the current IDFechaNoLaborable.
    ''' </summary>
    Private Sub _Elimina()
        Dim ObjetoDB = TipoDB("strConnSQL")
        Dim cSQL As String

        cSQL = "DELETE FROM FechaNoLaborable"
        cSQL = cSQL & " WHERE IDFechaNoLaborable = " & Me.IDFechaNoLaborable.ToString

        ObjetoDB.EjecutaDB(cSQL)
        _Err = ObjetoDB.Err
        _ErrorStr = ObjetoDB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim ObjetoDB = TipoDB("strConnSQL")
        Dim cSQL As String

        ' Only the date is updated, because the key is what locates the row.
        cSQL = "UPDATE FechaNoLaborable "
        cSQL = cSQL & " SET FechaNoLaborable = " & FormateaFecha(Me.FechaNoLaborable)
        cSQL = cSQL & " WHERE IDFechaNoLaborable = " & Me.IDFechaNoLaborable.ToString

        ObjetoDB.EjecutaDB(cSQL)
        _Err = ObjetoDB.Err
        _ErrorStr = ObjetoDB.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim ObjetoDB = TipoDB("strConnSQL")
        Dim Registros As DataSet
        Dim cSQL As String

        cSQL = "SELECT IDFechaNoLaborable"
        If bAlias Then
            ' With the alias, the key column comes back as Identificador, and only then does
            ' _CadenaOrden accept "Identificador" as a sort column.
            cSQL = cSQL & " AS Identificador"
        End If
        cSQL = cSQL & " ,FechaNoLaborable"
        cSQL = cSQL & " FROM FechaNoLaborable"
        cSQL = cSQL & _CadenaOrden(bAlias)

        Registros = ObjetoDB.SeleccionaDB(cSQL, "FechaNoLaborable")
        _Err = ObjetoDB.Err
        _ErrorStr = ObjetoDB.ErrorStr

        Return Registros
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim ObjetoDB = TipoDB("strConnSQL")
        Dim Registros As DataSet
        Dim cSQL As String

        cSQL = "SELECT IDFechaNoLaborable, FechaNoLaborable FROM FechaNoLaborable"
        cSQL = cSQL & " WHERE IDFechaNoLaborable = " & Me.IDFechaNoLaborable.ToString

        Registros = ObjetoDB.SeleccionaDB(cSQL, "FechaNoLaborable")
        _Err = ObjetoDB.Err
        _ErrorStr = ObjetoDB.ErrorStr

        Return Registros
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim ObjetoDB = TipoDB("strConnSQL")
        Dim cSQL As String
        Dim Registros As DataSet

        cSQL = "SELECT IDFechaNoLaborable"
        If bAlias Then
            cSQL = cSQL & " AS Identificador"
        End If
        cSQL = cSQL & " ,FechaNoLaborable"
        cSQL = cSQL & " FROM FechaNoLaborable "
        ' A CampoBusca other than the two listed adds no WHERE, so every row is returned.
        Select Case CampoBusca
            Case "IDFechaNoLaborable"
                ' Val reads only the leading number, so "12abc" searches key 12 and "abc" searches
                ' key 0.
                cSQL = cSQL & " WHERE IDFechaNoLaborable = " & CLng(Val(ValorBusca)).ToString
            Case "FechaNoLaborable"
                ' CDate throws if ValorBusca cannot be read as a date.
                cSQL = cSQL & " WHERE FechaNoLaborable = " & FormateaFecha(CDate(ValorBusca))
        End Select
        cSQL = cSQL & _CadenaOrden(bAlias)

        Registros = ObjetoDB.SeleccionaDB(cSQL, "FechaNoLaborable")
        _Err = ObjetoDB.Err
        _ErrorStr = ObjetoDB.ErrorStr

        Return Registros
    End Function

    ''' <summary>
    ''' Sorting is limited to known columns and directions. For example, " fechanolaborable " with
    ''' "desc" gives " ORDER BY FechaNoLaborable DESC", while "Identificador" without the alias, or
    ''' an unknown direction, falls back to the key order.
    ''' </summary>
    Private Function _CadenaOrden(ByVal bAlias As Boolean) As String
        Dim cCampo As String = Nothing
        Dim cTipo As String = Nothing

        If Not (CampoOrdena = Nothing Or TipoOrdena = Nothing) Then
            Select Case CStr(CampoOrdena).Trim().ToUpperInvariant()
                Case "IDFECHANOLABORABLE"
                    cCampo = "IDFechaNoLaborable"
                Case "FECHANOLABORABLE"
                    cCampo = "FechaNoLaborable"
                Case "IDENTIFICADOR"
                    If bAlias Then
                        cCampo = "Identificador"
                    End If
            End Select
            Select Case CStr(TipoOrdena).Trim().ToUpperInvariant()
                Case "ASC"
                    cTipo = "ASC"
                Case "DESC"
                    cTipo = "DESC"
            End Select
        End If

        ' The column and the direction must both be recognized, or the default order is used.
        If cCampo Is Nothing Or cTipo Is Nothing Then
            Return " ORDER BY IDFechaNoLaborable"
        End If
        Return " ORDER BY " & cCampo & " " & cTipo
    End Function

    Private Sub _SeleccionaProceso()
        Dim Registros As DataSet
        Dim Tabla As DataTable

        ' The query uses the key already set on the instance, and the result overwrites both
        ' properties.
        Registros = _SeleccionaLlave()
        If _Err = False Then
            Tabla = Registros.Tables(0)
            If Tabla.Rows.Count > 0 Then
                IDFechaNoLaborable = CInt(Tabla.Rows(0)("IDFechaNoLaborable"))
                Me.FechaNoLaborable = CDate(Tabla.Rows(0)("FechaNoLaborable"))
            Else
                ' A missing row is reported as an error whose message includes the key, and the
                ' properties keep their previous values.
                _Err = True
                _ErrorStr = "Falta información en la entidad " & "FechaNoLaborable" _
                    & " para el IDFechaNoLaborable " _
                     & IDFechaNoLaborable.ToString
            End If
        End If

        ' The DataSet and DataTable are disposed and cleared whether or not the load succeeded.
        If Not Registros Is Nothing Then
            Registros.Dispose()
            Registros = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

    Private Function _Maximo() As Long
        Dim ObjetoDB = TipoDB("strConnSQL")
        Dim cSQL As String
        Dim nMax As Long

        cSQL = "SELECT Max(IDFechaNoLaborable) FROM FechaNoLaborable"
        ' Val converts whatever text CampoDB returns, taking 0 when it has no leading digits.
        nMax = CLng(Val(CStr(ObjetoDB.CampoDB(cSQL))))
        _Err = ObjetoDB.Err
        _ErrorStr = ObjetoDB.ErrorStr

        Return nMax
    End Function

    Private Function _ComboSeleccion( _
            ByVal Seleccion As Integer, _
            Optional ByVal bAlias As Boolean = False) As String

        ' Both enums use the same values, so either branch maps 0 to the key column and 1 to the
        ' date column. Any other value reaches the end and returns Nothing.
        If bAlias = False Then
            Select Case CType(Seleccion, TipoBusqueda)
                Case TipoBusqueda.IDFechaNoLaborable
                    Return "IDFechaNoLaborable"
                Case TipoBusqueda.FechaNoLaborable
                    Return "FechaNoLaborable"
            End Select
        Else
            Select Case CType(Seleccion, TipoBusquedaAlias)
                Case TipoBusquedaAlias.IDFechaNoLaborable
                    Return "IDFechaNoLaborable"
                Case TipoBusquedaAlias.FechaNoLaborable
                    Return "FechaNoLaborable"
            End Select
        End If
    End Function

    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim ObjetoDB = TipoDB("strConnSQL")
        Dim Registros As DataSet
        Dim cSQL As String
        Dim Tabla As DataTable
        Dim Fila As DataRow

        cSQL = "SELECT IDFechaNoLaborable, FechaNoLaborable FROM FechaNoLaborable"
        cSQL = cSQL & " ORDER BY IDFechaNoLaborable"

        Registros = ObjetoDB.SeleccionaDB(cSQL, "FechaNoLaborable")
        _Err = ObjetoDB.Err
        _ErrorStr = ObjetoDB.ErrorStr
        If _Err = False Then
            Tabla = Registros.Tables(0)
            ' The list is cleared only after a successful query; on failure it keeps its old
            ' items.
            ComboBox.Items.Clear()
            If Tabla.Rows.Count > 0 Then
                For Each Fila In Tabla.Rows
                    ComboBox.Items.Add(Fila("FechaNoLaborable"))
                    ' The item's text is the date and its value is the key as text, so a selected
                    ' item gives back the ID.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(Fila("IDFechaNoLaborable"))
                Next
            End If
        End If

        If Not Registros Is Nothing Then
            Registros.Dispose()
            Registros = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Chooses whether CuentaPorCondicion counts rows matching the current key or the current date.
    ''' </summary>
    Public Enum OpcionCuenta As Integer
        CuentaPorLlave = 0
        CuentaPorFecha = 1
    End Enum

    Private Enum TipoBusqueda As Integer
        IDFechaNoLaborable = 0
        FechaNoLaborable = 1
    End Enum

    Private Enum TipoBusquedaAlias As Integer
        IDFechaNoLaborable = 0
        FechaNoLaborable = 1
    End Enum

    Private Function _CreaCadenaCuentaPorLlave() As String
        Return "SELECT Count(*) AS nRegistros" _
                & " FROM FechaNoLaborable" _
                & " WHERE IDFechaNoLaborable = " & Me.IDFechaNoLaborable.ToString
    End Function

    Private Function _CreaCadenaCuentaPorFecha() As String
        Return "SELECT Count(*) AS nRegistros" _
                    & " FROM FechaNoLaborable" _
                    & " WHERE FechaNoLaborable = " & FormateaFecha(Me.FechaNoLaborable)
    End Function

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        ' An OpcionCuenta outside the two listed returns Nothing.
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                Return _CreaCadenaCuentaPorLlave()
            Case OpcionCuenta.CuentaPorFecha
                Return _CreaCadenaCuentaPorFecha()
        End Select
    End Function

    ''' <summary>
    ''' Returns how many rows match the chosen condition; a result above 0 means the key or date is
    ''' already stored.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cSQL As String
        Dim cadOuter As String
        Dim ObjetoDB As Object
        Dim Registro As DataSet
        Dim Tabla As DataTable
        Dim nRegistros As Integer = 0

        ObjetoDB = TipoDB("strConnSQL")

        cadOuter = CadenaOuter()
        ' cSQL starts as Nothing, and & treats Nothing as empty, so cSQL becomes just the count
        ' query.
        cSQL = cSQL & _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        Registro = ObjetoDB.SeleccionaDB(cSQL, "FechaNoLaborable")
        ' The error state is copied only on failure, so after a success _Err keeps its earlier
        ' value.
        If Not ObjetoDB.err Then
            Tabla = Registro.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' A null count becomes Nothing, which stores 0 in the Integer.
                nRegistros = IIf(Tabla.Rows(0).IsNull("nRegistros"), Nothing, Tabla.Rows(0)("nRegistros"))
            End If
        Else
            _Err = ObjetoDB.Err
            _ErrorStr = ObjetoDB.ErrorStr
        End If

        If Not Registro Is Nothing Then
            Registro.Dispose()
            Registro = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

        Return nRegistros
    End Function

#Region "firma"

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' Passes the two searchable column names as one comma-separated string.
        _ComboBusqueda("IDFechaNoLaborable, FechaNoLaborable", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ' Always uses the non-alias mapping.
        Return _ComboSeleccion(Seleccion, False)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    ''' <summary>
    ''' Loads a temporary instance by key and returns its date as text, or Nothing if the load set
    ''' Err. CInt throws if the Long does not fit in an Integer, and CStr formats the date by the
    ''' current culture.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As Long) As String

        Dim objFecha As New FechaNoLaborable_Class

        objFecha.IDFechaNoLaborable = CInt(_ID)
        objFecha.SeleccionaProceso()
        If objFecha.Err = False Then
            Return CStr(objFecha.FechaNoLaborable)
        Else
            Return Nothing
        End If

    End Function

#End Region

End Class
