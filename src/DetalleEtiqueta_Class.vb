' Reads and writes rows of the DetalleEtiqueta table, each identified by the pair IDEtiqueta and
' IDDetalleEtiqueta, by building SQL text from the class's own properties. Callers set the
' properties and then call a public method, which hands off to a private one. Each private method
' gets a database object from TipoDB("strConnSQL"), runs its statement and copies that object's
' Err and ErrorStr into the shared _Err and _ErrorStr, which the caller checks afterwards. Once
' Comando is set, the insert, update, delete and select methods run their statements through that
' command, so several operations can share one transaction. Sort order comes from CampoOrdena and
' TipoOrdena only after _OrdenValido accepts them.
Option Explicit On

Imports System
Imports System.Data
Imports System.Math
Imports System.Web
Imports LORSANIX.General_Module

#Region " DetalleEtiqueta_Class "

Public Class DetalleEtiqueta_Class
    Inherits EntidadGenerica_Class

    '--- Tipos ---
    Private Enum TipoBusqueda
        ''' <summary>
        ''' Members have implicit values 0 to 5, and _ComboSeleccion maps these numbers back to
        ''' member names.
        ''' </summary>
        IDEtiqueta
        IDDetalleEtiqueta
        Campo
        SaltoLinea
        Valor
        Detalle
    End Enum

    Private Enum TipoEtiqueta
        ''' <summary>
        ''' Explicit numbers, with 10 and 11 left unassigned.
        ''' </summary>
        Inventario = 1
        Ingreso = 2
        Empaque = 3
        CargaCamion = 4
        Ubicacion = 5
        Producto = 6
        Contenedor = 7
        Conjunto = 8
        Salida = 9
        EmpaqueDetalle = 12
        SurtidoDetalle = 13
    End Enum

    '--- Variables Propiedades ---
    Private _Comando As Object '--- Comando cuando es transacción
    ''' <summary>
    ''' Becomes True only through the Comando setter, and nothing in this class sets it back to
    ''' False.
    ''' </summary>
    Private _EsTransaccion As Boolean = False '--- Indica si es transacción
    Private _IDEtiqueta As Integer '--- Clave de Etiqueta (Llave Primaria)
    Private _IDDetalleEtiqueta As Integer '--- Clave de DetalleEtiqueta (Llave Primaria)
    Private _Campo As String '--- Campo
    Private _TamanoCampo As Integer '--- TamanoCampo
    Private _SaltoLinea As String '--- SaltoLinea
    Private _Valor As String '--- Valor
    Private _Detalle As String '--- Detalle
    Private _DetalleNum As Integer '--- DetalleNum

    '--- Propiedades ---
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Assigning any command, even Nothing, switches every later insert, update, delete and
            ' select on this instance to the transactional overload.
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDEtiqueta = Value
        End Set
    End Property
    Public Property IDDetalleEtiqueta() As Integer
        Get
            Return _IDDetalleEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleEtiqueta = Value
        End Set
    End Property
    Public Property Campo() As String
        Get
            Return _Campo
        End Get
        Set(ByVal Value As String)
            _Campo = Value
        End Set
    End Property
    Public Property TamanoCampo() As Integer
        Get
            Return _TamanoCampo
        End Get
        Set(ByVal Value As Integer)
            _TamanoCampo = Value
        End Set
    End Property
    Public Property SaltoLinea() As String
        Get
            Return _SaltoLinea
        End Get
        Set(ByVal Value As String)
            _SaltoLinea = Value
        End Set
    End Property
    Public Property Valor() As String
        Get
            Return _Valor
        End Get
        Set(ByVal Value As String)
            _Valor = Value
        End Set
    End Property
    Public Property Detalle() As String
        Get
            Return _Detalle
        End Get
        Set(ByVal Value As String)
            _Detalle = Value
        End Set
    End Property
    Public Property DetalleNum() As Integer
        Get
            Return _DetalleNum
        End Get
        Set(ByVal Value As Integer)
            _DetalleNum = Value
        End Set
    End Property

    '--- Metodos privados ---
    Private Sub _Agrega()

        '--- Declaracion de objeto
        Dim oDB As Object = TipoDB("strConnSQL")
        ' Campo, Valor and Detalle are written as NULL when they are Nothing or empty, because
        ' VB's = treats "" as equal to Nothing. DetalleNum 0 is also written as NULL. Single
        ' quotes are doubled, so a'b becomes 'a''b'. SaltoLinea is always written as quoted text
        ' and never as NULL.
        Dim strSQL As String

        '--- Agrega entidad a la tabla
        strSQL = "INSERT INTO DetalleEtiqueta (" & _
                 "IDEtiqueta" & _
                 ",IDDetalleEtiqueta" & _
                 ",Campo" & _
                 ",SaltoLinea" & _
                 ",Valor" & _
                 ",Detalle" & _
                 ",DetalleNum" & _
                 ") VALUES (" & _
                 IDEtiqueta.ToString & "," & _
                 IDDetalleEtiqueta.ToString & "," & _
                 IIf(Campo = Nothing, "NULL", "'" & Replace(Campo, "'", "''") & "'") + ",'" & _
                 Replace(SaltoLinea, "'", "''") & "'," & _
                 IIf(Valor = Nothing, "NULL", "'" & Replace(Valor, "'", "''") & "'") + "," & _
                 IIf(Detalle = Nothing, "NULL", "'" & Replace(Detalle, "'", "''") & "'") + "," & _
                 IIf(DetalleNum = 0, "NULL", "'" & DetalleNum.ToString & "'") & ")"

        If _EsTransaccion Then
            oDB.EjecutaDB(strSQL, Comando)
        Else
            oDB.EjecutaDB(strSQL)
        End If

        ' Each call overwrites _Err and _ErrorStr with this statement's outcome, so the caller
        ' must check them before running the next operation.
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub

    Private Sub _Elimina()

        '--- Declaracion de objeto
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        '--- Elimina entidad de la tabla
        strSQL = "DELETE FROM DetalleEtiqueta" & _
                 " WHERE IDEtiqueta = " & IDEtiqueta.ToString & _
                 " AND IDDetalleEtiqueta = " & IDDetalleEtiqueta.ToString

        If _EsTransaccion Then
            oDB.EjecutaDB(strSQL, Comando)
        Else
            oDB.EjecutaDB(strSQL)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub

    Private Sub _Modifica()

        '--- Declaracion de objeto
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        '--- Actualiza entidad a la tabla
        strSQL = "UPDATE DetalleEtiqueta SET "
        ' Uses the same NULL and quoting rules as _Agrega, so an empty string clears the column.
        ' Key columns are not updated and only select the row.
        strSQL += " Campo = " + IIf(Campo = Nothing, "NULL", "'" & Replace(Campo, "'", "''") & "'") + ","
        strSQL += " SaltoLinea = '" & Replace(SaltoLinea, "'", "''") & "',"
        strSQL += " Valor = " + IIf(Valor = Nothing, "NULL", "'" & Replace(Valor, "'", "''") & "'") + ","
        strSQL += " Detalle = " + IIf(Detalle = Nothing, "NULL", "'" & Replace(Detalle, "'", "''") & "'") + ","
        strSQL += " DetalleNum = " & IIf(DetalleNum = 0, "NULL", DetalleNum.ToString)
        strSQL += " WHERE IDEtiqueta = " & IDEtiqueta.ToString & _
                  " AND IDDetalleEtiqueta = " & IDDetalleEtiqueta.ToString

        If _EsTransaccion Then
            oDB.EjecutaDB(strSQL, Comando)
        Else
            oDB.EjecutaDB(strSQL)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet

        '--- Declaracion de objetos
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        '--- Selecciona secuencia de la tabla
        strSQL = "SELECT IDEtiqueta,IDDetalleEtiqueta,Campo,SaltoLinea,Valor,Detalle,DetalleNum"
        strSQL += " FROM DetalleEtiqueta"
        strSQL += " WHERE IDEtiqueta = " & IDEtiqueta.ToString
        ' Uses the caller's sort only when it is validated, and otherwise falls back to the key
        ' order.
        If Not _OrdenValido() Then
            strSQL += " ORDER BY IDEtiqueta,IDDetalleEtiqueta"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _Selecciona = CType(oDB.SeleccionaDB(strSQL, "DetalleEtiqueta", Comando), DataSet)
        Else
            _Selecciona = CType(oDB.SeleccionaDB(strSQL, "DetalleEtiqueta"), DataSet)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    Private Function _SeleccionaLlave() As DataSet

        '--- Declaracion de objetos
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        '--- Selecciona la entidad
        strSQL = "SELECT IDEtiqueta,IDDetalleEtiqueta,Campo,SaltoLinea,Valor,Detalle,DetalleNum"
        strSQL += " FROM DetalleEtiqueta"
        strSQL += " WHERE IDEtiqueta = " & IDEtiqueta.ToString
        strSQL += " AND IDDetalleEtiqueta = " & IDDetalleEtiqueta.ToString

        If _EsTransaccion Then
            _SeleccionaLlave = CType(oDB.SeleccionaDB(strSQL, "DetalleEtiqueta", Comando), DataSet)
        Else
            _SeleccionaLlave = CType(oDB.SeleccionaDB(strSQL, "DetalleEtiqueta"), DataSet)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    Private Function _SeleccionaBusca() As DataSet

        '--- Declaracion de objetos
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        '--- Selecciona secuencia de la tabla
        strSQL = "SELECT IDEtiqueta,IDDetalleEtiqueta,Campo,SaltoLinea,Valor,Detalle,DetalleNum"
        strSQL += " FROM DetalleEtiqueta"
        ' The current IDEtiqueta is always a filter, and the CampoBusca condition below only
        ' narrows the rows within that label.
        strSQL += " WHERE IDEtiqueta = " & IDEtiqueta.ToString

        Select Case CampoBusca
            Case "IDEtiqueta"
                ' Val keeps only the leading number, so "12abc" searches 12 and "abc" searches 0.
                ' The invariant culture keeps a decimal point instead of a comma in the SQL.
                strSQL += " AND IDEtiqueta = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "IDDetalleEtiqueta"
                strSQL += " AND IDDetalleEtiqueta = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Campo"
                ' The text columns use a prefix match: ValorBusca "PR" matches "PRECIO" but not
                ' "XPR".
                strSQL += " AND Campo LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "SaltoLinea"
                strSQL += " AND SaltoLinea LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Valor"
                ' Any other CampoBusca value, including Detalle, adds no extra condition and
                ' returns the whole label.
                strSQL += " AND Valor LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        If Not _OrdenValido() Then
            strSQL += " ORDER BY IDEtiqueta,IDDetalleEtiqueta"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _SeleccionaBusca = CType(oDB.SeleccionaDB(strSQL, "DetalleEtiqueta", Comando), DataSet)
        Else
            _SeleccionaBusca = CType(oDB.SeleccionaDB(strSQL, "DetalleEtiqueta"), DataSet)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    Private Sub _SeleccionaProceso()

        '--- Declaracion de objetos
        Dim oDataSet As DataSet = _SeleccionaLlave()
        Dim oDataTable As DataTable

        '--- Asigna la entidad a variables de propiedades
        If Not _Err Then
            oDataTable = oDataSet.Tables(0)
            If oDataTable.Rows.Count > 0 Then
                IDEtiqueta = CType(oDataTable.Rows(0).Item("IDEtiqueta"), Integer)
                IDDetalleEtiqueta = CType(oDataTable.Rows(0).Item("IDDetalleEtiqueta"), Integer)
                ' A NULL column becomes Nothing, so it round-trips with the NULL rule used when
                ' writing.
                Campo = CType(IIf(oDataTable.Rows(0).IsNull("Campo"), Nothing, oDataTable.Rows(0).Item("Campo")), String)
                SaltoLinea = CType(oDataTable.Rows(0).Item("SaltoLinea"), String)
                Valor = CType(IIf(oDataTable.Rows(0).IsNull("Valor"), Nothing, oDataTable.Rows(0).Item("Valor")), String)
                Detalle = CType(IIf(oDataTable.Rows(0).IsNull("Detalle"), Nothing, oDataTable.Rows(0).Item("Detalle")), String)
                ' A NULL DetalleNum converts from Nothing to Integer 0, which matches the write
                ' side storing 0 as NULL.
                DetalleNum = CType(IIf(oDataTable.Rows(0).IsNull("DetalleNum"), Nothing, oDataTable.Rows(0).Item("DetalleNum")), Integer)
            Else
                ' A missing row is reported through _Err and _ErrorStr rather than an exception,
                ' with both IDs in the message.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleEtiqueta para el IDEtiqueta " & _
                            IDEtiqueta.ToString & " y IDDetalleEtiqueta " & IDDetalleEtiqueta.ToString
            End If
        End If

        ' The DataSet and its table are disposed once the values have been copied into the
        ' properties.
        If Not IsNothing(oDataSet) Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        If Not IsNothing(oDataTable) Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If

    End Sub

    '--- Selecciona busqueda general
    Private Function _SeleccionaBuscaGeneral() As DataSet

        '--- Declaracion de objetos
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        '--- Selecciona secuencia de la tabla
        strSQL = "SELECT IDEtiqueta,IDDetalleEtiqueta,Campo,SaltoLinea,Valor,Detalle,DetalleNum"
        strSQL += " FROM DetalleEtiqueta"
        ' The always-true condition lets each optional filter below start with AND. With both IDs
        ' 0 and Campo empty, every row in the table is returned.
        strSQL += " WHERE 1 = 1"
        If IDEtiqueta <> 0 Then
            strSQL += " AND IDEtiqueta = " & IDEtiqueta.ToString
        End If
        If IDDetalleEtiqueta <> 0 Then
            strSQL += " AND IDDetalleEtiqueta = " & IDDetalleEtiqueta.ToString
        End If
        If Campo <> Nothing Then
            ' Unlike _SeleccionaBusca, Campo is matched exactly here and not by prefix.
            strSQL += " AND Campo = '" & Replace(Campo, "'", "''") & "'"
        End If
        If Not _OrdenValido() Then
            strSQL += " ORDER BY IDEtiqueta, IDDetalleEtiqueta"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = CType(oDB.SeleccionaDB(strSQL, "DetalleEtiqueta", Comando), DataSet)
        Else
            _SeleccionaBuscaGeneral = CType(oDB.SeleccionaDB(strSQL, "DetalleEtiqueta"), DataSet)
        End If

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    Private Function _Maximo() As Long

        '--- Declaracion de objeto
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        '--- Obtiene el maximo IDDetalleEtiqueta de DetalleEtiqueta
        strSQL = "Select Max(IDDetalleEtiqueta) From DetalleEtiqueta"
        strSQL += " WHERE IDEtiqueta = " & IDEtiqueta.ToString
        ' The scalar is converted to text and parsed with Val, so a result of 7 becomes 7L.
        _Maximo = CType(Val(CStr(oDB.CampoDB(strSQL))), Long)

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    Private Function _MaximoDetalleNum() As Long

        '--- Declaracion de objeto
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        '--- Obtiene el maximo DetalleNum de DetalleEtiqueta
        strSQL = "Select Max(DetalleNum) From DetalleEtiqueta"
        strSQL += " WHERE IDEtiqueta = " & IDEtiqueta.ToString
        _MaximoDetalleNum = CType(Val(CStr(oDB.CampoDB(strSQL))), Long)

        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

    End Function

    Private Function _OrdenValido() As Boolean

        ' Whitelist of the sortable columns. Only names in this list may reach the ORDER BY text.
        Dim aColumnas() As String = {"IDEtiqueta", "IDDetalleEtiqueta", "Campo", "SaltoLinea", "Valor", "Detalle", "DetalleNum"}

        ' Both the sort columns and the direction must be present, or the callers fall back to
        ' their default key order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return False
        Dim sTipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        ' The direction is trimmed and upper-cased before the check, so " desc" passes, but the
        ' untrimmed TipoOrdena text is what the callers append.
        If sTipo <> "ASC" And sTipo <> "DESC" Then Return False
        ' Several columns may be separated by commas, and each piece is compared
        ' case-insensitively. In SQL, "campo, Valor" with DESC sorts by Campo ascending and only
        ' Valor descending.
        For Each sCampo As String In CStr(CampoOrdena).Split(","c)
            If Array.IndexOf(aColumnas, sCampo.Trim()) < 0 AndAlso _
               Not Array.Exists(aColumnas, Function(c As String) String.Equals(c, sCampo.Trim(), StringComparison.OrdinalIgnoreCase)) Then
                Return False
            End If
        Next
        Return True

    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        ' Turns a TipoBusqueda number into its member name, so 2 gives "Campo". Values 5 (Detalle)
        ' and anything out of range match no case and return Nothing.
        Select Case Seleccion
            Case Is = TipoBusqueda.IDEtiqueta
                Return CType(TipoBusqueda.IDEtiqueta, TipoBusqueda).ToString()
            Case Is = TipoBusqueda.IDDetalleEtiqueta
                Return CType(TipoBusqueda.IDDetalleEtiqueta, TipoBusqueda).ToString()
            Case Is = TipoBusqueda.Campo
                Return CType(TipoBusqueda.Campo, TipoBusqueda).ToString()
            Case Is = TipoBusqueda.SaltoLinea
                Return CType(TipoBusqueda.SaltoLinea, TipoBusqueda).ToString()
            Case Is = TipoBusqueda.Valor
                Return CType(TipoBusqueda.Valor, TipoBusqueda).ToString()
        End Select

    End Function

    '--- Metodos publicos ---
    Public Sub Agrega()
        ' The public methods below only delegate to their private versions, so the SQL and the
        ' error handling live in those private methods.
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
    ''' <summary>
    ''' Fills this instance's properties from the row whose key is currently set. Set IDEtiqueta and
    ''' IDDetalleEtiqueta before calling.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    ''' <summary>
    ''' Returns the highest detail ID for the current IDEtiqueta.
    ''' </summary>
    Public Function Maximo() As Long
        Return _Maximo()
    End Function
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' Passes the five searchable names as the list
        ' "IDEtiqueta,IDDetalleEtiqueta,Campo,SaltoLinea,Valor". Detalle is not offered, which
        ' matches the cases handled in _SeleccionaBusca.
        _ComboBusqueda(CType(TipoBusqueda.IDEtiqueta, TipoBusqueda).ToString & "," & _
                       CType(TipoBusqueda.IDDetalleEtiqueta, TipoBusqueda).ToString & "," & _
                       CType(TipoBusqueda.Campo, TipoBusqueda).ToString & "," & _
                       CType(TipoBusqueda.SaltoLinea, TipoBusqueda).ToString & "," & _
                       CType(TipoBusqueda.Valor, TipoBusqueda).ToString, _
                       ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    ''' <summary>
    ''' Fills ddlCampo with the Campo names defined in CamposEtiqueta for one label type. This query
    ''' never uses Comando, so it runs outside any transaction set on this instance.
    ''' </summary>
    Public Sub ComboCampo(ByVal iIDTipoEtiqueta As Integer, ByRef ddlCampo As Object)

        '--- Declaracion de objetos
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim oDataSet As DataSet
        Dim oDataTable As DataTable

        '--- Llena Combo de Campos
        Try
            strSQL = "select Campo from CamposEtiqueta where IDTipoEtiqueta = " & iIDTipoEtiqueta.ToString

            oDataSet = CType(oDB.SeleccionaDB(strSQL, "CamposEtiqueta"), DataSet)
            oDataTable = oDataSet.Tables(0)
            ' The list is cleared first, so when the type has no fields the dropdown ends up empty
            ' and _Err is set.
            ddlCampo.Items.Clear()
            If oDataTable.Rows.Count > 0 Then
                ' Binds the whole DataSet and uses Campo as the value field, so each dropdown
                ' item's value is a field name.
                ddlCampo.DataSource = oDataSet
                ddlCampo.DataValueField = "Campo"
                ddlCampo.DataBind()
            Else
                _Err = True
                _ErrorStr = "No se encontraron registros en la tabla CamposEtiqueta con el IDTipoEtiqueta = " & iIDTipoEtiqueta.ToString
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try

        If Not IsNothing(oDataSet) Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        If Not IsNothing(oDataTable) Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If

    End Sub

End Class

#End Region
