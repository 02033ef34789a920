' Shows a shipment report grid for the session's company, filtered by a required warehouse and an
' optional shipment state. Page_Load checks permissions on every request and fills the header
' labels only on the first load. The filter button calls refreshGrid, which validates the inputs,
' looks up display names, queries DetalleEmbarque_Class and binds the grid. Binding raises
' ItemDataBound, which writes the row count into the footer. Session keys "Cia" and "Rol" must be
' set before the page is used.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class transp_Embarque
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método.
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    Private Sub refreshGrid()
        ' A warehouse is required, and its stale name is cleared before the error. Non-numeric
        ' text makes CLng below throw.
        If txtIDBodega.Text = Nothing Then
            txtNombreBodega.Text = Nothing
            Common_Class.DisplayError(Me, "Falta la bodega", False)
            Exit Sub
        End If
        Dim cl_det As New DetalleEmbarque_Class
        cl_det.IDBodega = CLng(txtIDBodega.Text)
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        ' The shipment state is optional. When it is empty, IDEstadoEmbarque is never assigned, so
        ' the query uses whatever default the class holds.
        If txtIDEstadoEmbarque.Text <> Nothing Then
            cl_det.IDEstadoEmbarque = CInt(txtIDEstadoEmbarque.Text)
            txtNombreEstadoEmbarque.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoEmbarque.Text), EntidadC_Class.Entidad.EstadoEmbarque)
        Else
            txtNombreEstadoEmbarque.Text = Nothing
        End If
        cl_det.IDCompania = CLng(Session("Cia"))
        DGDatos.DataSource = cl_det.Selecciona(DetalleEmbarque_Class.TipoConsulta.ReporteEmbarque)
        ' Binding happens only when Selecciona reports no error. Otherwise its error text is shown
        ' instead.
        If Not cl_det.Err Then
            DGDatos.DataBind()
        Else
            Common_Class.DisplayError(Me, cl_det.ErrorStr, False)
        End If
        lblTimeStamp.Text = Now.ToString
        cl_det = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim cl_seg As New Seguridad_Class


        If Page.IsPostBack Then
            cl_seg.EliminaCookie(Page)
        End If

        'Modificacion de seguridad
        If Not cl_seg.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.Intranet.Stock, Seguridad_Class.Aplicacion.Stock, 18) Then
            ' Redirect ends the response by default, so an unauthorized user never reaches the
            ' rest of Page_Load.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        cl_seg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Security Validation
        ValidaPermisos()

        ' View state keeps these labels on postbacks, so they are set only once.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString
            txtIDCompania.Text = CStr(CLng(Session("Cia")))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End If

    End Sub


    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    Private Sub dgDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after all data rows, so Items.Count here equals the number of
            ' rows just shown.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
