' Web Forms page that lists inventory by entry date, filtered by warehouse, product, product type,
' division, group, family and sales line IDs typed by the user. Every request first goes through
' the role check in ValidaPermisos, and the first load only shows the user, time and company taken
' from session. Applying the filter, toggling paging and changing page all run the same two steps:
' _RecuperaNombreDatos validates the IDs and fills the matching names, and only when it returns
' True does refreshGrid run the query and rebind the grid. The session company "Cia" is read again
' on every query.
#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region

#Region " Imports Statements "

#End Region

Public Class inv_PorFechaIngreso
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Variables o Constantes Generales "
    ''' <summary>
    ''' Fills each filter's name from its ID. A non-numeric ID or the warehouse permission check
    ''' makes this return False and show an error; an empty ID just clears its name.
    ''' </summary>
    Private Function _RecuperaNombreDatos() As Boolean
        Dim sError As String

        ' The six numeric filters are checked before any lookup, so a bad value never reaches CInt
        ' or CLng. The product ID is left out because it is passed on as text.
        If Not (_IDValido(txtIDBodega.Text) AndAlso _IDValido(txtIDTipoProducto.Text) AndAlso _IDValido(txtIDDivisionProducto.Text) AndAlso _IDValido(txtIDGrupoProducto.Text) AndAlso _IDValido(txtIDFamiliaProducto.Text) AndAlso _IDValido(txtIDLineaVenta.Text)) Then
            Common_Class.DisplayError(Me, "Los filtros por ID deben ser numéricos.", False)
            Return False
        End If

        ' In VB, comparing a string to Nothing treats Nothing as an empty string, so this is a
        ' blank check. Non-numeric IDs are rejected above, since CLng or CInt would throw.
        If Trim(txtIDBodega.Text) <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            ' A non-empty sError from the permission check does not stop the remaining names from
            ' being filled. It is only shown at the end.
            sError = General_Module.ValidaPermisoBodega(CLng(txtIDBodega.Text), CLng(Session.Item("Cia")), User.Identity.Name)
        Else
            sError = Nothing
            txtNombreBodega.Text = Nothing
        End If

        If txtIDTipoProducto.Text.Trim <> Nothing Then
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(txtIDTipoProducto.Text))
        Else
            txtNombreTipo.Text = Nothing
        End If

        If txtIDDivisionProducto.Text.Trim <> Nothing Then
            txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(txtIDDivisionProducto.Text), EntidadABC_Class.Entidad.DivisionProducto)
        Else
            txtNombreDivision.Text = Nothing
        End If

        If txtIDGrupoProducto.Text.Trim <> Nothing Then
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(txtIDGrupoProducto.Text), EntidadABC_Class.Entidad.GrupoProducto)
        Else
            txtNombreGrupo.Text = Nothing
        End If

        If txtIDFamiliaProducto.Text.Trim <> Nothing Then
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(txtIDFamiliaProducto.Text), EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            txtNombreFamilia.Text = Nothing
        End If

        If txtIDLineaVenta.Text.Trim <> Nothing Then
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(txtIDLineaVenta.Text), EntidadABC_Class.Entidad.LineaVenta)
        Else
            txtNombreLineaVenta.Text = Nothing
        End If

        If txtIDProducto.Text.Trim <> Nothing Then
            ' The product is looked up by company and trimmed text, so product codes need not be
            ' numeric.
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(Session.Item("Cia")), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        ' sError is Nothing when no warehouse was given, or when the permission check returned
        ' nothing or an empty string.
        If sError = Nothing Then
            Return True
        Else
            Common_Class.DisplayError(Me, sError, False)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True for blank or whitespace-only text, or text that parses as an Integer. For
    ''' example " 12 " gives True, while "12a" and "3000000000" give False, the last being outside
    ''' Integer range.
    ''' </summary>
    Private Function _IDValido(ByVal sTexto As String) As Boolean
        Dim iValor As Integer
        Return Trim(sTexto) = Nothing OrElse Integer.TryParse(Trim(sTexto), iValor)
    End Function

    Private Sub refreshGrid()
        Dim cObjeto As New Conjunto_Class
        Dim dsDatos As DataSet

        ' Only the filters that were filled in are set on the query object. Blank ones are left
        ' untouched.
        cObjeto.IDCompania = CInt(Session.Item("Cia"))
        If Trim(txtIDBodega.Text) <> Nothing Then cObjeto.IDBodega = CInt(Trim(txtIDBodega.Text))
        If Trim(txtIDProducto.Text) <> Nothing Then cObjeto.IDProducto = Trim(txtIDProducto.Text)
        If Trim(txtIDTipoProducto.Text) <> Nothing Then cObjeto.IDTipoProducto = CInt(Trim(txtIDTipoProducto.Text))
        If Trim(txtIDGrupoProducto.Text) <> Nothing Then cObjeto.IDGrupoProducto = CInt(Trim(txtIDGrupoProducto.Text))
        If Trim(txtIDLineaVenta.Text) <> Nothing Then cObjeto.IDLineaVenta = CInt(Trim(txtIDLineaVenta.Text))
        If Trim(txtIDDivisionProducto.Text) <> Nothing Then cObjeto.IDDivisionProducto = CInt(Trim(txtIDDivisionProducto.Text))
        If Trim(txtIDFamiliaProducto.Text) <> Nothing Then cObjeto.IDFamiliaProducto = CInt(Trim(txtIDFamiliaProducto.Text))

        cObjeto.IDUsuario = User.Identity.Name
        cObjeto.FechaInicio = Now
        ' The dataset is bound only when the query object reports no error. Otherwise its error
        ' text is shown and the grid keeps its previous data.
        dsDatos = cObjeto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaInventarioPorFechaIngreso)
        If cObjeto.Err Then
            Common_Class.DisplayError(Me, cObjeto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                ' If the bind fails, for example because the current page index is past the last
                ' page of a smaller result, the grid is rebound from the first page.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        ' The timestamp is refreshed even when the query failed.
        lblTimeStamp.Text = Now.ToString

        cObjeto = Nothing
    End Sub

#End Region

#Region " Validación de Acceso "

    Private Sub ValidaPermisos()
        Dim cSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            ' On postbacks the security cookie is removed before the permission check runs again.
            cSeguridad.EliminaCookie(Me.Page)
        End If

        ' Response.Redirect ends the response by default, so nothing further on the page runs for
        ' a user who fails the check.
        If Not cSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 61) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        cSeguridad = Nothing
    End Sub

#End Region

#Region " Eventos del Formulario "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()

        ' The grid stays empty on first load. It is filled only after a filter is applied.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString

            txtIDCompania.Text = CType(Session.Item("Cia"), String)
            txtNombreCompania.Text = CType(Session.Item("CiaDesc"), String)

        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        If _RecuperaNombreDatos() Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"
                ' The count is taken when the footer binds, so it covers the rows created for the
                ' current page, not the whole result when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' Re-querying is needed so the grid is rebound with the new paging setting.
        If _RecuperaNombreDatos() Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The whole result is queried again, and the bind then shows the page set here.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        If _RecuperaNombreDatos() Then
            refreshGrid()
        End If

    End Sub

#End Region

End Class
