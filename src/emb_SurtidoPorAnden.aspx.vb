' Shows the shipment output details for one warehouse dock, filtered by storage definition class
' and optionally by destination, in the DGDatos grid. The user picks a warehouse, a dock and an
' option (0 for every class, otherwise only the classes selected in lstClase), then applies the
' filter. AplicaFiltro resolves the names and joins the class values into txtListaClases. It then
' calls refreshGrid, which loads the shipment for the dock and passes it to DetalleSalida to bind
' the details. VistaReporte then shows or hides columns from the user's saved view. Filter state
' lives in the page's text boxes across postbacks, and permissions are checked on every load
' before anything else runs.
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class emb_SurtidoPorAnden
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAnden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDestino As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtColumnas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreReporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosiciones As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreColumnas As System.Web.UI.WebControls.TextBox
    Protected WithEvents Submit1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConfiguracion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents rblOpcion As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents lstClase As System.Web.UI.WebControls.ListBox
    Protected WithEvents txtOpcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtListaClases As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Enum ClaseDefinicionAlmacenaje
        Todos = 0
    End Enum

    ''' <summary>
    ''' Applies the saved column layout for the current user and report name, which Page_Load sets
    ''' to the page path. If no layout is saved, it instead records every column's index and header
    ''' text so that a layout can be built.
    ''' </summary>
    Private Sub VistaReporte()
        Dim oVistaReporte As New VistaReporte_Class
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable
        Dim drFila As DataRow
        Dim i As Integer = 0

        oVistaReporte.IDUsuario = User.Identity.Name.Trim
        ' Corresponde a usuario
        oVistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        dsDatos = oVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If Not oVistaReporte.Err Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                For Each drFila In dtDatos.Rows
                    ' i advances with each row, so it always points at the same row as drFila;
                    ' Posicion must be a valid column index of DGDatos or the indexer throws.
                    oVistaReporte.Posicion = dtDatos.Rows(i)("Posicion")
                    oVistaReporte.Visible = dtDatos.Rows(i)("Visible")

                    ' Only the exact value "SI" shows a column; any other value hides it.
                    If oVistaReporte.Visible = "SI" Then
                        DGDatos.Columns(oVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(oVistaReporte.Posicion).Visible = False
                    End If

                    i += 1
                Next
            Else
                ' Both boxes are cleared first because each loop pass feeds the previous text back
                ' into ConcatenaCadena; for a grid of three columns, i runs 0, 1 and 2 and each
                ' index and header is appended with a comma separator.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For i = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, i, ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(i).HeaderText.Trim, ",")
                Next
            End If
        Else
            ' On error the grid keeps whatever column visibility it already had.
            Common_Class.DisplayError(Me, oVistaReporte.ErrorStr, False)
        End If

        oVistaReporte = Nothing
    End Sub

    ''' <summary>
    ''' Loads the output details of the shipment found by refreshGrid, using the optional
    ''' destination and the class list built by AplicaFiltro. The rows are always sorted by
    ''' destination and then product. The column layout is applied only after a successful bind.
    ''' </summary>
    Private Sub DetalleSalida(ByVal DetalleEmbarque As DetalleEmbarque_Class)
        Dim oDetalleSalida As New DetalleSalida_Class

        oDetalleSalida.IDEmbarque = DetalleEmbarque.IDEmbarque
        oDetalleSalida.IDDetalleEmbarque = DetalleEmbarque.IDDetalleEmbarque

        ' In VB, comparing a string with Nothing also matches an empty string, so an empty
        ' destination box skips both the destination filter and the name lookup.
        If txtIDDestino.Text <> Nothing Then
            oDetalleSalida.IDDestino = txtIDDestino.Text.Trim
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
        End If

        ' An empty class list is passed on as Nothing rather than as an empty string.
        If txtListaClases.Text <> Nothing Then
            oDetalleSalida.ListaClases = txtListaClases.Text
        Else
            oDetalleSalida.ListaClases = Nothing
        End If

        oDetalleSalida.CampoOrdena = "DS.IDDestino, DetS.IDProducto"
        oDetalleSalida.TipoOrdena = "Asc"
        DGDatos.DataSource = oDetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDetalleEmbarqueGeneral)

        ' The class list and the configuration button are enabled only once details have loaded.
        If Not oDetalleSalida.Err Then
            lstClase.Enabled = True
            cmdConfiguracion.Disabled = False
            DGDatos.DataBind()
            VistaReporte()
        Else
            Common_Class.DisplayError(Me, oDetalleSalida.ErrorStr, False)
        End If


        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Looks up the shipment for the chosen warehouse and dock. SeleccionaProceso's return value is
    ''' not used; DetalleSalida reads IDEmbarque and IDDetalleEmbarque from the same object
    ''' afterwards.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oDetalleEmbarque As New DetalleEmbarque_Class

        oDetalleEmbarque.IDBodega = txtIDBodega.Text
        oDetalleEmbarque.IDAnden = txtIDAnden.Text

        oDetalleEmbarque.SeleccionaProceso(DetalleEmbarque_Class.TipoConsulta.PorAnden)

        If Not oDetalleEmbarque.Err Then
            DetalleSalida(oDetalleEmbarque)
        Else
            Common_Class.DisplayError(Me, oDetalleEmbarque.ErrorStr, False)
        End If

        ' The timestamp is refreshed even when the lookup failed.
        lblTimeStamp.Text = Now.ToString

        oDetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Builds the filter from the form and refreshes the grid. A warehouse is required; without
    ''' one, the name is cleared and the grid is emptied.
    ''' </summary>
    Private Sub AplicaFiltro()
        Dim blnRecupera As Boolean = False
        Dim liIndice1 As Integer
        Dim liIndice2 As Integer

        ' Si se ha definido el filtro a la Bodega
        If txtIDBodega.Text <> Nothing Then

            ' Recupera el nombre de Bodega
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            ' Si se ha definido el filtro al Andén
            If txtIDAnden.Text <> Nothing Then

                ' Recupera el nombre de Andén
                txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)

            Else
                ' Clears a dock name left over from an earlier filter when no dock is given.
                txtNombreAnden.Text = Nothing
            End If

            ' Se formatean las cadenas
            txtListaClases.Text = Nothing

            ' Para cada punto de la dimensión
            If rblOpcion.SelectedValue = 0 Then
                ' Option 0 always counts as a valid selection, even if the reloaded list turns out
                ' empty.
                blnRecupera = True
                ' The list is reloaded before it is read, because selecting option 0 disables it
                ' and clears its selection.
                CargaLista()

                ' Se carga la cadena a pasar al procedimiento
                For liIndice1 = 0 To lstClase.Items.Count - 1
                    txtListaClases.Text = ConcatenaCadena(txtListaClases.Text, lstClase.Items(liIndice1).Value.ToString, ",")
                Next
            Else
                ' For example, with items A, B and C where only B and C are selected, the list
                ' gets B's value and then C's value, and blnRecupera becomes true.
                For liIndice2 = 0 To lstClase.Items.Count - 1
                    If lstClase.Items(liIndice2).Selected Then
                        blnRecupera = True
                        txtListaClases.Text = ConcatenaCadena(txtListaClases.Text, lstClase.Items(liIndice2).Value.ToString, ",")
                    End If
                Next
            End If

            ' Si se ha seleccionado la información a incluir en el reporte
            If blnRecupera Then

                ' Actualiza la rejilla con la información solicitada
                refreshGrid()
            Else
                ' Binding a Nothing source empties the grid so stale rows from an earlier filter
                ' are not left showing.
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
                Common_Class.DisplayError(Me, "Falta seleccionar una clase", False)
            End If
        Else
            txtNombreBodega.Text = Nothing
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' Fills lstClase with the storage definition classes; on failure the error is shown and the
    ''' list is left as the loader left it.
    ''' </summary>
    Private Sub CargaLista()
        Dim oClase As New EntidadABC_Class(EntidadABC_Class.Entidad.ClaseDefinicionAlmacenaje)
        oClase.CargaListaDB(lstClase)
        If oClase.Err Then
            Common_Class.DisplayError(Me, oClase.ErrorStr, False)
        End If

        oClase = Nothing
    End Sub

    ''' <summary>
    ''' Checks that the signed-in user's session role may access the dock picking screen. On a
    ''' postback a cookie is removed first; without access the user is sent to the invalid-access
    ''' page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oValidadorPermisos As New Seguridad_Class

        If Page.IsPostBack Then
            oValidadorPermisos.EliminaCookie(Page)
        End If
        If Not oValidadorPermisos.Valida(User.Identity.Name, Session("Rol"), Seguridad_Class.Modulo.General, _
            Seguridad_Class.Accion.Accesar, Seguridad_Class.Entidad.SurtidoPorAnden) Then
            ' Response.Redirect with one argument ends the current response, so no later page code
            ' runs for a denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        oValidadorPermisos = Nothing

    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. The labels, report name and company are set only
    ''' on the first request and are carried by the controls after that.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introduzca aquí el código de usuario para inicializar la página

        ' Validación de credenciales
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString

            ' The request path serves as the report name, so VistaReporte keys saved column
            ' layouts by page as well as by user.
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString

            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")

        End If
    End Sub


    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub


    ''' <summary>
    ''' Writes a record count into the footer; the footer needs at least two cells, and the count
    ''' covers the data rows already in DGDatos.Items when the footer binds.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the chosen option in txtOpcion and switches the class list on or off. Option 0
    ''' disables the list and clears its selection, and any other value enables and reloads it. A
    ''' warehouse must be set first or only an error is shown.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        txtOpcion.Text = rblOpcion.SelectedValue

        ' Si se ha definido el filtro a la Bodega
        If txtIDBodega.Text <> Nothing Then
            ' Si la opción es por Bodega Completa, entonces bloquea el filtro de clases
            If rblOpcion.SelectedValue = 0 Then
                lstClase.Enabled = False
                lstClase.ClearSelection()
            Else
                lstClase.Enabled = True
                CargaLista()
            End If
        Else
            Common_Class.DisplayError(Me, "No se ha especificado el(la) IDBodega", False)
        End If
    End Sub

End Class
