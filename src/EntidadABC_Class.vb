''' <summary>
''' Reads and writes many small lookup tables that all have an integer key column plus a Nombre
''' column, through one class. The constructor picks the table and key column from Entidad. The data
''' methods splice those two names, along with the ID and Nombre properties, into SQL text. They run
''' that SQL through the object returned by TipoDB("strConnSQL"), then copy its Err and ErrorStr
''' into _Err and _ErrorStr. Callers set ID (and Nombre for writes) first, call a public wrapper
''' that forwards to the private underscore version, and then inspect the error state.
''' </summary>
Public Class EntidadABC_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Each value maps in the constructor to a table of the same name whose key column is "ID" plus
    ''' that name, e.g. Rol gives table Rol and key IDRol.
    ''' </summary>
    Public Enum Entidad
        Bloqueo
        ClaseDefinicionAlmacenaje
        DivisionProducto
        DirectorioArchivo
        FamiliaProducto
        GrupoProducto
        GrupoUbicacion
        LineaVenta
        MotivoCancelacion
        MotivoAjuste
        MotivoControlCalidad
        Proceso
        Rol
        Servidor
        Sistema
        TipoContenedor
        TipoDestino
        TipoImpresion
        TipoIngreso
        TipoOrigen
        TipoRuta
        TipoReporte
    End Enum

    ''' <summary>
    ''' CuentaPorLlave is the only option _CreaCuentaCondicion turns into SQL.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    ''' <summary>
    ''' These names match the strings that _ComboSeleccion returns and that _SeleccionaBusca tests
    ''' CampoBusca against.
    ''' </summary>
    Private Enum TipoBusqueda
        Identificador
        Nombre
    End Enum

    ''' <summary>
    ''' Key column and table name chosen in the constructor and spliced unquoted into every
    ''' statement; both stay Nothing if the Entidad value falls to Case Else.
    ''' </summary>
    Private _NombreCampo As String
    Private _NombreTabla As String
    Public Property ID As Integer
    Public Property Nombre As String

    ''' <summary>
    ''' Inserts a row with the caller-chosen ID rather than a generated one, so ID must be set and
    ''' unused beforehand; Maximo can supply the current highest key.
    ''' </summary>
    Private Sub _Agrega()
        Dim strConnSQL As Object
        Dim strSQLA As String

        strConnSQL = TipoDB("strConnSQL")

        strSQLA = "INSERT INTO " & _NombreTabla & " (" & _NombreCampo & ",Nombre)"
        strSQLA += " VALUES ("
        strSQLA += ID.ToString & ","
        ' Apostrophes are doubled so the value stays inside the SQL literal, e.g. O'Neil becomes
        ' 'O''Neil'.
        strSQLA += "'" & Replace(Nombre, "'", "''") & "')"
        strConnSQL.EjecutaDB(strSQLA)

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim strConnSQL As Object
        Dim strSQLEl As String

        strConnSQL = TipoDB("strConnSQL")

        ' Deletes by key only; an ID with no matching row simply affects nothing.
        strSQLEl = "DELETE FROM " & _NombreTabla
        strSQLEl += " WHERE " & _NombreCampo & " = " & ID.ToString
        strConnSQL.EjecutaDB(strSQLEl)

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim strConnSQL As Object
        Dim strSQLM As String

        strConnSQL = TipoDB("strConnSQL")

        ' Only Nombre is updated; the key itself cannot be changed through this method.
        strSQLM = "UPDATE " & _NombreTabla & " SET "
        strSQLM += " Nombre = '" & Replace(Nombre, "'", "''") & "'"
        strSQLM += " WHERE " & _NombreCampo & " = " & ID.ToString
        strConnSQL.EjecutaDB(strSQLM)

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists every row with a positive key, so a key of 0 or below is left out of lists while still
    ''' being reachable by key lookups.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim strConnSQL As Object
        Dim dtsConsulta As DataSet
        Dim strSQLSel As String

        strConnSQL = TipoDB("strConnSQL")

        strSQLSel = "SELECT " & _NombreCampo
        ' With bAlias the key column comes back as Identificador, letting callers bind one column
        ' name for every entity.
        If bAlias Then
            strSQLSel = strSQLSel & " AS Identificador"
        End If
        strSQLSel = strSQLSel & " ,Nombre"
        strSQLSel = strSQLSel & " FROM " & _NombreTabla
        strSQLSel = strSQLSel & " WHERE " & _NombreCampo & " > 0"
        strSQLSel = strSQLSel & _ClausulaOrden()
        dtsConsulta = strConnSQL.SeleccionaDB(strSQLSel, _NombreTabla)

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return dtsConsulta
    End Function

    ''' <summary>
    ''' Builds the ORDER BY from CampoOrdena and TipoOrdena; concatenating "" turns a Nothing value
    ''' into an empty string before trimming.
    ''' </summary>
    Private Function _ClausulaOrden() As String
        Dim strDireccion As String = UCase(Trim(TipoOrdena & ""))

        ' Any direction other than ASC or DESC is dropped, e.g. " desc " becomes DESC but "down"
        ' becomes empty, leaving the database default order.
        If strDireccion <> "ASC" AndAlso strDireccion <> "DESC" Then
            strDireccion = ""
        End If

        ' The column is wrapped in brackets with any ] doubled, e.g. CampoOrdena "Nombre" and
        ' TipoOrdena "desc" give " ORDER BY [Nombre] DESC".
        Return " ORDER BY [" & Replace(Trim(CampoOrdena & ""), "]", "]]") & "] " & strDireccion
    End Function

    ''' <summary>
    ''' Unlike the list queries this has no key &gt; 0 filter, so it returns the row for any exact
    ''' ID.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim strConnSQL As Object
        Dim dtsConsulta As DataSet
        Dim strSQLSel As String

        strConnSQL = TipoDB("strConnSQL")

        strSQLSel = "SELECT " & _NombreCampo & ", Nombre"
        strSQLSel = strSQLSel & " FROM " & _NombreTabla
        strSQLSel = strSQLSel & " WHERE " & _NombreCampo & " = " & ID.ToString
        dtsConsulta = strConnSQL.SeleccionaDB(strSQLSel, _NombreTabla)

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return dtsConsulta
    End Function

    ''' <summary>
    ''' Same list as _Selecciona, narrowed by CampoBusca and ValorBusca before ordering.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim strConnSQL As Object
        Dim dtsConsulta As DataSet
        Dim strSQLSel As String

        strConnSQL = TipoDB("strConnSQL")

        strSQLSel = "SELECT " & _NombreCampo
        If bAlias Then
            strSQLSel = strSQLSel & " AS Identificador"
        End If
        strSQLSel = strSQLSel & " ,Nombre"
        strSQLSel = strSQLSel & " FROM " & _NombreTabla
        strSQLSel = strSQLSel & " WHERE " & _NombreCampo & " > 0"
        Select Case CampoBusca
            Case "Identificador"
                ' Val reads the leading number, e.g. "12abc" gives 12; a non-numeric value gives
                ' 0, which the key > 0 filter can never match.
                strSQLSel = strSQLSel & " AND " & _NombreCampo & " = " & Val(ValorBusca).ToString
            Case "Nombre"
                ' Prefix match: ValorBusca "Ca" finds names starting with Ca. Any CampoBusca value
                ' other than these two adds no filter and returns the whole list.
                strSQLSel = strSQLSel & " AND Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQLSel = strSQLSel & _ClausulaOrden()
        dtsConsulta = strConnSQL.SeleccionaDB(strSQLSel, _NombreTabla)

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return dtsConsulta
    End Function


    ''' <summary>
    ''' Fills Nombre from the row whose key equals ID; readIndex relies on this to translate a key
    ''' into its name.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsConsulta As DataSet
        Dim dtbConsulta As DataTable

        dtsConsulta = _SeleccionaLlave()
        If Not _Err Then
            dtbConsulta = dtsConsulta.Tables(0)
            ' A missing row is reported through _Err and _ErrorStr, the same way a database
            ' failure is, so callers need only one check.
            If dtbConsulta.Rows.Count > 0 Then
                Nombre = dtbConsulta.Rows(0).Item("Nombre")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad " & _NombreTabla & " para el " & _NombreCampo & " " & ID.ToString
            End If
        End If

        If dtsConsulta IsNot Nothing Then
            dtsConsulta.Dispose()
            dtsConsulta = Nothing
        End If
        If dtbConsulta IsNot Nothing Then
            dtbConsulta.Dispose()
            dtbConsulta = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns the highest key in the table, converted with Val so a non-numeric result becomes 0.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim lID As Long

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT Max(" & _NombreCampo & ") FROM " & _NombreTabla
        lID = Val(strConnSQL.CampoDB(strSQL))

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return lID
    End Function

    ''' <summary>
    ''' Maps a search-combo position to the field name _SeleccionaBusca understands: 1 gives Nombre,
    ''' any other number gives Identificador.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim Texto As String

        Texto = "Identificador"
        Select Case Seleccion
            Case 1
                Texto = "Nombre"
            Case Else
        End Select

        Return Texto
    End Function

    ''' <summary>
    ''' Fills a drop-down with Nombre as text and the key as value, ordered by key rather than by
    ''' CampoOrdena.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dtsConsulta As DataSet
        Dim dtbConsulta As DataTable
        Dim dtrConsulta As DataRow

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT " & _NombreCampo & ", Nombre FROM " & _NombreTabla
        strSQL = strSQL & " WHERE " & _NombreCampo & " > 0"
        strSQL = strSQL & " ORDER BY " & _NombreCampo
        dtsConsulta = strConnSQL.SeleccionaDB(strSQL, _NombreTabla)

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        ' The list is cleared only after a successful query, so on a database error the control
        ' keeps its previous items.
        If Not _Err Then
            dtbConsulta = dtsConsulta.Tables(0)

            ComboBox.Items.Clear()
            If dtbConsulta.Rows.Count > 0 Then
                For Each dtrConsulta In dtbConsulta.Rows
                    ComboBox.Items.Add(dtrConsulta.Item("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = dtrConsulta.Item(_NombreCampo)
                Next
            End If
        End If

        If dtsConsulta IsNot Nothing Then
            dtsConsulta.Dispose()
            dtsConsulta = Nothing
        End If
        If dtbConsulta IsNot Nothing Then
            dtbConsulta.Dispose()
            dtbConsulta = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as the single-argument overload, with an optional leading placeholder item.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList, ByVal bNinguna As Boolean)
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dtsConsulta As DataSet
        Dim dtbConsulta As DataTable
        Dim dtrConsulta As DataRow

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT " & _NombreCampo & ", Nombre FROM " & _NombreTabla
        strSQL = strSQL & " WHERE " & _NombreCampo & " > 0"
        strSQL = strSQL & " ORDER BY " & _NombreCampo
        dtsConsulta = strConnSQL.SeleccionaDB(strSQL, _NombreTabla)

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        If Not _Err Then
            dtbConsulta = dtsConsulta.Tables(0)

            ComboBox.Items.Clear()
            ' When bNinguna is set, "Ninguno" is placed first with no explicit value, so its value
            ' is its text and real entries start at index 1.
            If bNinguna Then
                ComboBox.Items.Add("Ninguno")
            End If
            If dtbConsulta.Rows.Count > 0 Then
                For Each dtrConsulta In dtbConsulta.Rows
                    ComboBox.Items.Add(dtrConsulta.Item("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = dtrConsulta.Item(_NombreCampo)
                Next
            End If
        End If

        If dtsConsulta IsNot Nothing Then
            dtsConsulta.Dispose()
            dtsConsulta = Nothing
        End If
        If dtbConsulta IsNot Nothing Then
            dtbConsulta.Dispose()
            dtbConsulta = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills a list box the same way the combo loaders do, Nombre as text and key as value.
    ''' </summary>
    Private Sub _CargaListaDB(ByRef ListaBox As System.Web.UI.WebControls.ListBox)
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dtsConsulta As DataSet
        Dim dtbConsulta As DataTable
        Dim dtrConsulta As DataRow

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT " & _NombreCampo & ", Nombre FROM " & _NombreTabla
        strSQL = strSQL & " WHERE " & _NombreCampo & " > 0"
        strSQL = strSQL & " ORDER BY " & _NombreCampo
        ' The second argument here is "Nombre" rather than the table name; the result is read
        ' through Tables(0), so the loop does not depend on that name.
        dtsConsulta = strConnSQL.SeleccionaDB(strSQL, "Nombre")

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        If Not _Err Then
            dtbConsulta = dtsConsulta.Tables(0)

            ListaBox.Items.Clear()
            If dtbConsulta.Rows.Count > 0 Then
                For Each dtrConsulta In dtbConsulta.Rows
                    With dtrConsulta
                        ListaBox.Items.Add(.Item("Nombre"))
                    End With

                    ListaBox.Items(ListaBox.Items.Count - 1).Value = dtrConsulta.Item(_NombreCampo)
                Next
            End If
        End If

        If dtsConsulta IsNot Nothing Then
            dtsConsulta.Dispose()
            dtsConsulta = Nothing
        End If
        If dtbConsulta IsNot Nothing Then
            dtbConsulta.Dispose()
            dtbConsulta = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for any option other than CuentaPorLlave.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim strSQL As String

        Select Case OpcionCuenta
            Case EntidadABC_Class.OpcionCuenta.CuentaPorLlave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM " & _NombreTabla
                ' Counting by the current ID gives 0 or 1 for a unique key, which tells whether
                ' that key is already taken.
                strSQL += " WHERE " & _NombreCampo.ToString & " = " & ID.ToString
        End Select

        Return strSQL
    End Function


    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nRegistros As Integer = 0
        Dim strConnSQL As Object
        Dim dtsConsulta As DataSet
        Dim dtbConsulta As DataTable
        Dim strSQL As String

        strConnSQL = TipoDB("strConnSQL")

        ' strSQL is still Nothing here; String.Concat treats it as empty, so the result is just
        ' the generated query.
        strSQL = String.Concat(strSQL, _CreaCuentaCondicion(OpcionCuenta))

        dtsConsulta = strConnSQL.SeleccionaDB(strSQL, _NombreTabla)

        ' Error state is copied only on failure, so after a successful count _Err keeps whatever
        ' value an earlier call left.
        If Not strConnSQL.err Then
            dtbConsulta = dtsConsulta.Tables(0)

            If dtbConsulta.Rows.Count > 0 Then
                ' IIf evaluates both branches; a null count would become Nothing, which converts
                ' to 0 in the Integer.
                nRegistros = IIf(dtbConsulta.Rows(0).IsNull("nRegistros"), Nothing, dtbConsulta.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = strConnSQL.Err
            _ErrorStr = strConnSQL.ErrorStr
        End If

        If dtsConsulta IsNot Nothing Then
            dtsConsulta.Dispose()
            dtsConsulta = Nothing
        End If
        If dtbConsulta IsNot Nothing Then
            dtbConsulta.Dispose()
            dtbConsulta = Nothing
        End If

        Return nRegistros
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

    ''' <summary>
    ''' bAlias is not passed on; the options offered are always the fixed pair Identificador and
    ''' Nombre.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        _ComboBusqueda("Identificador, Nombre", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' bAlias is not passed on; the result depends only on Seleccion.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList, ByVal bNinguna As Boolean)
        _CargaComboDB(ComboBox, bNinguna)
    End Sub

    Public Sub CargaListaDB(ByRef ListaBox As System.Web.UI.WebControls.ListBox)
        _CargaListaDB(ListaBox)
    End Sub


    ''' <summary>
    ''' Builds a temporary instance for the entity, loads the name for _ID and returns it, or
    ''' Nothing when the query fails or no row has that key.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As Integer, ByVal iEntidad As Entidad) As String
        Dim gEntidadABC As New EntidadABC_Class(iEntidad)

        gEntidadABC.ID = _ID
        gEntidadABC.SeleccionaProceso()

        If gEntidadABC.Err Then
            Return Nothing
        Else
            Return gEntidadABC.Nombre
        End If
    End Function


    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function


    ''' <summary>
    ''' Sets the table and key column every later query uses; a new Entidad value needs its own Case
    ''' here or both stay Nothing.
    ''' </summary>
    Public Sub New(ByVal iEntidad As Entidad)

        Select Case iEntidad
            Case Entidad.Bloqueo
                _NombreCampo = "IDBloqueo"
                _NombreTabla = "Bloqueo"
            Case Entidad.ClaseDefinicionAlmacenaje
                _NombreCampo = "IDClaseDefinicionAlmacenaje"
                _NombreTabla = "ClaseDefinicionAlmacenaje"
            Case Entidad.DivisionProducto
                _NombreCampo = "IDDivisionProducto"
                _NombreTabla = "DivisionProducto"
            Case Entidad.DirectorioArchivo
                _NombreCampo = "IDDirectorioArchivo"
                _NombreTabla = "DirectorioArchivo"
            Case Entidad.FamiliaProducto
                _NombreCampo = "IDFamiliaProducto"
                _NombreTabla = "FamiliaProducto"
            Case Entidad.GrupoProducto
                _NombreCampo = "IDGrupoProducto"
                _NombreTabla = "GrupoProducto"
            Case Entidad.GrupoUbicacion
                _NombreCampo = "IDGrupoUbicacion"
                _NombreTabla = "GrupoUbicacion"
            Case Entidad.LineaVenta
                _NombreCampo = "IDLineaVenta"
                _NombreTabla = "LineaVenta"
            Case Entidad.MotivoCancelacion
                _NombreCampo = "IDMotivoCancelacion"
                _NombreTabla = "MotivoCancelacion"
            Case Entidad.MotivoAjuste
                _NombreCampo = "IDMotivoAjuste"
                _NombreTabla = "MotivoAjuste"
            Case Entidad.MotivoControlCalidad
                _NombreCampo = "IDMotivoControlCalidad"
                _NombreTabla = "MotivoControlCalidad"
            Case Entidad.Proceso
                _NombreCampo = "IDProceso"
                _NombreTabla = "Proceso"
            Case Entidad.Rol
                _NombreCampo = "IDRol"
                _NombreTabla = "Rol"
            Case Entidad.Servidor
                _NombreCampo = "IDServidor"
                _NombreTabla = "Servidor"
            Case Entidad.Sistema
                _NombreCampo = "IDSistema"
                _NombreTabla = "Sistema"
            Case Entidad.TipoContenedor
                _NombreCampo = "IDTipoContenedor"
                _NombreTabla = "TipoContenedor"
            Case Entidad.TipoImpresion
                _NombreCampo = "IDTipoImpresion"
                _NombreTabla = "TipoImpresion"
            Case Entidad.TipoDestino
                _NombreCampo = "IDTipoDestino"
                _NombreTabla = "TipoDestino"
            Case Entidad.TipoIngreso
                _NombreCampo = "IDTipoIngreso"
                _NombreTabla = "TipoIngreso"
            Case Entidad.TipoOrigen
                _NombreCampo = "IDTipoOrigen"
                _NombreTabla = "TipoOrigen"
            Case Entidad.TipoRuta
                _NombreCampo = "IDTipoRuta"
                _NombreTabla = "TipoRuta"
            Case Entidad.TipoReporte
                _NombreCampo = "IDTipoReporte"
                _NombreTabla = "TipoReporte"
            Case Else
        End Select

    End Sub

End Class
