Imports System.Web.UI.WebControls

Partial Class sld_SurtidoProductoSeleccionado
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No debe eliminarlo o moverlo.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub EscribeValores()

        Dim _VariablesPC As New VariablesPC_Class
        ' These keys must match the ones read in ObtieneValores.
        _VariablesPC.Escribe(lblUsuario.Text, _
        Me.Page.Request.Url.AbsolutePath.ToString() & ".IDBodega", CStr(txtBodegaID.Text))

        _VariablesPC.Escribe(lblUsuario.Text, _
        Me.Page.Request.Url.AbsolutePath.ToString() & ".IDEquipo", CStr(txtIDEquipo.Text))

        If _VariablesPC.Err Then

            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        Else


        End If

    End Sub

    Private Sub Grid(ByVal _DocumentoSalida As DocumentoSalida_Class)

        Dim dsTemp As DataSet

        _DocumentoSalida.IDBodega = txtBodegaID.Text
        _DocumentoSalida.IDCompania = Session("Cia")
        ' The equipment filter applies only when an ID was typed. AplicaFiltro has already
        ' checked that it is numeric.
        If Not CStr(txtIDEquipo.Text) = Nothing Then
            _DocumentoSalida.IDEquipo = CInt(txtIDEquipo.Text)
        End If


        If Trim(txtBusqueda.Text) <> Nothing Then
            ' ComboSeleccion is looked up by the dropdown's position, so the order of the dropdown
            ' items must match it.
            _DocumentoSalida.CampoBusca = _DocumentoSalida.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _DocumentoSalida.ValorBusca = Trim(txtBusqueda.Text)
        End If

        dsTemp = _DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosEnEmbarqueSinCerrarConEquipo)

        If _DocumentoSalida.Err Then
            DisplayError(Me, _DocumentoSalida.ErrorStr, False)
            ' On error the grid is not bound again and keeps its previous rows. The jump still
            ' reaches the cleanup of dsTemp.
            GoTo lSalida
        End If

        DGDatos.DataSource = dsTemp
        Try

            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Catch ex As Exception

            ' DataBind throws when CurrentPageIndex is past the last page, e.g. page 5 was shown
            ' and a new filter leaves 2 pages. Going back to page 0 and binding again recovers
            ' from that.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Finally

            ' Search values and the paging choice are saved only when rows came back, so an empty
            ' result never replaces what was last remembered.
            If DGDatos.Items.Count > 0 Then

                EscribeValores()
                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
            Else

                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If

        End Try

