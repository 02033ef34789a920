' Lets a user search incoming documents by warehouse, origin, destination and document number, and
' view the detail lines of one chosen document in a second grid. Each request first checks the
' user's query permission. On first load the page restores the filter values last saved under the
' user's name and runs the search if a warehouse was saved. The search fills DGDatos, selects its
' first row and copies that row's first cell into txtIDDocumentoIngreso, which refreshGrid1 then
' uses to fill DGDatos1. The filters are saved when the user applies them and again whenever the
' detail grid shows rows, so the next visit starts from the same values.
Option Strict Off
Imports System.Security.Principal.WindowsIdentity
Imports System.Security.Principal.WindowsPrincipal
Imports System.Security.Principal.WindowsBuiltInRole

Public Class mon_MonitoreoRastreoDocEnt
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada.
        InitializeComponent()
    End Sub

#End Region

    Private Sub EscribeValores()
        Dim oVar As New LORSANIX.VariablesPC_Class
        ' These keys match the ones Inicializa reads back, so the saved values reappear on the
        ' next first load. Renaming a key here without changing it there breaks the restore.
        oVar.Escribe(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDBodega", Trim(txtIDBodega.Text))
        oVar.Escribe(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDOrigen", Trim(txtIDOrigen.Text))
        oVar.Escribe(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDDestino", Trim(txtIDDestino.Text))
        oVar.Escribe(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDDocumentoIngreso", Trim(txtDocumentoIngresoID.Text))
    End Sub

    ''' <summary>
    ''' The detail query keys on txtIDDocumentoIngreso, the document picked in the header grid. It
    ''' does not use txtDocumentoIngresoID, which is the search filter box.
    ''' </summary>
    Private Sub refreshGrid1()

        '------------------------------------------------------
        'Crea un DataSet y DataView.
        '------------------------------------------------------
        Dim oDatos As New LORSANIX.DetalleIngreso_Class
        Dim dsDatos As DataSet
        'Selecciona los datos por pantalla.
        oDatos.IDDocumentoIngreso = Me.txtIDDocumentoIngreso.Text

        dsDatos = oDatos.Selecciona

        If oDatos.Err Then
            Common_Class.DisplayError(Me, oDatos.ErrorStr, False)
        Else
            'Agarra la tabla de datos.
            DGDatos1.DataSource = dsDatos
            ' If the bind throws, for example because CurrentPageIndex is past the last page of a
            ' smaller result, the index is reset to 0 and the grid is bound again.
            Try
                chkPaginacion1.Enabled = True
                DGDatos1.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos1)
            Catch exp As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos1)
            Finally
                ' The filters are saved only when the detail grid ends up with at least one row.
                ' With no rows the grid is rebound empty so stale lines are not shown.
                If DGDatos1.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos1.DataSource = Nothing
                    DGDatos1.DataBind()
                End If
            End Try
        End If

        oDatos = Nothing
        ' dsDatos is only assigned by Selecciona, so it may be Nothing here. The check keeps
        ' Dispose from running on Nothing.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each filter is applied only when its box is not empty, because VB treats Nothing as an empty
    ''' string in these comparisons. The search result drives the header grid, which in turn drives
    ''' the detail grid.
    ''' </summary>
    Private Sub refreshGrid()

        '------------------------------------------------------
        'Crea un DataSet y DataView.
        '------------------------------------------------------
        Dim oDatos As New lorsanix.DocumentoIngreso_Class
        Dim dsDatos As DataSet
        'Selecciona los datos por pantalla.

        If (txtIDBodega.Text <> Nothing) Then
            ' The warehouse box must hold a whole number; any other value shows a message and stops.
            Try
                oDatos.IDBodega = CType(txtIDBodega.Text.Trim, Long)
            Catch exp As Exception
                Common_Class.DisplayError(Me, "La bodega debe ser un número entero.", False)
                Exit Sub
            End Try
        End If

        ' The company comes from Session("Cia"), which Page_Load copies into this box on the first
        ' load.
        If (txtIDCompania.Text <> Nothing) Then
            oDatos.IDCompania = CType(txtIDCompania.Text, Long)
        End If

        If (txtIDOrigen.Text <> Nothing) Then
            oDatos.IDOrigen = txtIDOrigen.Text.Trim
        End If

        If (txtIDDestino.Text <> Nothing) Then
            oDatos.IDDestino = txtIDDestino.Text.Trim
        End If

        If (txtDocumentoIngresoID.Text <> Nothing) Then
            oDatos.IDDocumentoIngreso = txtDocumentoIngresoID.Text.Trim
        End If

        dsDatos = oDatos.SeleccionaBuscaGeneral

        If oDatos.Err Then
            Common_Class.DisplayError(Me, oDatos.ErrorStr, False)
        Else
            'Agarra la tabla de datos.
            DGDatos.DataSource = dsDatos

            ' This uses the same reset-to-page-0 retry as refreshGrid1 when the bind fails.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch exp As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' With rows present, the first row of the current page becomes the selected
                ' document and its details load straight away. With no rows, both grids are
                ' emptied so the detail grid never shows lines for a document that is no longer
                ' listed.
                If DGDatos.Items.Count > 0 Then
                    DGDatos.SelectedIndex = 0
                    txtIDDocumentoIngreso.Text = CType(DGDatos.SelectedItem.Cells(0).Text, String)
                    Dim strUsuario As String = txtIDDocumentoIngreso.Text
                    If strUsuario <> Nothing Then
                        Call refreshGrid1()
                    End If
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                    'Rutina para dejar vacio el dategrid
                    DGDatos1.DataSource = Nothing
                    DGDatos1.DataBind()
                End If
            End Try
        End If

        oDatos = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim oSeg As New lorsanix.Seguridad_Class
        ' On postback EliminaCookie runs before Valida, so the permission check always follows
        ' that cookie step.
        If Page.IsPostBack Then
            oSeg.EliminaCookie(Page)
        End If
        ' Failing the query permission for this monitoring object sends the user to the
        ' invalid-access page, and the rest of the request does not run.
        If oSeg.Valida(User.Identity.Name, Session("Rol"), Modulos.wmAdministracionMonitoreo, ObjetosMonitoreo.wobMonitoreoRastreoDocEnt, TipoPermisos.Consulta) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeg = Nothing
    End Sub

    '----------------------------------------------------------------------------
    ' Revisa si hay variables en la sesion
    '----------------------------------------------------------------------------
    Private Sub Inicializa()
        Dim oVar As New LORSANIX.VariablesPC_Class
        Me.txtIDBodega.Text = oVar.ObtieneValor(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDBodega")
        Me.txtIDOrigen.Text = oVar.ObtieneValor(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDOrigen")
        Me.txtIDDestino.Text = oVar.ObtieneValor(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDDestino")
        Me.txtDocumentoIngresoID.Text = oVar.ObtieneValor(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDDocumentoIngreso")
        ' The search runs automatically only when a warehouse was saved. The other saved filters
        ' are restored but do not trigger a search on their own.
        If Me.txtIDBodega.Text <> Nothing Then
            Call refreshGrid()
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The permission check runs on every request, postbacks included, before any data is
        ' loaded.
        Call ValidaPermisos()
        If Not Page.IsPostBack Then
            'Inicializes objects.
            Me.lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
            ' Inicializa must come after the company box is filled, because refreshGrid reads
            ' txtIDCompania.
            Inicializa()
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim oVar As New LORSANIX.VariablesPC_Class
        ' The filters are saved before searching, whether or not the search finds anything.
        oVar.Escribe(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDBodega", Trim(txtIDBodega.Text))
        oVar.Escribe(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDOrigen", Trim(txtIDOrigen.Text))
        oVar.Escribe(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDDestino", Trim(txtIDDestino.Text))
        oVar.Escribe(User.Identity.Name, "mon_MonitoreoRastreoDocEnt.IDDocumentoIngreso", Trim(txtDocumentoIngresoID.Text))
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so Items.Count is complete here. With
                ' paging on, it counts only the rows on the current page.
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Changing AllowPaging does not redraw the grid by itself, so the search is run again. That
    ''' rerun also reselects the first row and reloads the details.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before the rebind. The rebind then selects the first row
        ' of that page and reloads its details.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        ' Cell 0 of the selected row holds the document number that the detail query uses. An
        ' empty cell leaves the detail grid unchanged.
        txtIDDocumentoIngreso.Text = CType(DGDatos.SelectedItem.Cells(0).Text, String)
        Dim strUsuario As String = txtIDDocumentoIngreso.Text
        If strUsuario <> Nothing Then
            Call refreshGrid1()
        End If
    End Sub

    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos1.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Only the detail grid is rebound, so the header selection stays as it was.
    ''' </summary>
    Private Sub DGDatos1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos1.PageIndexChanged
        DGDatos1.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid1()
    End Sub

    Private Sub chkPaginacion1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion1.CheckedChanged
        ' This mirrors the header grid's paging toggle but reloads only the detail lines for the
        ' current txtIDDocumentoIngreso.
        If chkPaginacion1.Checked = False Then
            DGDatos1.AllowPaging = False
        Else
            DGDatos1.AllowPaging = True
        End If
        Call refreshGrid1()
    End Sub

    End Class
