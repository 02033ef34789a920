''' <summary>
''' Represents a single row of the UnidadMedida table, with one property for each column and public
''' wrappers that build SQL text and run it through the database object returned by
''' TipoDB("strConnSQL"). Insert, update, delete and key lookup read the current property values,
''' while the list and search queries also read the inherited sort and search settings. Every
''' database call copies DB.Err and DB.ErrorStr into _Err and _ErrorStr, so callers check Err after
''' each call. Once Comando has been assigned, every later call runs through that command object
''' instead of opening its own execution.
''' </summary>
Public Class UnidadMedida_Class

    Inherits EntidadGenerica_Class
    'Variables Locales
    Private _Comando As Object
    ''' <summary>
    ''' Switched on by the Comando setter and never switched off by this class, so even assigning
    ''' Nothing afterwards keeps all queries routed through Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    '-----------------------------------------------------------
    'Variables Miembro
    '-----------------------------------------------------------
    Private _IDUnidadMedida As String
    Private _Nombre As String
    Private _Unidad As String

    '-----------------------------------------------------------
    'Propiedades
    '-----------------------------------------------------------
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Assigning any value here marks the instance as transactional, and the private
            ' methods then pass this command object to EjecutaDB and SeleccionaDB.
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDUnidadMedida() As String
        Get
            Return _IDUnidadMedida
        End Get
        Set(ByVal Value As String)
            _IDUnidadMedida = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Public Property Unidad() As String
        Get
            Return _Unidad
        End Get
        Set(ByVal Value As String)
            _Unidad = Value
        End Set
    End Property

    ''' <summary>
    ''' The member order gives the integers that _ComboSeleccion accepts: 0 is IDUnidadMedida, 1 is
    ''' Nombre and 2 is Unidad.
    ''' </summary>
    Private Enum TipoBusqueda
        IDUnidadMedida
        Nombre
        Unidad
    End Enum

    ''' <summary>
    ''' The aliased variant has no Unidad entry, so 2 maps to nothing when bAlias is set.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDUnidadMedida
        Nombre
    End Enum

    '-----------------------------------------------------------
    'Métodos
    '-----------------------------------------------------------
    Private Shared Function _Comillas(ByVal Valor As String) As String
        ' Doubles each single quote so a value can sit inside a quoted SQL literal; for example,
        ' pie's becomes pie''s.
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from CampoOrdena and TipoOrdena, ignoring case and surrounding
    ''' spaces. For example, " nombre " with "desc" gives " ORDER BY Nombre DESC". An unrecognised
    ''' field falls back to IDUnidadMedida, and an unrecognised direction adds no keyword.
    ''' </summary>
    Private Function _Ordena(ByVal bAlias As Boolean) As String
        Dim strCampo As String = "IDUnidadMedida"
        Dim strTipo As String = ""
        Select Case UCase(Trim(CStr(CampoOrdena)))
            Case "IDUNIDADMEDIDA" : strCampo = "IDUnidadMedida"
            Case "NOMBRE" : strCampo = "Nombre"
            Case "UNIDAD" : strCampo = "Unidad"
            ' Identificador exists as a column name only in the aliased SELECT, so without bAlias
            ' the default IDUnidadMedida is kept.
            Case "IDENTIFICADOR" : If bAlias Then strCampo = "Identificador"
        End Select
        Select Case UCase(Trim(CStr(TipoOrdena)))
            Case "ASC" : strTipo = " ASC"
            Case "DESC" : strTipo = " DESC"
        End Select
        Return " ORDER BY " & strCampo & strTipo
    End Function

    Private Sub _Agrega()
        'Declaración de Variables
        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL")
        strSQL = "INSERT INTO UnidadMedida(IDUnidadMedida, Nombre, Unidad)"
        ' All three values pass through _Comillas, because each one is placed between single
        ' quotes in the statement text.
        strSQL = strSQL & " VALUES ('" & _Comillas(IDUnidadMedida) & "','" & _Comillas(Nombre) & "','" & _Comillas(Unidad) & "')"

        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Elimina()
        'Declaración de Variables
        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL") : strSQL = "DELETE FROM UnidadMedida"
        ' Deletes by key only, so the IDUnidadMedida property must be set before calling Elimina.
        strSQL = strSQL & " WHERE IDUnidadMedida = '" & _Comillas(IDUnidadMedida) & "'"

        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Modifica()
        'Declaración de Variables
        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL")
        strSQL = "UPDATE UnidadMedida"
        strSQL = strSQL & " SET Nombre = '" & _Comillas(Nombre) & "',"
        strSQL = strSQL & " Unidad = '" & _Comillas(Unidad) & "'"
        ' The key is used only in the WHERE clause, so the ID itself cannot be changed through
        ' Modifica.
        strSQL = strSQL & " WHERE IDUnidadMedida = '" & _Comillas(IDUnidadMedida) & "'"

        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        'Declaración de Variables
        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL")
        strSQL = "SELECT IDUnidadMedida"
        If bAlias Then
            ' With bAlias the key column comes back as Identificador, and _Ordena then also
            ' accepts that name for sorting.
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,Nombre, Unidad"
        strSQL = strSQL & " FROM UnidadMedida"
        strSQL = strSQL & _Ordena(bAlias)

        If _EsTransaccion Then
            _Selecciona = DB.SeleccionaDB(strSQL, "UnidadMedida", Comando)
        Else
            _Selecciona = DB.SeleccionaDB(strSQL, "UnidadMedida")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    Private Function _SeleccionaLlave() As DataSet
        'Declaración de Variables
        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL")
        strSQL = "SELECT IDUnidadMedida, Nombre, Unidad"
        strSQL = strSQL & " FROM UnidadMedida"
        strSQL = strSQL & " WHERE IDUnidadMedida = '" & _Comillas(IDUnidadMedida) & "'"

        If _EsTransaccion Then
            _SeleccionaLlave = DB.SeleccionaDB(strSQL, "UnidadMedida", Comando)
        Else
            _SeleccionaLlave = DB.SeleccionaDB(strSQL, "UnidadMedida")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        'Declaración de Variables
        Dim strSQL As String
        Dim DB As Object

        DB = TipoDB("strConnSQL")
        strSQL = "SELECT IDUnidadMedida"
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,Nombre, Unidad"
        strSQL = strSQL & " FROM UnidadMedida"

        ' Only these three exact spellings of CampoBusca add a filter; any other value leaves out
        ' the WHERE clause and returns every row, still sorted.
        Select Case CampoBusca
            Case "IDUnidadMedida"
                ' This is a prefix match, so a ValorBusca of "Kg" becomes LIKE 'Kg%' and matches
                ' every ID that starts with Kg.
                strSQL = strSQL & " WHERE IDUnidadMedida LIKE '" & _Comillas(ValorBusca) & "%'"
            Case "Nombre"
                strSQL = strSQL & " WHERE Nombre LIKE '" & _Comillas(ValorBusca) & "%'"
            Case "Unidad"
                strSQL = strSQL & " WHERE Unidad LIKE '" & _Comillas(ValorBusca) & "%'"
        End Select

        strSQL = strSQL & _Ordena(bAlias)

        If _EsTransaccion Then
            _SeleccionaBusca = DB.SeleccionaDB(strSQL, "UnidadMedida", Comando)
        Else
            _SeleccionaBusca = DB.SeleccionaDB(strSQL, "UnidadMedida")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    Private Sub _SeleccionaProceso()
        'Declaración de Variables
        Dim DSTemp As DataSet
        Dim DTTemp As DataTable

        ' Loads the row for the current IDUnidadMedida into the properties, overwriting Nombre and
        ' Unidad with the stored values.
        DSTemp = _SeleccionaLlave()
        If Not _Err Then
            DTTemp = DSTemp.Tables(0)
            ' An empty result is turned into an error here, so callers can tell "not found" apart
            ' from a successful read by checking Err.
            If DTTemp.Rows.Count > 0 Then
                IDUnidadMedida = CStr(DTTemp.Rows(0)("IDUnidadMedida"))
                Nombre = CStr(DTTemp.Rows(0)("Nombre"))
                Unidad = CStr(DTTemp.Rows(0)("Unidad"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad UnidadMedida para el Id " & IDUnidadMedida
            End If
        End If
        If Not DSTemp Is Nothing Then
            DSTemp.Dispose()
            DSTemp = Nothing
        End If
        If Not DTTemp Is Nothing Then
            DTTemp.Dispose()
            DTTemp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Converts a search-combo index into its column name using the enum for the chosen mode. For
    ''' example, 2 gives "Unidad" without bAlias but Nothing with it. Any index outside the enum
    ''' also returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDUnidadMedida : Return "IDUnidadMedida"
                Case TipoBusqueda.Nombre : Return "Nombre"
                Case TipoBusqueda.Unidad : Return "Unidad"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDUnidadMedida : Return "IDUnidadMedida"
                Case TipoBusquedaAlias.Nombre : Return "Nombre"
            End Select
        End If
        Return Nothing
    End Function

    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim DB As Object, strSQL As String
        Dim DSTemp As DataSet, DTTemp As DataTable, DRTemp As DataRow

        DB = TipoDB("strConnSQL")
        strSQL = "SELECT IDUnidadMedida, Nombre, Unidad FROM UnidadMedida"
        strSQL = strSQL & " ORDER BY IDUnidadMedida"
        If _EsTransaccion Then
            DSTemp = DB.SeleccionaDB(strSQL, "UnidadMedida", Comando)
        Else
            DSTemp = DB.SeleccionaDB(strSQL, "UnidadMedida")
        End If
        _Err = DB.Err : _ErrorStr = DB.ErrorStr
        If Not _Err Then
            ' The list is cleared only after a successful query, so a failed query leaves the
            ' existing items untouched.
            DTTemp = DSTemp.Tables(0) : ComboBox.Items.Clear()
            If DTTemp.Rows.Count > 0 Then
                For Each DRTemp In DTTemp.Rows
                    ' Each item shows "Unidad || Nombre" as its text, and the next line sets the
                    ' item's value to the ID, so the selected value is the key.
                    ComboBox.Items.Add(DRTemp("Unidad") + " || " + DRTemp("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(DRTemp("IDUnidadMedida"))
                Next
            End If
        End If
        If Not DSTemp Is Nothing Then
            DSTemp.Dispose() : DSTemp = Nothing
        End If
        If Not DTTemp Is Nothing Then
            DTTemp.Dispose() : DTTemp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Clears the key, the name and the error state between uses; Unidad is left unchanged.
    ''' </summary>
    Private Sub _Reinicia()
        IDUnidadMedida = Nothing
        Nombre = Nothing
        _Err = False : _ErrorStr = Nothing
    End Sub
    ''' <summary>
    ''' Looks up a Nombre by ID using a new instance, so it does not touch any caller's state or
    ''' transaction. It returns Nothing when the query fails or when no row matches.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDUnidadMedida As String) As String
        Dim objClassTemp As New UnidadMedida_Class
        objClassTemp.IDUnidadMedida = _IDUnidadMedida
        objClassTemp.SeleccionaProceso()
        If Not objClassTemp.Err Then
            Return objClassTemp.Nombre
        End If
        Return Nothing
    End Function
    '-----------------------------------------------------------
    'Poner Métodos Públicos como Interfases
    '-----------------------------------------------------------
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

    ''' <summary>
    ''' The column list passed on matches the enum that ComboSeleccion uses for the same bAlias
    ''' value, so the combo positions line up with the column names.
    ''' </summary>
    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            _ComboBusqueda("IDUnidadMedida, Nombre, Unidad", ddlBusqueda)
        Else
            _ComboBusqueda("IDUnidadMedida,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    ''' <summary>
    ''' The DropDownList is filled in place; its existing items are replaced only when the query
    ''' succeeds.
    ''' </summary>
    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    Public Sub Reinicia()
        _Reinicia()
    End Sub

End Class
