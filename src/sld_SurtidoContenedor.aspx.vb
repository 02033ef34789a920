' Lists the containers in a warehouse that match a set of filters, in a sortable grid, and sends
' the user to a follow-on page for the movement chosen on a selected row. Page_Load checks
' permissions on every request. On first load, InicializaForma takes the company from the session,
' restores the user's last filter values for this page, and runs the query if a warehouse was
' restored. The filter button and sort clicks both re-run refreshGrid, which saves the filters
' again only when rows come back. Selecting a row records its set id and enables the movement
' button, which redirects with that id.
Imports System.Web.UI.WebControls

Public Class sld_SurtidoContenedor
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These numbers must equal the values of the rblTipoMovimiento items, because
    ''' cmdAplicaMovimiento_ServerClick compares the selected value string against them.
    ''' </summary>
    Private Enum TipoMovimiento
        SurtirContenedor = 0
        SurtirEnUnidades = 1
        IngresoAlmacen = 2
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Declaración de marcador de posición requerida por el Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Keys are built from the user name, the page path and a field name, so each user keeps
    ''' separate values per page; ObtieneValores must read the same keys.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Variables As VariablesPC_Class = New VariablesPC_Class()

        ' The warehouse is always written, even when blank, while the other fields below are
        ' deleted when blank so a cleared filter is not restored later.
        Variables.Escribe(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", Trim(txtIDBodega.Text))
        ' Comparing a string with Nothing in VB treats Nothing as an empty string, so this tests
        ' for a blank trimmed value.
        If Trim(txtIDContenedor.Text) <> Nothing Then Variables.Escribe(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDContenedor", Trim(txtIDContenedor.Text)) Else Variables.Elimina(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDContenedor")
        If Trim(txtDocumentoIngreso.Text) <> Nothing Then Variables.Escribe(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso", Trim(txtDocumentoIngreso.Text)) Else Variables.Elimina(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso")
        If Trim(txtIDProducto.Text) <> Nothing Then Variables.Escribe(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDProducto", Trim(txtIDProducto.Text)) Else Variables.Elimina(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        If Trim(txtIDUbicacion.Text) <> Nothing Then Variables.Escribe(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", Trim(txtIDUbicacion.Text)) Else Variables.Elimina(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        If Trim(txtLoteProveedor.Text) <> Nothing Then Variables.Escribe(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".LoteProveedor", Trim(txtLoteProveedor.Text)) Else Variables.Elimina(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".LoteProveedor")

        Variables = Nothing
    End Sub

    Private Sub refreshGrid()
        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim DSDatos As DataSet

        ' A new query drops any earlier selection, so a movement target only comes from a fresh pick.
        Me.DGDatos.SelectedIndex = -1
        Me.txtIDConjuntoASurtir.Text = Nothing
        Me.cmdAplicaMovimiento.Disabled = True

        ' CLng throws unless the warehouse box holds a number, so the value is checked first.
        If Not IsNumeric(Me.txtIDBodega.Text) Then
            DisplayError(Me, "La bodega debe ser numerica", 0)
            Exit Sub
        End If
        Conjunto.IDBodega = CLng(Me.txtIDBodega.Text)
        ' A blank box leaves that filter unset on Conjunto, so it does not narrow the query.
        If Me.txtIDContenedor.Text <> Nothing Then Conjunto.IDContenedor = Trim(Me.txtIDContenedor.Text)
        If Me.txtDocumentoIngreso.Text <> Nothing Then Conjunto.IDDocumentoIngreso = Trim(Me.txtDocumentoIngreso.Text)
        If Me.txtIDProducto.Text <> Nothing Then Conjunto.IDProducto = Me.txtIDProducto.Text.Trim
        If Me.txtIDUbicacion.Text <> Nothing Then Conjunto.IDUbicacion = Me.txtIDUbicacion.Text
        If Me.txtLoteProveedor.Text <> Nothing Then Conjunto.LoteProveedor = Trim(Me.txtLoteProveedor.Text)
        Conjunto.IDCompania = Me.txtIDCompania.Text
        ' The order defaults to IDContenedor. A sort click stores its sort expression and re-runs
        ' this query with it.
        If ViewState("CampoOrdena") Is Nothing Then
            Conjunto.CampoOrdena = "IDContenedor"
        Else
            Conjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
        End If
        ' Sorting is always ascending, so clicking the same column again gives the same order.
        Conjunto.TipoOrdena = "ASC"

        DSDatos = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaContenedorPatio)
        If Conjunto.Err Then
            DisplayError(Me, Conjunto.ErrorStr, 0)
        Else
            ' Filter values are saved only when at least one row matches, so a search with no
            ' results does not replace the remembered filters; binding to Nothing empties the
            ' grid.
            If Not DSDatos Is Nothing AndAlso DSDatos.Tables.Count > 0 AndAlso DSDatos.Tables(0).Rows.Count > 0 Then
                EscribeValores()

                DGDatos.DataSource = DSDatos
                DGDatos.DataBind()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If

        Conjunto = Nothing
        ' A new DataSet is built on every query, so this one is released once the grid is bound.
        If Not DSDatos Is Nothing Then
            DSDatos.Dispose()
            DSDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Used by the filter button and by first load, so the display names always match the ids that
    ''' the query uses.
    ''' </summary>
    Private Sub Recupera()
        ' A warehouse that is not a number clears its name; refreshGrid then reports it.
        If IsNumeric(Me.txtIDBodega.Text) Then Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text) Else Me.txtNombreBodega.Text = Nothing
        If Me.txtIDProducto.Text.Trim <> Nothing Then
            Me.txtNombreProducto.Text = Producto_Class.readIndex(Me.txtIDCompania.Text, Me.txtIDProducto.Text.Trim)
        Else
            Me.txtNombreProducto.Text = Nothing
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Any key with no stored value yields whatever ObtieneValor returns for it, which then becomes
    ''' that box's text.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim Variables As VariablesPC_Class = New VariablesPC_Class()

        Me.txtIDBodega.Text = Variables.ObtieneValor(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        Me.txtIDContenedor.Text = Variables.ObtieneValor(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDContenedor")
        Me.txtDocumentoIngreso.Text = Variables.ObtieneValor(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso")
        Me.txtIDProducto.Text = Variables.ObtieneValor(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        Me.txtIDUbicacion.Text = Variables.ObtieneValor(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        Me.txtLoteProveedor.Text = Variables.ObtieneValor(User.Identity.Name, Page.Request.Url.AbsolutePath.ToString & ".LoteProveedor")
    End Sub

    Private Sub InicializaForma()
        ' The company comes only from the session, and refreshGrid passes it as a filter on every
        ' query.
        Me.txtIDCompania.Text = Session("Cia")
        Me.txtNombreCompania.Text = Session("CiaDesc")

        Me.DGDatos.SelectedIndex = -1

        ObtieneValores()

        If Me.txtIDBodega.Text <> Nothing Then Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text)
        If Me.txtIDProducto.Text <> Nothing Then Me.txtNombreProducto.Text = Producto_Class.readIndex(Me.txtIDCompania.Text, Me.txtIDProducto.Text.Trim)

        ' Without a restored warehouse no query runs, and the grid stays empty until the filter
        ' button is pressed.
        If Me.txtIDBodega.Text <> Nothing Then Recupera()
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As Seguridad_Class = New Seguridad_Class

        ' On a postback a cookie is removed before the permission check runs.
        If Page.IsPostBack Then Seguridad.EliminaCookie(Page)

        ' If the check fails, Response.Redirect ends the request, so the rest of the page never
        ' runs.
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 50, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            InicializaForma()
            LongitudTextConjunto(Session("Cia"), Me.txtIDContenedor)
            LongitudTextConjunto(Session("Cia"), Me.txtLoteProveedor)
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' Kept in ViewState so the chosen sort column survives postbacks, and later filter clicks
        ' reuse it.
        ViewState("CampoOrdena") = e.SortExpression
        refreshGrid()
    End Sub

    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        ' The button stays enabled only until the next refreshGrid, which clears the selection and
        ' disables it again.
        Me.cmdAplicaMovimiento.Disabled = False
        ' The set id is read by position from the second cell, so reordering the grid columns
        ' would send the wrong value.
        Me.txtIDConjuntoASurtir.Text = DGDatos.SelectedItem.Cells(1).Text
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after the data rows, so Items.Count is the number of rows shown;
            ' three rows give "Registros:" and "3".
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdAplicaMovimiento_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaMovimiento.ServerClick
        Dim SelectedMovement As String

        SelectedMovement = rblTipoMovimiento.SelectedValue
        ' With no movement chosen the click does nothing.
        If SelectedMovement = "" Then Exit Sub
        ' The string is compared with the enum numbers; for example, "1" matches SurtirEnUnidades
        ' and redirects with IDTipoEmbarque=1. The first two choices go to the same page and
        ' differ only in that parameter, while the third goes to a different page.
        Select Case SelectedMovement
            Case TipoMovimiento.SurtirContenedor '"0"
                Response.Redirect("/LORSANIX/Salidas/sld_SurtidoContenedorSC.aspx?IDConjunto=" & Me.txtIDConjuntoASurtir.Text & "&IDTipoEmbarque=2")
            Case TipoMovimiento.SurtirEnUnidades '"1"
                Response.Redirect("/LORSANIX/Salidas/sld_SurtidoContenedorSC.aspx?IDConjunto=" & Me.txtIDConjuntoASurtir.Text & "&IDTipoEmbarque=1")
            Case TipoMovimiento.IngresoAlmacen '"2"
                Response.Redirect("/LORSANIX/Salidas/sld_SurtidoContenedorIA.aspx?IDConjunto=" & Me.txtIDConjuntoASurtir.Text)
        End Select
    End Sub
End Class
