' Shows an assembly report for one shipment detail, after a permission check that redirects users
' who lack the reprint-forms permission. On the first request the shipment and detail IDs come
' from the query string into text boxes, and the other methods read them back from there. Loading
' runs as a chain: Embarque fills the shipment header, then calls DetalleEmbarque for the detail
' state, weight and volume, which then calls refreshGrid to bind the report rows. Each step runs
' only when the previous query reported no error, so one failure shows its message and stops the
' rest.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class sld_ReporteArmado
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        '----- CODEGEN: This method call is required by the Web Form Designer
        '      Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub refreshGrid()
        '-------------------------------------------------------------------------------
        ' refreshGrid() - Refreshes the grid
        '-------------------------------------------------------------------------------

        Dim oDetalle As New DetalleEmbarque_Class
        ' Stays Nothing if the query returns nothing, which is why the disposal below checks it
        ' first.
        Dim dsTemp As DataSet

        oDetalle.IDEmbarque = txtEmbarque.Text.Trim
        oDetalle.IDDetalleEmbarque = CLng(txtDetalleEmbarque.Text)

        dsTemp = oDetalle.Selecciona(DetalleEmbarque_Class.TipoConsulta.ReporteArmadoEmbarque)

        ' On error the grid keeps whatever it last showed, and the data set is not bound.
        If oDetalle.Err Then
            Call Common_Class.DisplayError(Me, oDetalle.ErrorStr, False)
        Else
            DGDatos.DataSource = dsTemp
            DGDatos.DataBind()
        End If

        ' Set on success and on error, so it records when this refresh was attempted.
        lblTimeStamp.Text = Now.ToString

        oDetalle = Nothing

        ' Releases the data set once the grid has bound its rows, or when the query returned
        ' nothing to bind.
        If (Not dsTemp Is Nothing) Then
            dsTemp.Dispose()
            dsTemp = Nothing
        End If
    End Sub

    Private Sub DetalleEmbarque()
        ' --------------------------------------------------------
        ' Carga la descripcion del Embarque
        ' --------------------------------------------------------

        Dim oDetalleEmbarque As New DetalleEmbarque_Class

        oDetalleEmbarque.IDEmbarque = txtEmbarque.Text
        ' Reads the ID that Page_Load normalized, so the text box must be filled before this runs.
        oDetalleEmbarque.IDDetalleEmbarque = CInt(txtDetalleEmbarque.Text)

        oDetalleEmbarque.SeleccionaProceso()

        If oDetalleEmbarque.Err Then
            Call Common_Class.DisplayError(Me, oDetalleEmbarque.ErrorStr, False)
        Else
            txtIDEstadoEmbarque.Text = CStr(oDetalleEmbarque.IDEstadoEmbarque)
            txtNombreEstadoEmbarque.Text = oDetalleEmbarque.NombreEstadoEmbarque
            ' A zero weight is turned into Nothing, so the box shows empty rather than "0"; any
            ' other value shows its string form.
            txtPeso.Text = CStr(IIf(oDetalleEmbarque.Peso = 0, Nothing, oDetalleEmbarque.Peso))
            txtVolumen.Text = CStr(IIf(oDetalleEmbarque.Volumen = 0, Nothing, oDetalleEmbarque.Volumen))

            ' The grid is refreshed only after the detail loaded, since both depend on the same
            ' IDs.
            Call refreshGrid()
        End If

        oDetalleEmbarque = Nothing
    End Sub

    Private Sub Embarque()
        ' --------------------------------------------------------
        ' Carga la descripcion del Embarque
        ' --------------------------------------------------------

        Dim oEmbarque As New Embarque_Class

        oEmbarque.IDEmbarque = txtEmbarque.Text

        oEmbarque.SeleccionaProceso()

        If oEmbarque.Err Then
            Call Common_Class.DisplayError(Me, oEmbarque.ErrorStr, False)
        Else
            txtIDBodega.Text = CStr(oEmbarque.IDBodega)
            txtNombreBodega.Text = oEmbarque.NombreBodega
            txtCompaniaID.Text = CStr(oEmbarque.IDCompania)
            txtCompaniaDesc.Text = oEmbarque.NombreCompania
            txtIDTipoEmbarque.Text = CStr(oEmbarque.IDTipoEmbarque)
            txtNombreTipoEmbarque.Text = oEmbarque.NombreTipoEmbarque

            ' Runs only after the shipment itself loaded without error.
            Call DetalleEmbarque()
        End If

        oEmbarque = Nothing

    End Sub

    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class


        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        ' Checks the user name and the role held in session against one application, item,
        ' permission and module; a missing role converts to 0.
        If Not oSeguridad.Valida(User.Identity.Name, _
                                  CInt(Session("Rol")), _
                                    LORSANIX.Seguridad_Class.TipoAplicacion.PK_RemisionesEntradas_Prk, _
                                    LORSANIX.Seguridad_Class.TipoItem.Aplicacion, _
                                    LORSANIX.Seguridad_Class.TipoPermiso.ReimprimeFormas, _
                                    LORSANIX.Seguridad_Class.TipoModulo.Solicitudes) Then

            ' The redirect ends the response, so Page_Load does no loading for a user who fails
            ' the check.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' A missing EmbarqueID throws here before anything is loaded.
            txtEmbarque.Text = Page.Request.QueryString.Get("EmbarqueID").Trim
            ' Round-trips through Long, so "007" becomes "7"; a missing or non-numeric value
            ' throws instead.
            txtDetalleEmbarque.Text = CStr(CLng(Page.Request.QueryString.Get("DetalleEmbarqueID")))

            Call Embarque()
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        '-------------------------------------------------------------------------------
        ' DGDatos_ItemDataBound() - Handles ItemDataBound event of the DGDatos control
        '-------------------------------------------------------------------------------

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the data rows, so the count covers every row bound in
                ' this grid.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()

        End Select
    End Sub

End Class
