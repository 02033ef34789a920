' Web Forms page that lists a warehouse's containers with no pending movement, filtered by set,
' container, entry document, product, location and internal lot, and moves a selected container to
' a destination location. Every request first passes the permission check. The first request
' restores the user's saved filters and loads the grid only if a warehouse was saved. Filter, sort
' and a successful transfer all reload through Recupera, which refreshes the lookup names and then
' calls a refreshGrid overload. The sort column and direction live in ViewState and lblSort, and
' each successful bind saves the filters per user and page path for the next visit.
Imports System.Data.SqlClient
Imports System.Web.HttpRequest
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.SessionState
Public Class con_TraspasoContenedor
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente método
    'No se debe modificar con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método.
        InitializeComponent()
    End Sub

#End Region

#Region "Constantes"
    ''' <summary>
    ''' Task type sent with every query as IDTipoTarea; the shown code only ever uses
    ''' PorAsignarUbicacion.
    ''' </summary>
    Private Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
    End Enum
#End Region

#Region "Rutinas"

    ''' <summary>
    ''' Each filter is stored under the page's absolute path plus "." and the field name, keyed by
    ''' the user in lblUsuario. It runs only after a successful bind, so a failed query leaves the
    ''' saved filters as they were. ObtieneValores reads back every key except IDCompania, which
    ''' InicializaForma takes from Session instead.
    ''' </summary>
    Private Sub EscribeValores()
        Dim lVar_Class As New LORSANIX.VariablesPC_Class
        lVar_Class.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        lVar_Class.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        lVar_Class.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        lVar_Class.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso", txtDocumentoIngreso.Text)
        lVar_Class.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        lVar_Class.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        lVar_Class.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".LoteInterno", txtLoteInterno.Text)
        lVar_Class.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDContenedorFiltro", txtIDContenedor.Text)

        ' Err is checked only once, after all eight writes, so a single generic message covers any
        ' of them.
        If lVar_Class.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the grid without changing the sort: it uses the last column stored in ViewState, or
    ''' the container ascending when none has been chosen yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Cont_Class As New LORSANIX.Contenedor_Class
        Dim Ds As DataSet

        Cont_Class.IDBodega = txtIDBodega.Text

        ' In VB a String compared with Nothing is compared with "", so blank boxes leave the
        ' filter unset; a box holding only spaces still passes and is sent trimmed to "".
        If txtIDConjunto.Text <> Nothing Then
            Cont_Class.IDConjunto = Trim(txtIDConjunto.Text)
        End If

        If txtIDContenedor.Text <> Nothing Then
            Cont_Class.IDContenedor = Trim(txtIDContenedor.Text)
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            Cont_Class.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            Cont_Class.IDProducto = txtIDProducto.Text.Trim
        End If

        If txtIDUbicacion.Text <> Nothing Then
            Cont_Class.IDUbicacion = txtIDUbicacion.Text
        End If

        If txtLoteInterno.Text <> Nothing Then
            Cont_Class.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        Cont_Class.IDCompania = txtIDCompania.Text

        ' Always asks for task type 2 together with the SeleccionaSinMovimientoPendiente option.
        Cont_Class.IDTipoTarea = TipoTarea.PorAsignarUbicacion

        Cont_Class.CampoOrdena = "Con.IDContenedor"
        Cont_Class.TipoOrdena = "ASC"
        ' ViewState holds the already mapped column name, such as "Con.IDContenedor", so it can be
        ' passed back unchanged.
        If ViewState("CampoOrdena") IsNot Nothing Then
            Cont_Class.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Cont_Class.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Ds = Cont_Class.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If Cont_Class.Err Then
            Call Common_Class.DisplayError(Me, Cont_Class.ErrorStr, False)
        Else
            DGDatos.DataSource = Ds
            DGDatos.DataBind()
            EscribeValores()
        End If
        Cont_Class = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a grid column and toggles the direction. Known sort expressions are mapped to
    ''' qualified column names and any other is passed as is. lblSort holds the expression last
    ''' sorted ascending: clicking "IDUbicacion" first gives C.IDUbicacion ASC, the next click gives
    ''' DESC and clears lblSort, and a third click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Cont_Class As New LORSANIX.Contenedor_Class
        Dim Ds As DataSet

        Select Case _CampoOrdena
            Case "IDContenedor"
                Cont_Class.CampoOrdena = "Con.IDContenedor"
            Case "IDTipoContenedor"
                Cont_Class.CampoOrdena = "Con.IDTipoContenedor"
            Case "IDUbicacion"
                Cont_Class.CampoOrdena = "C.IDUbicacion"
            Case Else
                Cont_Class.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Cont_Class.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Cont_Class.TipoOrdena = "ASC"
        End If
        ' Stored so later refreshes with no column, from the filter button or after a transfer,
        ' keep this order.
        ViewState("CampoOrdena") = Cont_Class.CampoOrdena
        ViewState("TipoOrdena") = Cont_Class.TipoOrdena

        Cont_Class.IDBodega = txtIDBodega.Text

        If txtIDConjunto.Text <> Nothing Then
            Cont_Class.IDConjunto = Trim(txtIDConjunto.Text)
        End If

        If txtIDContenedor.Text <> Nothing Then
            Cont_Class.IDContenedor = Trim(txtIDContenedor.Text)
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            Cont_Class.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            Cont_Class.IDProducto = txtIDProducto.Text.Trim
        End If

        If txtIDUbicacion.Text <> Nothing Then
            Cont_Class.IDUbicacion = txtIDUbicacion.Text
        End If

        If txtLoteInterno.Text <> Nothing Then
            Cont_Class.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        Cont_Class.IDCompania = txtIDCompania.Text

        Cont_Class.IDTipoTarea = TipoTarea.PorAsignarUbicacion

        Ds = Cont_Class.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If Cont_Class.Err Then
            Common_Class.DisplayError(Me, Cont_Class.ErrorStr, False)
        Else
            DGDatos.DataSource = Ds
            DGDatos.DataBind()
            EscribeValores()
        End If
        Cont_Class = Nothing
    End Sub


    ''' <summary>
    ''' Fills the warehouse and product names before reloading the grid, so they match the current
    ''' filters.
    ''' </summary>
    Private Sub Recupera(Optional ByVal _CampoOrdena As String = Nothing)

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If

        If txtIDProducto.Text.Trim <> Nothing Then
            ' Product names are looked up per company, so the company box must already be filled.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        ' An empty SortExpression also equals Nothing, so it keeps the last column sort (by
        ' container until one is chosen).
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If

    End Sub

    ''' <summary>
    ''' Restores the filter boxes saved by EscribeValores for this user and page path.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim lVar_Class As New LORSANIX.VariablesPC_Class
        txtIDBodega.Text = lVar_Class.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtIDConjunto.Text = lVar_Class.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
        txtDocumentoIngreso.Text = lVar_Class.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso")
        txtIDProducto.Text = lVar_Class.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        txtIDUbicacion.Text = lVar_Class.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        txtLoteInterno.Text = lVar_Class.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".LoteInterno")
        txtIDContenedor.Text = lVar_Class.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDContenedorFiltro")
        lVar_Class = Nothing
    End Sub

    ''' <summary>
    ''' Moves the container chosen in the grid, whose id is in txtIDContenedorTraspasar, to the
    ''' destination location inside the same warehouse, acting as the signed-in user with the role
    ''' from Session("Rol").
    ''' </summary>
    Private Sub Traspasar()

        Dim TS_Class As New Traspaso_Class

        Dim _IDContenedor, _Usuario As String
        Dim _IDBodega, _IDUbicacion As Long
        Dim _IDRol As Integer

        _IDContenedor = txtIDContenedorTraspasar.Text.Trim
        _Usuario = User.Identity.Name
        ' Checking both values first stops the implicit String-to-Long conversions below from
        ' throwing. For example, a destination of "12a" shows the message and nothing is sent.
        If Not IsNumeric(txtIDBodega.Text) OrElse Not IsNumeric(txtIDUbicacionDestino.Text) Then
            Common_Class.DisplayError(Me, "La bodega y la ubicacion destino deben ser numericas", False)
            Exit Sub
        End If
        _IDBodega = txtIDBodega.Text
        _IDUbicacion = txtIDUbicacionDestino.Text
        _IDRol = Session("Rol")

        TS_Class.TraspasoInterno(_IDContenedor, _Usuario, _IDBodega, _IDUbicacion, _IDRol)

        If TS_Class.Err Then
            Common_Class.DisplayError(Me, TS_Class.ErrorStr, False)
        Else
            ' Reloads with the current filters and saved sort before the success message is shown.
            Recupera()

            Common_Class.DisplayMsg(Me, "Traspaso de contenedor", "Traspaso completado con exito", False)
        End If

        TS_Class = Nothing

    End Sub

    ''' <summary>
    ''' Company comes from Session, and the other filters come from the saved values. Without a
    ''' saved warehouse the grid stays empty until the filter button is used.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        ObtieneValores()

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
            End If
            Recupera()
        End If
    End Sub

    ''' <summary>
    ''' On postbacks the security cookie is removed before validation. When Valida returns False,
    ''' the user is redirected, and Response.Redirect with one argument ends the request.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seg_Class As New Seguridad_Class

        If Page.IsPostBack Then
            Seg_Class.EliminaCookie(Page)
        End If

        If Seg_Class.Valida(User.Identity.Name, Session("Rol"), 1, Common_Class.ModulesList.Contenedor, Common_Class.Forms.con_TraspasoContenedor, Common_Class.PermisoTypes.Saltar) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        Seg_Class = Nothing
    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Permissions are checked on every request. lblUsuario is set only on the first request, and
    ''' later requests rely on it keeping its value across postbacks, because the saved-filter keys
    ''' use it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            ' Sets the allowed input length of the set and container boxes for the session's
            ' company.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call Recupera()
    End Sub

    ''' <summary>
    ''' The grid's SortExpression goes through Recupera, which picks the sorting overload. An empty
    ''' expression falls back to the plain refresh.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Recupera(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Takes the container id from the selected row's first cell and enables the transfer button.
    ''' The id is read again by Traspasar when the button is clicked.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        cmdTraspasar.Disabled = False
        txtIDContenedorTraspasar.Text = DGDatos.SelectedItem.Cells(0).Text
    End Sub

    ''' <summary>
    ''' The footer is bound after all item rows, so Items.Count then holds the number of rows bound
    ''' on this page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Runs the transfer for the container currently in txtIDContenedorTraspasar.
    ''' </summary>
    Private Sub cmdTraspasar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTraspasar.ServerClick
        Traspasar()
    End Sub

#End Region

End Class
