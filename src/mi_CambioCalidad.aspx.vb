Public Class mi_CambioCalidad
    Inherits System.Web.UI.Page

    Dim ArregloDocumentos(999) As String
    Dim TotalDocumentos As Integer

    Dim _Err As Boolean
    Dim _ErrorStr As String

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim ds As DataSet

        'ejecuta la consulta
        ds = _EstadosCalidad()

        'checa si hubo bronca
        If _Err Then
            Common_Class.DisplayError(Me, _ErrorStr, False)
        Else
            'actualiza la grid
            DGDatos.DataSource = ds
            DGDatos.DataBind()
        End If
        ' DataBind has already turned the rows into grid items, so the set can be released; ds is
        ' Nothing if the query returned none.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim ds As DataSet

        'ejecuta la consulta
        ds = _EstadosCalidad(_CampoOrdena)

        'checa si hubo bronca
        If _Err Then
            Common_Class.DisplayError(Me, _ErrorStr, False)
        Else
            'actualiza la grid
            DGDatos.DataSource = ds
            DGDatos.DataBind()
        End If
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Sub ValidaPermisos()
        'Valida si el usuario tiene privilegios para acceder a este aplicativo.
        Dim Permiso As New Seguridad_Class
        ' On a postback the previous cookie is removed before Valida runs again.
        If Me.Page.IsPostBack Then 'si ya hizo postback
            Call Permiso.EliminaCookie(Page) 'Elimina la cookie anterior  
        End If
        ''Agrega la cookie para persistir la info
        If Not Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 2, 12, 5) Then
            ' Response.Redirect ends the response here, so the rest of Page_Load never runs for a
            ' user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        Permiso = Nothing
    End Sub

    Private Function _EstadosCalidad(Optional ByVal _CampoOrdena As String = Nothing) As DataSet

        Dim _SQL As String
        Dim ds As DataSet
        Dim odatalayer As Object

        'Obtiene la instancia de datalayer
        odatalayer = TipoDB("strConnSQL")

        _SQL = " SELECT CC.IDBodega, B.Nombre, CC.IDCompania, CC.IDEstadoCalidadOrigen, (select nombre from EstadoCalidad where idestadocalidad=cc.IDEstadoCalidadOrigen) Nombre, "
        _SQL &= " CC.IDEstadoCalidadDestino, (select nombre from EstadoCalidad where idestadocalidad=cc.IDEstadoCalidadDestino) Nombre, "
        _SQL &= " TipoMovimiento"
        _SQL &= " FROM CambiosCalidad CC INNER JOIN Bodega B on CC.IDBodega=B.IDBodega, EstadoCalidad E"

        ' The trailing space is needed because the ORDER BY text added next has no leading space.
        ' The grouping also collapses the repeated rows that the comma join with EstadoCalidad E
        ' produces.
        _SQL &= " group by cc.IDBodega, B.Nombre, CC.IDCompania,IDEstadoCalidadOrigen,IDEstadoCalidaddestino,TipoMovimiento "

        ' An empty sort expression also compares equal to Nothing here, so it takes the default
        ' ascending order.
        If _CampoOrdena = Nothing Then
            lblSort.Text = Nothing
            _SQL &= "Order by IDEstadoCalidadOrigen ASC"
        Else
            ' lblSort keeps the direction between postbacks and flips on every sort click,
            ' whatever column is clicked; after a reset the first click gives DESC, the next ASC.
            If lblSort.Text = "DESC" Then
                lblSort.Text = "ASC"
            Else
                lblSort.Text = "DESC"
            End If
            ' The sort expression is concatenated straight into the ORDER BY text, so any
            ' character other than a letter, digit, underscore or dot makes it fall back to
            ' IDEstadoCalidadOrigen.
            If _CampoOrdena Like "*[!A-Za-z0-9_.]*" Then
                _CampoOrdena = "IDEstadoCalidadOrigen"
            End If
            _SQL &= "Order by " & _CampoOrdena & " " & lblSort.Text
        End If

        'ejecuta la consulta
        ds = odatalayer.SeleccionaDB(_SQL, "CambioCalidad")

        'guarda las propiedades de error
        _Err = odatalayer.Err
        ' The error state is kept in page fields because refreshGrid checks _Err after this call.
        _ErrorStr = odatalayer.ErrorStr

        'libera la instancia del objeto
        odatalayer = Nothing

        _EstadosCalidad = ds

    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Call ValidaPermisos() 'Llama a la función que valida si el usuario tiene permisos

        ' The default warehouse, company and grid are filled only on the first load, so values
        ' changed by the user survive postbacks.
        If Not Page.IsPostBack Then
            'Recupera como bodega por defecto aquella bodega asignada al usurio      
            Call _usuarioBodega()
            Call InicializaForma() ' despliega la compañía de la sesión
            refreshGrid() ' despliega los cambios de calidad que se han registrado en el sistema
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' This re-queries without a sort field, which clears lblSort and returns to ascending
        ' order.
        refreshGrid() 'Actualiza la informaciOn de la grid
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression) 'Actualiza la informaciOn de la grid
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        With e.Item
            Select Case .ItemType
                Case ListItemType.Footer
                    ' The footer is bound after all data rows, so Items.Count is the full row
                    ' count, e.g. 12 rows give "Registros: 12".
                    .Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
            End Select
        End With
    End Sub

    Private Function _SeleccionaExistencia(ByVal EdoCal As String) As DataSet
        Dim _SQL As String

        Dim ds As DataSet

        Dim odatalayer As Object
        'Obtiene de la base de datos los estados de calidad destino del estado especificado
        If _CuentaEstadoCalidad(EdoCal) > 0 Then
            odatalayer = TipoDB("strConnSQL")
            ' Single quotes are doubled so the value stays inside the SQL string literal.
            _SQL = "SELECT IDEstadoCalidadDestino from CambiosCalidad where IDEstadoCalidadOrigen='" & Replace(EdoCal, "'", "''") & "'"

            'ejecuta la consulta
            ds = odatalayer.SeleccionaDB(_SQL, "CambioCalidad")

            'guarda las propiedades de error
            _Err = odatalayer.Err
            _ErrorStr = odatalayer.ErrorStr

            'libera la instancia del objeto
            odatalayer = Nothing

        End If

        _SeleccionaExistencia = ds

    End Function

    Private Function _CuentaEstadoCalidad(ByVal EdoCal As String) As Double

        Dim _SQL As String 'Define la variable que contiene el Query
        Dim ods As DataSet 'Define objeto DataSet
        Dim odt As DataTable 'Define objeto Datatable
        Dim odl As Object 'Define objeto que contendrá la conexion con la base de datos
        Dim _result As Double = 0

        'Obtiene la instancia de datalayer
        odl = TipoDB("strConnSQL")
        _SQL = "SELECT Count(*) AS nRegistros" 'Define la consulta para contar los cambios del estado de calidad
        _SQL &= " FROM CambiosCalidad"
        _SQL &= " WHERE IDEstadoCalidadOrigen = '" & Replace(EdoCal, "'", "''") & "'"

        ods = odl.SeleccionaDB(_SQL, "CambioCalidad") 'ejecuta la consulta

        If Not odl.err Then 'sino hubiera error

            odt = ods.Tables(0) 'Establece la tabla con los resultados del query
            'obtiene el número de registros
            With odt
                If .Rows.Count > 0 Then
                    ' A null count becomes 0 because Nothing converts to 0 for a Double.
                    _result = IIf(.Rows(0).IsNull("nRegistros"), Nothing, .Rows(0).Item("nRegistros"))
                End If
            End With
        Else
            _Err = odl.Err
            _ErrorStr = odl.ErrorStr
        End If

        If Not ods Is Nothing Then 'Limpia el objeto DataSet
            ods.Dispose()
            ods = Nothing
        End If
        If Not odt Is Nothing Then 'Limpia el objeto datatable
            odt.Dispose()
            odt = Nothing
        End If
        Return _result

    End Function

    Private Function _usuarioBodega() As Boolean
        'Obtiene la bodega asignada a cada usuario
        Dim _idUsuario As String
        Dim _odUsuarioBodegaCompania As UsuarioBodegaCompania_Class
        Dim _dsUsuarioBodegaCompania As DataSet

        'Obtiene el usuario que ingreso al sistema
        _idUsuario = User.Identity.Name

        _odUsuarioBodegaCompania = New UsuarioBodegaCompania_Class
        _odUsuarioBodegaCompania.IDUsuario = _idUsuario
        _dsUsuarioBodegaCompania = _odUsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        'checa si no hubo bronca y si hay registros
        If Not _odUsuarioBodegaCompania.Err AndAlso _dsUsuarioBodegaCompania.Tables(0).Rows.Count > 0 Then

            ' Only the first warehouse is shown when the user has several.
            txtIDBodega.Text = _dsUsuarioBodegaCompania.Tables(0).Rows(0)("IDBodega")
            txtNombreBodega.Text = _dsUsuarioBodegaCompania.Tables(0).Rows(0)("Nombre")
        End If

        If Not _dsUsuarioBodegaCompania Is Nothing Then
            _dsUsuarioBodegaCompania.Dispose()
            _dsUsuarioBodegaCompania = Nothing
        End If

    End Function

    Private Sub InicializaForma()
        'Establece los controles en la pagina

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

    End Sub

End Class
