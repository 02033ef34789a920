' A page that lists containers waiting for location confirmation (task type PorConfirmarUbicacion)
' for one warehouse and company, and lets the user tick rows to confirm them. Page_Load checks
' permissions on every request. On the first load it restores this user's saved filter values for
' the page and, when a warehouse is set, fills the grid. The filter button, column sorting and a
' successful confirmation all go through AplicaFiltro to one of two refreshGrid overloads. Those
' query Contenedor_Class and, after a successful bind, save the filters again. Sort state survives
' postbacks in ViewState and lblSort.
Imports System.Data
Imports System.Web.UI.WebControls
Public Class con_ConfirmacionUbicacion
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These values go to Contenedor_Class.IDTipoTarea; only PorConfirmarUbicacion is used on this
    ''' page.
    ''' </summary>
    Private Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
    End Enum

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentoReferencia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteInterno As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConjunto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDocumentoReferencia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLoteInterno As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdContenedor As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConfirmaUbicacion As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Each value is keyed by the user name in lblUsuario plus the page path and a suffix, matching
    ''' the keys ObtieneValores reads. IDCompania is written here but ObtieneValores does not read
    ''' it back; the company comes from Session instead.
    ''' </summary>
    Private Sub EscribeValores()
        Dim oParametros As VariablesPC_Class = New VariablesPC_Class

        oParametros.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        oParametros.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        oParametros.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        oParametros.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso", txtDocumentoIngreso.Text)
        oParametros.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        oParametros.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        oParametros.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".LoteInterno", txtLoteInterno.Text)
        oParametros.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDContenedorFiltro", txtIDContenedor.Text)

        ' Err is checked once, after all eight writes, so any failure shows one generic message.
        If oParametros.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the grid with the current filters. It uses the sort saved in ViewState by the
    ''' other overload, or Con.IDContenedor ASC when no column has been sorted yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oGrid As Contenedor_Class = New Contenedor_Class()
        Dim ds As DataSet

        oGrid.IDBodega = txtIDBodega.Text

        ' In VB a string compared with Nothing is compared as an empty string, so a blank box
        ' leaves that filter property unset rather than filtering on "".
        If txtIDConjunto.Text <> Nothing Then
            oGrid.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If txtIDContenedor.Text <> Nothing Then
            oGrid.IDContenedor = Trim(txtIDContenedor.Text)
        End If
        If txtDocumentoIngreso.Text <> Nothing Then
            oGrid.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If txtIDProducto.Text <> Nothing Then
            oGrid.IDProducto = txtIDProducto.Text.Trim
        End If
        If txtIDUbicacion.Text <> Nothing Then
            ' IDUbicacion is passed as typed, without the Trim applied to the other filters.
            oGrid.IDUbicacion = txtIDUbicacion.Text
        End If
        If txtLoteInterno.Text <> Nothing Then
            oGrid.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        oGrid.IDCompania = txtIDCompania.Text

        oGrid.IDTipoTarea = TipoTarea.PorConfirmarUbicacion

        oGrid.CampoOrdena = "Con.IDContenedor"
        oGrid.TipoOrdena = "ASC"
        ' ViewState holds a sort only after a column header click, so the filter button and the
        ' reload after confirmation keep the user's chosen order.
        If ViewState("CampoOrdena") IsNot Nothing Then
            oGrid.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oGrid.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' On error the grid keeps whatever it showed before, and the filter values are not saved.
        ds = oGrid.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)
        If oGrid.Err Then
            Common_Class.DisplayError(Me, oGrid.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()
            EscribeValores()
        End If
        oGrid = Nothing
    End Sub

    ''' <summary>
    ''' Actualiza el grid usando un campo para ordenar los datos
    ''' </summary>
    ''' <param name="_CampoOrdena">Campo por el cual el grid se ordenara</param>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oGrid As Contenedor_Class = New Contenedor_Class()
        Dim ds As DataSet

        ' Maps the grid's sort expressions to qualified column names (Con. or C. prefixes) for the
        ' query. Any other expression is passed through unchanged.
        Select Case _CampoOrdena
            Case "IDContenedor"
                oGrid.CampoOrdena = "Con.IDContenedor"
            Case "IDTipoContenedor"
                oGrid.CampoOrdena = "Con.IDTipoContenedor"
            Case "IDUbicacion"
                oGrid.CampoOrdena = "C.IDUbicacion"
            Case Else
                oGrid.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort remembers the last raw sort expression, so clicking the same header twice
        ' toggles the order. For example, clicking IDUbicacion gives ASC and sets lblSort to
        ' "IDUbicacion". A second click clears lblSort and gives DESC, and a third gives ASC
        ' again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oGrid.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oGrid.TipoOrdena = "ASC"
        End If
        ' Stored so that later calls to the parameterless refreshGrid reuse this column and
        ' direction.
        ViewState("CampoOrdena") = oGrid.CampoOrdena
        ViewState("TipoOrdena") = oGrid.TipoOrdena

        oGrid.IDBodega = txtIDBodega.Text

        If txtIDConjunto.Text <> Nothing Then
            oGrid.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If txtIDContenedor.Text <> Nothing Then
            oGrid.IDContenedor = Trim(txtIDContenedor.Text)
        End If
        If txtDocumentoIngreso.Text <> Nothing Then
            oGrid.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If txtIDProducto.Text <> Nothing Then
            oGrid.IDProducto = txtIDProducto.Text.Trim
        End If
        If txtIDUbicacion.Text <> Nothing Then
            oGrid.IDUbicacion = txtIDUbicacion.Text
        End If
        If txtLoteInterno.Text <> Nothing Then
            oGrid.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        oGrid.IDCompania = txtIDCompania.Text

        oGrid.IDTipoTarea = TipoTarea.PorConfirmarUbicacion

        ds = oGrid.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)
        If oGrid.Err Then
            Common_Class.DisplayError(Me, oGrid.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()
            EscribeValores()
        End If
        oGrid = Nothing
    End Sub

    ''' <summary>
    ''' Aplica un filtro en la tabla tarea
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        ' Display names are refreshed from the IDs before querying, so they match the filter even
        ' after the user edits the ID boxes.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If

        If txtIDProducto.Text.Trim <> Nothing Then
            ' The product name is looked up by company plus trimmed product ID, so it depends on
            ' txtIDCompania already being filled from Session.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        ' An empty sort expression also counts as Nothing here, so it keeps the last column sort.
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If
    End Sub

    ''' <summary>
    ''' Confirma la ubicacion de un contenedor
    ''' </summary>
    ''' <param name="_IDConjunto">Identificador del conjunto en el cual se confirmara la ubicacion</param>
    ''' <returns>Regresa True en caso de exito, en caso de error regresa False</returns>
    Private Function Confirmacion(ByVal _IDConjunto As String) As Boolean
        ' Confirms one set through ConfirmaUbica_Class, passing the authenticated user name and
        ' the session role. On failure the error is shown here, so callers only need the Boolean.
        Dim oConfirmacion As ConfirmaUbica_Class = New ConfirmaUbica_Class()
        Dim Usuario As String = Me.User.Identity.Name
        Dim Rol As Integer = Session("Rol")

        oConfirmacion.ConfirmaUbicacion(_IDConjunto, Usuario, Rol, 0)

        If oConfirmacion.Err Then
            Common_Class.DisplayError(Me, oConfirmacion.ErrorStr, False)
            oConfirmacion = Nothing
            Return False
        End If

        oConfirmacion = Nothing
        Return True
    End Function

#Region " Variables de pantalla "
    ''' <summary>
    ''' Must run after lblUsuario is filled, because its keys include the user name. Page_Load sets
    ''' the label before calling InicializaForma for that reason.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim oParametros As VariablesPC_Class = New VariablesPC_Class

        Me.txtIDBodega.Text = oParametros.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        Me.txtIDConjunto.Text = oParametros.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
        Me.txtDocumentoIngreso.Text = oParametros.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso")
        Me.txtIDProducto.Text = oParametros.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        Me.txtIDUbicacion.Text = oParametros.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        Me.txtLoteInterno.Text = oParametros.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".LoteInterno")
        Me.txtIDContenedor.Text = oParametros.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDContenedorFiltro")

        oParametros = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Inicializa los valores de los controles en la forma
    ''' </summary>
    Private Sub InicializaForma()
        ' The company always comes from the session, not from the saved page values.
        Me.txtIDCompania.Text = Session("Cia")
        Me.txtNombreCompania.Text = Session("CiaDesc")

        ObtieneValores()
        ' Without a saved warehouse the grid stays empty until the user applies a filter.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
            End If

            AplicaFiltro()
        End If
    End Sub

    ''' <summary>
    ''' Valida que el usuario tenga permiso de acceso a este web form
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As Seguridad_Class = New Seguridad_Class()
        ' On postbacks the cookie is removed before access is validated again.
        If Page.IsPostBack = True Then
            oSeguridad.EliminaCookie(Page)
        End If
        If oSeguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 2, 47, 5) = False Then
            ' Response.Redirect with only a URL ends the current response, so the rest of the page
            ' does not run for a denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Procedimiento que se ejecuta al cargar el controlador de pagina
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, before any form initialisation or event handler.
        ValidaPermisos()

        If Page.IsPostBack = False Then
            ' lblUsuario keeps its text across postbacks through view state, so it is only set on
            ' the first load.
            lblUsuario.Text = User.Identity.Name
            InicializaForma()

            ' Both the set and container boxes get the length rule for the session's company,
            ' once, on the first load.
            Common_Class.LongitudTextConjunto(Session("Cia"), Me.txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), Me.txtIDContenedor)

        End If
    End Sub

    ''' <summary>
    ''' Procedimiento que se activa al hacer un click en el boton de Aplica filtro
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Procedimiento que se activa al hacer un sortpageCommand
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after all data rows, so Items.Count at this point equals the
                ' number of rows bound to the grid.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Procedimiento que se activa al hacer un click en el boton de ConfirmaUbicacion
    ''' </summary>
    Private Sub cmdConfirmaUbicacion_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirmaUbicacion.ServerClick

        ' Walks every grid row. The row's checkbox is taken as the second control of the last
        ' column, and the set ID comes from the first cell's text.
        Dim item As Long = DGDatos.Items.Count
        Dim indice As Long
        Dim IDConjunto As String
        Dim ConfirmoTodos As Boolean = False
        Dim Seleccionado As Boolean = False
        For indice = 0 To item - 1
            If CType(DGDatos.Items(indice).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked = True Then
                Seleccionado = True
                IDConjunto = DGDatos.Items(indice).Cells(0).Text
                ' ConfirmoTodos holds the result of the latest call, and the loop stops at the
                ' first failure. So it is True only when every checked row before the exit was
                ' confirmed. Rows confirmed before a failure stay confirmed.
                ConfirmoTodos = Confirmacion(IDConjunto)
                If ConfirmoTodos = False Then
                    Exit For
                End If
            End If
        Next indice

        ' When a confirmation fails, Confirmacion has already shown the error, so no further
        ' message is given and the grid is not reloaded.
        If Seleccionado Then
            If ConfirmoTodos Then
                ' After success the grid is reloaded, keeping the last column sort.
                AplicaFiltro()
                Common_Class.DisplayMsg(Me, "Confirmacion de ubicacion", "Confirmacion de ubicacion completado con exito", False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Confirmacion de ubicacion", "Seleccionar al menos un contenedor", False)
        End If
    End Sub

End Class
