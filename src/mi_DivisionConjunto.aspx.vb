' Web page for splitting a set (Conjunto) in a chosen warehouse. It lists the warehouse's sets
' that have no pending movement, filtered by the boxes on the form; the user picks a row, enters a
' quantity and runs the split. On first load, Page_Load stores the user name, and InicializaForma
' takes the company from the session and the warehouse from the query string. ObtieneValores then
' restores this user's saved filters and calls Recupera, which resets the split controls and calls
' refreshGrid. refreshGrid queries and binds the grid, and saves the filters through
' EscribeValores only when rows come back. Header sorting is kept in lblSort and ViewState, and a
' successful split reloads everything through Recupera.
Imports LORSANIX.Common_Class
Imports LORSANIX.Conjunto_Class
Public Class mi_DivisionConjunto
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjuntoADividir As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadDividir As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentoReferencia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteInterno As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlNivelImpresion As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConjunto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDocumentoReferencia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLoteInterno As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDividir As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdObservacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Stores each filter under the user name in lblUsuario plus the page path and a suffix, so
    ''' ObtieneValores can read it back on a later visit. The company ID is written here but never
    ''' read back; InicializaForma always takes it from the session.
    ''' </summary>
    Private Sub EscribeValores()
        Dim VC As New VariablesPC_Class

        VC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega", txtIDBodega.Text)
        VC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDCompania", txtIDCompania.Text)
        VC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDConjunto", txtIDConjunto.Text)
        VC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDDocumentoIngreso", txtDocumentoIngreso.Text)
        VC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDProducto", txtIDProducto.Text)
        VC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDUbicacion", txtIDUbicacion.Text)
        VC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".LoteInterno", txtLoteInterno.Text)

        ' Err is checked once after all seven writes, so any number of failed writes produce one
        ' message.
        If VC.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Reload using the remembered sort. A sort chosen by a header click is kept in ViewState, so
    ''' it survives filter changes and splits; with none stored, rows are ordered by IDConjunto
    ''' ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim C As New Conjunto_Class
        Dim DS As DataSet

        ' CLng fails on an empty or non-numeric box; the callers reach this only after the
        ' warehouse box has been checked as non-empty.
        C.IDBodega = CLng(txtIDBodega.Text)
        ' Comparing a String with Nothing in VB treats Nothing as an empty string, so each filter
        ' is skipped only when its box is empty. A box holding only spaces still passes and is
        ' trimmed to an empty value.
        If txtIDConjunto.Text <> Nothing Then
            C.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If txtDocumentoIngreso.Text <> Nothing Then
            C.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If txtIDProducto.Text <> Nothing Then
            C.IDProducto = txtIDProducto.Text.Trim
            ' The product name is looked up again on every reload, so it follows whatever product
            ' ID is in the box.
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        If txtIDUbicacion.Text <> Nothing Then
            C.IDUbicacion = txtIDUbicacion.Text
        End If
        If txtLoteInterno.Text <> Nothing Then
            C.LoteInterno = Trim(txtLoteInterno.Text)
        End If
        C.IDCompania = txtIDCompania.Text
        C.CampoOrdena = "IDConjunto"
        C.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            C.CampoOrdena = CStr(ViewState("CampoOrdena"))
            C.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        DS = C.Selecciona(OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If C.Err Then
            DisplayError(Me, C.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            DGDatos.DataBind()
            ' With no rows, the grid is rebound to Nothing and EscribeValores is skipped, so a
            ' search that finds nothing leaves the remembered filters unchanged.
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If

        C = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reload after a header click. Product and location sort keys are mapped to the qualified C.
    ''' column names, and any other key is passed as given. lblSort holds the last key sorted
    ''' ascending. For example, clicking IDProducto gives C.IDProducto ASC and lblSort = IDProducto;
    ''' a second click gives DESC and clears lblSort; a third click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim C As New Conjunto_Class
        Dim DS As DataSet

        Select Case _CampoOrdena
            Case "IDProducto"
                C.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                C.CampoOrdena = "C.IDUbicacion"
            Case Else
                C.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort stores the unmapped key, so it is compared with the sort expression before
        ' mapping.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            C.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            C.TipoOrdena = "ASC"
        End If
        ' The mapped column and direction are saved so that the parameterless refreshGrid keeps
        ' this order on later reloads.
        ViewState("CampoOrdena") = C.CampoOrdena
        ViewState("TipoOrdena") = C.TipoOrdena
        C.IDBodega = CLng(txtIDBodega.Text)
        If txtIDConjunto.Text <> Nothing Then
            C.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If txtDocumentoIngreso.Text <> Nothing Then
            C.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If txtIDProducto.Text <> Nothing Then
            C.IDProducto = txtIDProducto.Text.Trim
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        If txtIDUbicacion.Text <> Nothing Then
            C.IDUbicacion = txtIDUbicacion.Text
        End If
        If txtLoteInterno.Text <> Nothing Then
            C.LoteInterno = Trim(txtLoteInterno.Text)
        End If
        C.IDCompania = txtIDCompania.Text
        DS = C.Selecciona(OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If C.Err Then
            DisplayError(Me, C.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            DGDatos.DataBind()
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If

        C = Nothing
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Clears the selection state before reloading: the split button is disabled, the quantity is
    ''' emptied, no row is selected and the print level goes back to the first entry. A row selected
    ''' earlier may no longer match the reloaded data. txtIDConjuntoADividir and txtCantidadDividir
    ''' keep their old text.
    ''' </summary>
    Private Sub Recupera()

        cmdDividir.Disabled = True
        txtCantidad.Text = Nothing
        DGDatos.SelectedIndex = -1

        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        If txtIDProducto.Text.Trim <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        ddlNivelImpresion.SelectedIndex = 0

        refreshGrid()

    End Sub

    ''' <summary>
    ''' Collects the selected set ID, the user, the quantity, the session role, the observation and
    ''' the print level, then calls ControlDivisionConjunto with False as the last argument.
    ''' </summary>
    Private Sub Dividir()
        Dim oDivision As New DivisionConjunto_Class

        Dim _IDConjuntoADividir As String = txtIDConjuntoADividir.Text.Trim
        Dim _IDUsuario As String = User.Identity.Name
        ' This is an implicit String to Double conversion, so empty or non-numeric text raises a
        ' conversion exception before the split call is made.
        Dim _Cantidad As Double = txtCantidad.Text
        Dim _IDRol As Integer = Session("Rol")
        Dim _Observacion As String = BuscaEliminaCadena("'", txtObservacion.Text.Trim)
        Dim _IDNivelImpresion As Integer = ddlNivelImpresion.SelectedValue

        oDivision.ControlDivisionConjunto(_IDConjuntoADividir, _IDUsuario, _Cantidad, _IDRol, _Observacion, _IDNivelImpresion, False)

        ' On success, Recupera reloads the grid and disables the split button again before the
        ' message is shown; on failure the selection and quantity are kept.
        If Not oDivision.Err Then
            Recupera()
            DisplayMsg(Me, "Division de pallet", "Division de pallet completado con exito", False)
        Else
            DisplayError(Me, oDivision.ErrorStr, False)
        End If

        oDivision = Nothing
    End Sub

    ''' <summary>
    ''' Restores the filters saved by EscribeValores. A warehouse given in the query string wins;
    ''' the saved warehouse is used only when none was passed. The other filters are restored and
    ''' the grid loaded only when a warehouse is known; otherwise the grid stays empty.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim VC As New VariablesPC_Class

        If txtIDBodega.Text = Nothing Then
            txtIDBodega.Text = VC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega")
        End If
        If txtIDBodega.Text <> Nothing Then
            txtIDConjunto.Text = VC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDConjunto")
            txtDocumentoIngreso.Text = VC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDDocumentoIngreso")
            txtIDProducto.Text = VC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDProducto")
            txtIDUbicacion.Text = VC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDUbicacion")
            txtLoteInterno.Text = VC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".LoteInterno")

            Recupera()
        End If

        VC = Nothing
    End Sub

    ''' <summary>
    ''' Fills the print-level list through EntidadC_Class. Dividir later reads SelectedValue as an
    ''' Integer.
    ''' </summary>
    Private Sub NivelImpresion()
        Dim oEC As New EntidadC_Class(EntidadC_Class.Entidad.NivelImpresionEtiqueta)

        oEC.CargaComboDB(ddlNivelImpresion)
        If oEC.Err Then
            DisplayError(Me, oEC.ErrorStr, False)
        End If
        oEC = Nothing
    End Sub

    ''' <summary>
    ''' The company comes from the session before ObtieneValores runs, because Recupera and
    ''' refreshGrid convert txtIDCompania to a number for the product lookup.
    ''' </summary>
    Private Sub InicializaForma()

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        ObtieneValores()

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        Else
            txtNombreBodega.Text = Nothing
        End If

        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        NivelImpresion()

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. On a postback a cookie is first removed through
    ''' EliminaCookie, and then the user and session role are checked with Valida.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeg As New Seguridad_Class

        If Page.IsPostBack Then
            oSeg.EliminaCookie(Page)
        End If
        If Not oSeg.Valida(User.Identity.Name, Session("Rol"), 1, 2, 51, 5) Then
            ' The one-argument Response.Redirect ends the response, so the rest of Page_Load does
            ' not run for a user who fails the check.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        oSeg = Nothing
    End Sub

    ''' <summary>
    ''' Permission check first. On the first load lblUsuario is set before InicializaForma, because
    ''' every saved-value key built in ObtieneValores and EscribeValores starts with it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            InicializaForma()
            LongitudTextConjunto(Session("Cia"), txtIDConjunto)
        End If

    End Sub

    ''' <summary>
    ''' Filtering does nothing while the warehouse box is blank; otherwise Recupera reloads the grid
    ''' with the current boxes.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If txtIDBodega.Text.Trim <> Nothing Then
            Recupera()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Column 0 supplies the set to split and column 9 its quantity. These positions depend on the
    ''' grid's column layout, so reordering the columns changes which values are copied.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        cmdDividir.Disabled = False
        txtIDConjuntoADividir.Text = DGDatos.SelectedItem.Cells(0).Text
        txtCantidadDividir.Text = DGDatos.SelectedItem.Cells(9).Text
    End Sub

    ''' <summary>
    ''' The footer is bound after all data rows, so Items.Count at that point equals the number of
    ''' rows shown.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' The button stays disabled until a grid row is selected, and Recupera disables it again after
    ''' each reload.
    ''' </summary>
    Private Sub cmdDividir_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDividir.ServerClick
        Dividir()
    End Sub
End Class
