' Page that lists pallet sets in a warehouse that are associated with a container, and lets the
' user detach the selected ones. On first load it checks permissions, copies the filters from the
' query string into text boxes and calls Recupera. Recupera fills the warehouse and product names
' and, when a warehouse id is present, rebinds DGDatos through refreshGrid. Both refreshGrid
' overloads build a Conjunto_Class filter from the same text boxes plus Session("Cia"), and they
' share the sort column and direction through ViewState. The detach button walks the grid rows,
' passes each checked set's id to Desasociar through txtIDConjuntoDesasociar, then reloads with
' Recupera.
Imports System.Web.UI.WebControls

Partial Public Class con_DesasociaContenedor
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#Region "Funciones Locales"

#Region "Manejo de Pagina"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reloads the grid with the current filters and reuses the sort the sort overload saved in
    ''' ViewState, so filtering or detaching keeps the user's order; with nothing saved it sorts by
    ''' IDConjunto ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim nconjunto As New Conjunto_Class

        ' Recupera, the only caller, runs this only when the box is not empty; CLng still throws
        ' on non-numeric text.
        nconjunto.IDBodega = CLng(txtIDBodega.Text)
        ' In VB an empty string compares equal to Nothing, so a blank box leaves that filter
        ' unset.
        If txtIDConjunto.Text <> Nothing Then
            nconjunto.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If txtIDContenedor.Text <> Nothing Then
            nconjunto.IDContenedor = Trim(txtIDContenedor.Text)
        End If
        If txtDocumentoIngreso.Text <> Nothing Then
            nconjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If txtIDProducto.Text <> Nothing Then
            nconjunto.IDProducto = Trim(txtIDProducto.Text)
        End If
        If txtIDUbicacion.Text <> Nothing Then
            ' The location is converted with CInt rather than trimmed like the string filters.
            nconjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        End If
        If txtLoteInterno.Text <> Nothing Then
            nconjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If
        nconjunto.IDCompania = CLng(Session("Cia"))

        nconjunto.CampoOrdena = "IDConjunto"
        nconjunto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            nconjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            nconjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim dsDatos As DataSet
        dsDatos = nconjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteAduanadoConContenedor)

        ' Failure is reported through Err instead of an exception; on error the grid keeps its
        ' previous binding and the message is displayed.
        If nconjunto.Err Then
            Common_Class.DisplayError(Me, nconjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            DGDatos.DataBind()
        End If

        nconjunto = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Handles a header click: maps IDProducto and IDUbicacion to C-qualified names, toggles the
    ''' direction using lblSort, saves the result in ViewState, then runs the same filtered query as
    ''' refreshGrid().
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim nconjunto As New Conjunto_Class

        Select Case _CampoOrdena
            Case "IDProducto"
                nconjunto.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                nconjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                nconjunto.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the last column sorted ascending; for example, clicking IDProducto stores
        ' it and sorts ASC, a second click clears it and sorts DESC, and a third sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            nconjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            nconjunto.TipoOrdena = "ASC"
        End If
        ' The mapped name, such as C.IDProducto, is stored rather than the raw expression, so
        ' refreshGrid() can use it as is.
        ViewState("CampoOrdena") = nconjunto.CampoOrdena
        ViewState("TipoOrdena") = nconjunto.TipoOrdena

        nconjunto.IDBodega = CLng(txtIDBodega.Text)
        If txtIDConjunto.Text <> Nothing Then
            nconjunto.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If txtIDContenedor.Text <> Nothing Then
            nconjunto.IDContenedor = Trim(txtIDContenedor.Text)
        End If
        If txtDocumentoIngreso.Text <> Nothing Then
            nconjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If txtIDProducto.Text <> Nothing Then
            nconjunto.IDProducto = Trim(txtIDProducto.Text)
        End If
        If txtIDUbicacion.Text <> Nothing Then
            nconjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        End If
        If txtLoteInterno.Text <> Nothing Then
            nconjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If
        nconjunto.IDCompania = CLng(Session("Cia"))

        Dim dsDatos As DataSet
        dsDatos = nconjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteAduanadoConContenedor)

        If nconjunto.Err Then
            Common_Class.DisplayError(Me, nconjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            DGDatos.DataBind()
        End If

        nconjunto = Nothing
    End Sub

    ''' <summary>
    ''' Refreshes the name boxes from the id boxes and rebinds the grid only when a warehouse is
    ''' chosen, because refreshGrid needs txtIDBodega.
    ''' </summary>
    Private Sub Recupera()
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        Else
            txtNombreBodega.Text = Nothing
        End If

        If txtIDProducto.Text.Trim() <> Nothing Then
            ' The product lookup is scoped by the company in txtIDCompania, which InicializaForma
            ' fills from the session.
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim())
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDBodega.Text <> Nothing Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Detaches the single set whose id is in txtIDConjuntoDesasociar and passes the signed-in user
    ''' and session role; returns False and shows the error text when the class sets Err.
    ''' </summary>
    Private Function Desasociar() As Boolean
        Dim dacont As New DesasociaContenedor_Class
        Dim IDConjuntoDesasociar As String
        Dim IDUsuario As String
        Dim IDRoldelUsuario As Integer

        IDConjuntoDesasociar = txtIDConjuntoDesasociar.Text.Trim()
        IDUsuario = User.Identity.Name
        IDRoldelUsuario = CInt(Session("Rol"))

        dacont.DesasociarConjunto(IDConjuntoDesasociar, IDUsuario, IDRoldelUsuario)

        If Not dacont.Err Then
            Desasociar = True
        Else
            Desasociar = False
            Common_Class.DisplayError(Me, dacont.ErrorStr, False)
        End If

        dacont = Nothing
    End Function

    ''' <summary>
    ''' Seeds the form from the session and query string. Without an IDBodega parameter it stops
    ''' after the company fields, so the filters stay empty and the grid stays unbound.
    ''' </summary>
    Private Sub InicializaForma()

        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        Else
            Exit Sub
        End If

        txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjuntoFiltro")
        txtDocumentoIngreso.Text = Page.Request.QueryString.Get("DocumentoIngreso")
        txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim())
        End If
        txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
        txtLoteInterno.Text = Page.Request.QueryString.Get("LoteInterno")
        txtIDContenedor.Text = Page.Request.QueryString.Get("IDContenedor")

        ' Recupera looks up the warehouse and product names again before binding the grid.
        Recupera()
    End Sub

    ''' <summary>
    ''' Runs on every request; on postbacks it first calls EliminaCookie, then redirects to the
    ''' invalid-access page when Valida rejects the user and role with the given arguments.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            seguridad.EliminaCookie(Page)
        End If

        If Not seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 45, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            seguridad = Nothing
        End If
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The permission check comes first; the form is seeded only on the first request, so on
        ' postbacks the text boxes keep the filters the user edited.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            ' The same length setup is applied to the set box and the container box, using the
            ' session company.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        If e.Item.ItemType = ListItemType.Footer Then
            ' By the time the footer binds, DGDatos.Items holds only the data rows, so this is the
            ' number of rows shown.
            e.Item.Cells(1).Text = "Registros: " & DGDatos.Items.Count.ToString
        End If
    End Sub

    ''' <summary>
    ''' Detaches the checked rows in grid order and leaves the loop at the first Desasociar that
    ''' returns False.
    ''' </summary>
    Private Sub cmdDesasociar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDesasociar.ServerClick
        Dim fila As Long
        Dim hayunoseleccionado As Boolean = False
        Dim proceso As Boolean = False

        For fila = 0 To DGDatos.Items.Count - 1
            ' The cast expects the second control in the last column to be a CheckBox and throws
            ' otherwise; the set id is read from the text of the first cell.
            If CType(CType(DGDatos.Items(CInt(fila)).Cells(DGDatos.Columns.Count - 1), TableCell).Controls(1), CheckBox).Checked Then
                hayunoseleccionado = True
                txtIDConjuntoDesasociar.Text = DGDatos.Items(CInt(fila)).Cells(0).Text
                proceso = Desasociar()
                If Not proceso Then
                    Exit For
                End If
            End If
        Next

        If hayunoseleccionado Then
            ' proceso holds the result of the last Desasociar call, so the success message appears
            ' only when every checked row succeeded; on failure DisplayError has already shown the
            ' reason.
            If proceso Then
                Common_Class.DisplayMsg(Me, "Desasociar pallet a contenedor", "Desasociar pallet a contenedor completado con exito", False)
            End If
            ' The grid is reloaded on success and on failure alike.
            Recupera()
        Else
            Common_Class.DisplayMsg(Me, "Desasociar pallet a contenedor", "Debe seleccionar almenos un conjunto", False)
            Exit Sub
        End If
    End Sub
End Class
