' An ASP.NET Web Forms page that lists containers whose task type is PorAsignarUbicacion and
' assigns a location to the rows the user checks. On the first load it checks permissions and
' restores the user's saved filter values for this page path. If a warehouse is among the saved
' values, it runs the query. AplicaFiltro fills in the warehouse and product names and then calls
' one of the two refreshGrid overloads, which query Contenedor_Class, bind DGDatos and save the
' filters. Sort state lives in ViewState and lblSort, so later filter runs keep the last column
' order.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class con_AsignacionUbicacion
    Inherits System.Web.UI.Page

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

    ''' <summary>
    ''' The enum value is passed to Contenedor_Class as IDTipoTarea; this page only ever sends
    ''' PorAsignarUbicacion (2).
    ''' </summary>
    Private Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
    End Enum

    ''' <summary>
    ''' Saves each filter box for the user in lblUsuario, under the page path plus a suffix. The
    ''' suffixes must match those read in ObtieneValores. IDCompania is written here but not read
    ''' back, because InicializaForma takes the company from the session.
    ''' </summary>
    Private Sub EscribeValores()

        Dim objVariables As New VariablesPC_Class
        'Guarda los valores de filtro
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso", txtDocumentoIngreso.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".LoteInterno", txtLoteInterno.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDContenedorFiltro", txtIDContenedor.Text)
        ' Err is checked once after all eight writes, so any number of failures shows a single
        ' message.
        If objVariables.Err = True Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Query with the current filters and no new sort: it uses the sort kept in ViewState, or
    ''' Con.IDContenedor ASC if no column has been sorted yet.
    ''' </summary>
    Private Sub refreshGrid()

        Dim objContenedor As New Contenedor_Class
        Dim Ds As DataSet

        objContenedor.IDBodega = txtIDBodega.Text
        ' In VB an empty string compares equal to Nothing, so a blank box leaves that filter
        ' property unset rather than set to an empty string.
        If Not txtIDConjunto.Text = Nothing Then
            objContenedor.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If Not txtIDContenedor.Text = Nothing Then
            objContenedor.IDContenedor = Trim(txtIDContenedor.Text)
        End If
        If Not txtDocumentoIngreso.Text = Nothing Then
            objContenedor.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If Not txtIDProducto.Text = Nothing Then
            objContenedor.IDProducto = txtIDProducto.Text.Trim
        End If
        If Not txtIDUbicacion.Text = Nothing Then
            objContenedor.IDUbicacion = txtIDUbicacion.Text
        End If
        If Not txtLoteInterno.Text = Nothing Then
            objContenedor.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        objContenedor.IDCompania = txtIDCompania.Text
        objContenedor.IDTipoTarea = TipoTarea.PorAsignarUbicacion
        objContenedor.CampoOrdena = "Con.IDContenedor"
        objContenedor.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objContenedor.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objContenedor.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' EscribeValores runs only on success, so the filters from a failed query are not saved.
        Ds = objContenedor.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)
        If objContenedor.Err Then
            DisplayError(Me, objContenedor.ErrorStr, False)
        Else
            DGDatos.DataSource = Ds
            DGDatos.DataBind()
            EscribeValores()
        End If
        objContenedor = Nothing
    End Sub

    ''' <summary>
    ''' Column-sort variant: maps the grid's sort expression to a table-qualified column, and any
    ''' other expression is passed through as is.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim objContenedor As New Contenedor_Class
        Dim Ds As DataSet

        Select Case _CampoOrdena
            Case "IDContenedor"
                objContenedor.CampoOrdena = "Con.IDContenedor"
            Case "IDTipoContenedor"
                objContenedor.CampoOrdena = "Con.IDTipoContenedor"
            Case "IDUbicacion"
                objContenedor.CampoOrdena = "C.IDUbicacion"
            Case Else
                objContenedor.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column toggles the order. For example, a first click on IDUbicacion
        ' gives ASC and stores it in lblSort. A second click gives DESC and clears lblSort, so a
        ' third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objContenedor.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objContenedor.TipoOrdena = "ASC"
        End If
        ' Stored so that refreshGrid without arguments, called after filtering or assigning, keeps
        ' this order.
        ViewState("CampoOrdena") = objContenedor.CampoOrdena
        ViewState("TipoOrdena") = objContenedor.TipoOrdena

        objContenedor.IDBodega = txtIDBodega.Text
        If Not txtIDConjunto.Text = Nothing Then
            objContenedor.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If Not txtIDContenedor.Text = Nothing Then
            objContenedor.IDContenedor = Trim(txtIDContenedor.Text)
        End If
        If Not txtDocumentoIngreso.Text = Nothing Then
            objContenedor.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If Not txtIDProducto.Text = Nothing Then
            objContenedor.IDProducto = txtIDProducto.Text.Trim
        End If
        If Not txtIDUbicacion.Text = Nothing Then
            objContenedor.IDUbicacion = txtIDUbicacion.Text
        End If
        If Not txtLoteInterno.Text = Nothing Then
            objContenedor.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        objContenedor.IDCompania = txtIDCompania.Text
        objContenedor.IDTipoTarea = TipoTarea.PorAsignarUbicacion

        Ds = objContenedor.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)
        If objContenedor.Err Then
            DisplayError(Me, objContenedor.ErrorStr, False)
        Else
            DGDatos.DataSource = Ds
            DGDatos.DataBind()
            EscribeValores()
        End If
        objContenedor = Nothing
    End Sub

    ''' <summary>
    ''' Shared entry for the filter button, the column sort and the refresh after assigning; it
    ''' refreshes the display names before querying.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        If Not txtIDBodega.Text = Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If
        If Not txtIDProducto.Text.Trim = Nothing Then
            ' The product name lookup needs the company as well as the trimmed product ID.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        ' Without a sort expression the grid keeps the last column sort.
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If

    End Sub

    ''' <summary>
    ''' Assigns a location to one set for the logged-in user and the session role. It returns False
    ''' after showing the error, so the caller can stop.
    ''' </summary>
    Private Function Asignacion(ByVal _IDConjunto As String) As Boolean

        Dim objUbica As New Ubica_Class
        Dim holdStr As String
        Dim holdRol As Integer

        holdStr = User.Identity.Name
        ' The session value is converted implicitly to Integer.
        holdRol = Session("Rol")

        objUbica.AsignaUbicacion(_IDConjunto, holdStr, holdRol)

        If objUbica.Err Then
            DisplayError(Me, objUbica.ErrorStr, False)
            objUbica = Nothing
            Return False
        Else
            objUbica = Nothing
            Return True
        End If

    End Function

    ''' <summary>
    ''' Restores the filters saved by EscribeValores. lblUsuario must already hold the user name,
    ''' which is why Page_Load sets it before InicializaForma.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim objVariables As New VariablesPC_Class
        txtIDBodega.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtIDConjunto.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
        txtDocumentoIngreso.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso")
        txtIDProducto.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        txtIDUbicacion.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        txtLoteInterno.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".LoteInterno")
        txtIDContenedor.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDContenedorFiltro")
        objVariables = Nothing
    End Sub

    ''' <summary>
    ''' The company always comes from the session. The grid is queried only when a saved warehouse
    ''' exists, so the first visit with no saved filters shows an empty grid.
    ''' </summary>
    Private Sub InicializaForma()

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        'verificar si ExisteUsuario la variable para esta forma
        ObtieneValores()

        If Not txtIDBodega.Text = Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            If Not txtIDProducto.Text = Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
            End If
            AplicaFiltro()
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks; on a postback the security cookie is removed
    ''' before the check.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class
        Dim blnPermite As Boolean
        'DEBE VALIDAR EL MODULO, SUBMODULO, FORMA Y OPCION
        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If
        blnPermite = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 46, 5)
        If blnPermite = False Then
            ' Redirect ends the request, so the page never loads for a user without permission.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        objSeguridad = Nothing
    End Sub
    ''' <summary>
    ''' Permissions are checked first; the defaults, saved filters and text box lengths are set only
    ''' on the first request, and postbacks keep them through view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The sort expression goes through AplicaFiltro, so the names and filters are refreshed
    ''' together with the new order.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The footer is bound after all the data rows, so Items.Count equals the number of rows shown.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub


    ''' <summary>
    ''' Assigns a location to each checked row in grid order. The checkbox is Controls(1) of the
    ''' last column, and the set ID is the text of cell 0, so changing the column layout breaks
    ''' both.
    ''' </summary>
    Private Sub cmdAsignaUbicacion_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAsignaUbicacion.ServerClick

        Dim iCount As Long = DGDatos.Items.Count
        Dim i As Long
        Dim Linea As String
        Dim EsChequeado As Boolean
        Dim Completado As Boolean

        EsChequeado = False
        Completado = False

        ' Stops at the first failure. For example, with three checked rows where the second fails,
        ' the first is assigned, the third is not tried and the grid is not refreshed.
        For i = 0 To iCount - 1
            If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                EsChequeado = True
                Linea = DGDatos.Items(i).Cells(0).Text
                Completado = Asignacion(Linea)
                If Completado = False Then
                    Exit For
                End If
            End If
        Next

        ' The success message and refresh appear only when at least one row was checked and every
        ' attempted assignment succeeded; a failure has already shown its error through
        ' Asignacion.
        If EsChequeado Then
            'Grabo todos
            If Completado Then
                AplicaFiltro()
                DisplayMsg(Me, "Asignacion de ubicacion", "Asignacion de ubicacion completado con exito", False)
            End If
        Else
            DisplayMsg(Me, "Asignacion de ubicacion", "Seleccionar al menos un contenedor", False)
        End If

    End Sub
End Class