lSalida:
        If Not dsTemp Is Nothing Then
            dsTemp.Dispose()
            dsTemp = Nothing
        End If

    End Sub

    Private Sub refreshGrid()

        Dim _DocumentoSalida As New DocumentoSalida_Class

        '- Aplica un filtro para que se vea la información
        '  del proveedor seleccionado.

        _DocumentoSalida.CampoOrdena = "DS.IDDocumentoSalida"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DocumentoSalida.CampoOrdena
        _DocumentoSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DocumentoSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DocumentoSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_DocumentoSalida)

        _DocumentoSalida = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim _DocumentoSalida As New DocumentoSalida_Class
        Dim dsTemp As DataSet


        '- Si se modificó algun campo dificil de acceder
        '  por su dependencia (por ejemplo, el Nombre del
        '  Cliente en lugar del ID del Cliente), se reasigna
        '  la palabra que se ponga en _CampoOrdena a la
        '  instrucción para ordenar.

        Select Case _CampoOrdena

            Case "IDBodega"
                _DocumentoSalida.CampoOrdena = "DS.IDBodega"

            Case "IDTipoSalida"
                _DocumentoSalida.CampoOrdena = "DS.IDTipoSalida"

            Case "IDDestino"
                _DocumentoSalida.CampoOrdena = "DS.IDDestino"

            Case Else
                _DocumentoSalida.CampoOrdena = _CampoOrdena

        End Select


        '- Guarda el campo por el cual se ordena, para que
        '  la próxima vez, se ordene en el sentido opuesto.

        If _CampoOrdena = lblSort.Text Then

            lblSort.Text = Nothing
            _DocumentoSalida.TipoOrdena = "DESC"

        Else

            lblSort.Text = _CampoOrdena
            _DocumentoSalida.TipoOrdena = "ASC"

        End If
        ViewState("CampoOrdena") = _DocumentoSalida.CampoOrdena
        ViewState("TipoOrdena") = _DocumentoSalida.TipoOrdena

        Grid(_DocumentoSalida)

        _DocumentoSalida = Nothing

        If Not dsTemp Is Nothing Then
            dsTemp.Dispose()
            dsTemp = Nothing
        End If

    End Sub

    Private Sub InicializaPaginacion()

        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    Private Sub IniciaCamposGrid()

        Dim _DocumentoSalida As New DocumentoSalida_Class

        ' The dropdown must be filled before IniciaBusqueda restores the saved choice into it. On
        ' error, paging is not initialised.
        _DocumentoSalida.ComboBusqueda(ddlBusqueda)

        If _DocumentoSalida.Err Then
            DisplayError(Me, _DocumentoSalida.ErrorStr, False)
            Exit Sub
        End If

        IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)

        InicializaPaginacion()

        _DocumentoSalida = Nothing

    End Sub

    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        ' With no warehouse the grid is not refreshed. Equipment is looked up only when a
        ' warehouse is given.
        If CStr(txtBodegaID.Text) <> Nothing Then
            Dim _IDBodega As Long
            Try
                _IDBodega = CLng(txtBodegaID.Text)
            Catch exBodega As Exception
                DisplayError(Me, "La bodega debe ser numerica", False)
                Exit Sub
            End Try
            txtBodegaDesc.Text = Bodega_Class.readIndex(_IDBodega)
            If CStr(txtIDEquipo.Text) <> Nothing Then
                Dim _IDEquipo As Integer
                Try
                    _IDEquipo = CInt(txtIDEquipo.Text)
                Catch exEquipo As Exception
                    DisplayError(Me, "El equipo debe ser un valor numérico", False)
                    Exit Sub
                End Try

                txtNombreEquipo.Text = Equipo_Class.readIndex(CStr(_IDEquipo))
            Else
                txtNombreEquipo.Text = Nothing
            End If

            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            txtBodegaDesc.Text = Nothing
        End If

    End Sub

    Private Sub ObtieneValores()

        Dim _variablesPC As New VariablesPC_Class
        Dim _IDBodega As String
        Dim _IDEquipo As String

        _IDBodega = _variablesPC.ObtieneValor(lblUsuario.Text, _
            Me.Page.Request.Url.AbsolutePath.ToString() & ".IDBodega")
        txtBodegaID.Text = _IDBodega
        _IDEquipo = _variablesPC.ObtieneValor(lblUsuario.Text, _
                Me.Page.Request.Url.AbsolutePath.ToString() & ".IDEquipo")
        txtIDEquipo.Text = _IDEquipo

        _variablesPC = Nothing
    End Sub

    Private Sub InicializaForma()
        ' Saved warehouse and equipment must be loaded first so that the first listing uses them.
        ObtieneValores()

        AplicaFiltro()
    End Sub


    Private Sub ValidaPermisos()

        Dim seg As Seguridad_Class

        seg = New Seguridad_Class

        ' On a postback the cookie is removed before validating. The check runs on every request,
        ' before any data is read.
        If Page.IsPostBack = True Then
            seg.EliminaCookie(Me.Page)
        End If

        '- Se hace la validación. Para esto, es necesario
        '  que tengan el MISMO NOMBRE la página aspx, el
        '  control <input type=hidden> en esta página y
        '  el objeto en el menú.

        If seg.Valida(User.Identity.Name, Session("Rol"), 1, 2, 56) = False Then
            ' Response.Redirect ends the request here, so nothing below runs for a user without
            ' access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        seg = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '-  Valida que se tenga acceso a esta página.
        '   Esto debe hacerse en cada página que se
        '   desarrolle, verificando que aquí se tenga
        '   el ID del aplicativo a validar.
        '   El usuario se redirecciona a otra página
        '   si no tiene acceso a esta, en el mismo
        '   folder  donde se aloja el área que se
        '   está validando, y con el nombre de:
        '
        '       prs_InvalidAccess.aspx
        '
        ValidaPermisos()


        If Not Page.IsPostBack Then

            ' Set only on the first load. Every saved value is keyed by this text together with
            ' the page path.
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()
            InicializaForma()

        End If

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Rebinding without a field keeps the last column sort.
        AplicaFiltro()
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), _
        ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            ' Filters again only when the search was saved.
            AplicaFiltro()
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the rows, so this counts only the rows on the current
                ' page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()

        End Select

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If chkPaginacion.Checked = False Then
            ' AllowPaging must be set before rebinding for the change to show.
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()

    End Sub

End Class
