Option Explicit On

Imports System.Web.UI.WebControls
Public Class doc_DoctosEntrada
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNew As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodegaID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Interfaz()
        'Esta funcion genera los archivos de interfaz predeterminada

        Dim interConf As New Interfaz_Class

        interConf.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.CatalogoDestinoImportacion, "", Nothing)

        interConf.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.CatalogoOrigenImportacion, "", Nothing)

        interConf.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.CatalogoProductoImportacion, "", Nothing)

        interConf.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "", Nothing)

    End Sub

    Private Sub EscribeValores()
        'Esta funcion Escribe las variables de la pagina
        Dim Variable_Class As New VariablesPC_Class

        ' The key is the page path plus ".IDBodega", the same key that ObtieneValores reads back.
        Variable_Class.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega", Me.txtBodegaID.Text)

        If Variable_Class.Err Then
            'Si hubo un error al escribir las variables 
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    Private Sub Grid(ByVal _DocumentoIngreso As DocumentoIngreso_Class)
        Dim DataSet As DataSet

        'Esta funcion despliega la información del grid
        _DocumentoIngreso.IDBodega = Me.txtBodegaID.Text
        _DocumentoIngreso.IDCompania = Session("Cia")

        'Valida el control de Busqueda que no este Vacio
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            'Obtiene el dataset para llenar el grid
            DataSet = _DocumentoIngreso.Selecciona
        Else
            ' SelectedIndex is used as a position, so the order of the combo filled by
            ' ComboBusqueda must match what ComboSeleccion expects.
            _DocumentoIngreso.CampoBusca = _DocumentoIngreso.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            _DocumentoIngreso.ValorBusca = Trim(Me.txtBusqueda.Text)

            'Obtiene el recordset para llenar el grid
            DataSet = _DocumentoIngreso.SeleccionaBusca
        End If

        If _DocumentoIngreso.Err Then
            'Si hubo un error al obtener el recordset
            Common_Class.DisplayError(Me, _DocumentoIngreso.ErrorStr, False)
        Else
            'Asigna el frm de datos al datagrid
            Me.DGDatos.DataSource = DataSet
            ' DataBind throws when CurrentPageIndex is beyond the last page, for example after a
            ' search returns fewer rows. The catch goes back to page 0 and binds again.
            Try
                Me.chkPaginacion.Enabled = True
                'Selecciona y enlaza el datagrid
                Me.DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' The warehouse and paging preferences are saved only when rows are shown. An
                ' empty result unbinds the grid instead.
                If Me.DGDatos.Items.Count > 0 Then
                    Me.EscribeValores()

                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        ' The DataSet is disposed only after DataBind has run on it.
        If Not DataSet Is Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If
    End Sub

    Private Sub refreshGrid()
        'Esta funcion carga los datos al grid
        Dim DocumentoIngreso_Class As New DocumentoIngreso_Class

        DocumentoIngreso_Class.CampoOrdena = "IDDocumentoIngreso"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = DocumentoIngreso_Class.CampoOrdena
        DocumentoIngreso_Class.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            DocumentoIngreso_Class.CampoOrdena = CStr(ViewState("CampoOrdena"))
            DocumentoIngreso_Class.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'Llena el grid
        Me.Grid(DocumentoIngreso_Class)

        DocumentoIngreso_Class = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        'Esta funcion carga los datos al grid
        Dim DocumentoIngreso_Class As New DocumentoIngreso_Class

        ' These four sort keys are sent with the DI. prefix; any other expression is passed to
        ' CampoOrdena as given.
        Select Case _CampoOrdena
            Case "IDBodega"
                DocumentoIngreso_Class.CampoOrdena = "DI.IDBodega"
            Case "IDTipoIngreso"
                DocumentoIngreso_Class.CampoOrdena = "DI.IDTipoIngreso"
            Case "IDEstadoIngreso"
                DocumentoIngreso_Class.CampoOrdena = "DI.IDEstadoIngreso"
            Case "IDOrigen"
                DocumentoIngreso_Class.CampoOrdena = "DI.IDOrigen"
            Case Else
                DocumentoIngreso_Class.CampoOrdena = _CampoOrdena
        End Select

        'Invierte la Preferencia del Ordenamiento
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            DocumentoIngreso_Class.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            DocumentoIngreso_Class.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = DocumentoIngreso_Class.CampoOrdena
        ViewState("TipoOrdena") = DocumentoIngreso_Class.TipoOrdena

        'Llena el grid
        Me.Grid(DocumentoIngreso_Class)

        DocumentoIngreso_Class = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        'Esta funcion inicializa el control de la paginacion
        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)

        ' AllowPaging follows the saved preference that IniciaPaginacion loaded into the checkbox.
        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        'Esta funcion inicializa los campos 
        Dim DocumentoIngreso_Class As New DocumentoIngreso_Class

        DocumentoIngreso_Class.ComboBusqueda(Me.ddlBusqueda)
        If DocumentoIngreso_Class.Err Then
            'Si hubo un error al llenar el combo de busqueda
            Common_Class.DisplayError(Me, DocumentoIngreso_Class.ErrorStr, False)
        Else
            'Inicializa las variables de la busqueda
            Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)

            'Inicializa la paginacion
            Me.InicializaPaginacion()
        End If

        DocumentoIngreso_Class = Nothing
    End Sub

    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        ' The grid is bound only when a warehouse ID is present. Otherwise only the description is
        ' cleared and the grid keeps its previous state.
        If Me.txtBodegaID.Text <> Nothing Then
            Me.txtBodegaDesc.Text = Bodega_Class.readIndex(Me.txtBodegaID.Text)

            If _CampoOrdena = Nothing Then
                Me.refreshGrid()
            Else
                Me.refreshGrid(_CampoOrdena)
            End If
        Else
            Me.txtBodegaDesc.Text = Nothing
        End If
    End Sub

    Private Sub ObtieneValores()
        'Esta funcion obtine las variables de la pagina
        Dim Variable_Class As New VariablesPC_Class

        Me.txtBodegaID.Text = Variable_Class.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega")
        If Me.txtBodegaID.Text = Nothing Then
            Me.txtBodegaID.Text = 1
        End If

        Variable_Class = Nothing
    End Sub

    Private Sub InicializaForma()
        'Esta funcion obtine las variables y aplica el filtro

        Me.ObtieneValores()

        Me.AplicaFiltro()
    End Sub

    Private Sub ValidaPermisos()
        'Esta funcion Valida los permisos de rol
        Dim Seguridad_Class As New Seguridad_Class

        If Me.Page.IsPostBack Then
            'Si se trata de una actualizacion al Grid, esto porque ya tiene los datos iniciales, 
            'se eliminan los controles de la cookie que almacena su estatus
            Seguridad_Class.EliminaCookie(Me.Page)
        End If

        'Revisar si el usuario tiene permiso de ver la forma
        If Not Seguridad_Class.Valida(Me.User.Identity.Name, CInt(Session("Rol")), Modulo.Documentacion, 2, LinksCelsius.DocumentoIngreso) Then
            'Redireccionar a la pagina de acceso negado
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Revisar si el usuario tiene permisos de escritura
            Me.cmdNew.Visible = Seguridad_Class.Valida(Me.User.Identity.Name, CInt(Session("Rol")), Modulo.Documentacion, 2, LinksCelsius.DocumentoIngreso, 2)

        End If

        Seguridad_Class = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Seguridad
        Me.ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            ' lblUsuario is set only on the first load. Later postbacks depend on its view state
            ' for the keys used to save preferences.
            Me.lblUsuario.Text = Me.User.Identity.Name

            ' The search combo and AllowPaging must be set before InicializaForma binds the grid,
            ' because Grid reads ddlBusqueda and the paging state.
            Me.IniciaCamposGrid()

            Me.InicializaForma()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        'Esta funcion ordena el Grid de acuerdo a la columna seleccionada
        Me.AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        'Cambia el indice de la pagina
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex

        Me.AplicaFiltro()
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The form is refreshed only if the search preference was saved.
        If Common_Class.EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            'Actualiza la forma
            Me.AplicaFiltro()
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the data rows, so this counts the rows on the current
                ' page only, not the whole result, when paging is on.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not Me.chkPaginacion.Checked Then
            ' AllowPaging must change before AplicaFiltro binds the grid again.
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If

        Me.AplicaFiltro()
    End Sub

End Class
