Option Explicit On

Imports System.Web.UI

Public Class sld_Embarques
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()

        Dim Embarque As New Embarque_Class
        Dim dsEmbarque As DataSet

        ' setea variables a controles para que almacene parametros

        Embarque.CampoOrdena = "IDEmbarque"
        ' The default sort records IDEmbarque as the current column, so the first click on that
        ' header sorts it DESC.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Embarque.CampoOrdena
        Embarque.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Embarque.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Embarque.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' setea variables segun bodega

        Embarque.IDBodega = CLng(txtBodegaID.Text)

        ' Setea variables de ambiente
        Embarque.IDCompania = Session("Cia")
        Embarque.IDUsuario = User.Identity.Name

        ' Carga el Dataset de acuerdo a si tiene o no arg. de busqueda
        If Trim(txtBusqueda.Text) = Nothing Then
            dsEmbarque = Embarque.Selecciona(Embarque_Class.TipoConsulta.PorArmar)
        Else
            ' The search field is chosen by the dropdown's position, so it depends on the item
            ' order that ComboBusqueda gave ddlBusqueda.
            Embarque.CampoBusca = Embarque.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Embarque.ValorBusca = Trim(txtBusqueda.Text)
            dsEmbarque = Embarque.SeleccionaBusca(Embarque_Class.TipoConsulta.PorArmar)
        End If

        ' Verifica si hay errores
        If Embarque.Err Then
            Common_Class.DisplayError(Me, Embarque.ErrorStr)
        Else
            ' No hubo error.  Despliega los datos en los controles
            DGDatos.DataSource = dsEmbarque
            ' A shorter result can leave CurrentPageIndex past the last page, which makes DataBind
            ' throw. The catch returns to the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        Embarque = Nothing
        If Not dsEmbarque Is Nothing Then
            dsEmbarque.Dispose()
            dsEmbarque = Nothing
        End If
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim Embarque As New Embarque_Class
        Dim dsEmbarque As DataSet

        ' setea variables a controles para que almacene parametros

        Select Case _CampoOrdena
            Case "IDBodega"
                Embarque.CampoOrdena = "E.IDBodega"
            Case "IDTipoEmbarque"
                Embarque.CampoOrdena = "E.IDTipoEmbarque"
            Case "Observacion"
                Embarque.CampoOrdena = "E.Observacion"
            Case Else
                Embarque.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column twice sorts it DESC and clears lblSort, so a third click sorts
        ' it ASC again. lblSort keeps its text across postbacks, which is how the last sort column
        ' is remembered.
        If _CampoOrdena = lblSort.Text Then
            ' entonces se hace desc
            lblSort.Text = Nothing
            Embarque.TipoOrdena = "DESC"
        Else
            ' entonces es la primera vez para este campo
            lblSort.Text = _CampoOrdena
            Embarque.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = Embarque.CampoOrdena
        ViewState("TipoOrdena") = Embarque.TipoOrdena

        ' setea variables segun bodega
        Embarque.IDBodega = CLng(txtBodegaID.Text)

        ' Setea variables de ambiente
        Embarque.IDCompania = Session("Cia")
        Embarque.IDUsuario = User.Identity.Name

        ' Carga el Dataset de acuerdo a si tiene o no arg. de busqueda
        If Trim(txtBusqueda.Text) = Nothing Then
            dsEmbarque = Embarque.Selecciona(Embarque_Class.TipoConsulta.PorArmar)
        Else
            Embarque.CampoBusca = Embarque.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Embarque.ValorBusca = Trim(txtBusqueda.Text)
            dsEmbarque = Embarque.SeleccionaBusca(Embarque_Class.TipoConsulta.PorArmar)
        End If

        ' Verifica si hay errores
        If Embarque.Err Then
            Common_Class.DisplayError(Me, Embarque.ErrorStr)
        Else
            ' No hubo error.  Despliega los datos en los controles
            DGDatos.DataSource = dsEmbarque
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        Embarque = Nothing
        If Not dsEmbarque Is Nothing Then
            dsEmbarque.Dispose()
            dsEmbarque = Nothing
        End If
    End Sub

    Private Sub IniciaCamposGrid()

        Dim Embarque As New Embarque_Class

        Embarque.ComboBusqueda(ddlBusqueda)
        If Embarque.Err Then
            Common_Class.DisplayError(Me, Embarque.ErrorStr)
        End If

        Embarque = Nothing

    End Sub

    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        ' Presenta la nueva información de acuerdo al filtro (bodega)

        ' Obtiene la la Descripcion de la bodega despues de escribir el ID y darle TAB
        If txtBodegaID.Text <> Nothing Then
            Dim lngBodega As Long
            Try
                lngBodega = CLng(txtBodegaID.Text)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Common_Class.DisplayError(Me, "La bodega debe ser numerica")
                Exit Sub
            End Try
            txtBodegaDesc.Text = Bodega_Class.readIndex(lngBodega)
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        End If

    End Sub

    Private Sub InicializaForma()

        ' Obtiene la bodega proveniente de la pantalla anterior y luego
        ' descarga la información del grid.

        txtBodegaID.Text = Page.Request.QueryString.Get("BodegaID")
        AplicaFiltro()  ' Obtiene registros

    End Sub

    Private Sub ValidaPermisos()

        ' ***********************************************************
        ' Verifica si usuario logeado tiene permisos para esta página
        ' ***********************************************************

        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If
        ' valida acceso de acuerdo a roles que se pasan
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 1, 4, 5) Then
            ' Response.Redirect with one argument ends the request, so Page_Load does not
            ' continue.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        Seguridad = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name ' Obtiene el ID de usuario
            ' InicializaForma binds the grid before IniciaCamposGrid fills ddlBusqueda. This works
            ' because txtBusqueda is empty on the first load, so the search branch is not taken.
            InicializaForma()
            IniciaCamposGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case WebControls.ListItemType.Footer
                ' Obtiene el Row que contiene datos de totales y los incializa
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows shown, so with paging on this is the count for the
                ' current page, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The grid keeps no data source across postbacks, so the new page index is set and the
        ' data is queried again.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' A call without a sort column keeps the last column sort, so changing pages keeps the
        ' chosen sort.
        AplicaFiltro()
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Select Case ddlBusqueda.SelectedValue()
            Case "FechaSurtido"
                ' Only the two date fields are checked before filtering. Other fields go straight
                ' to the search.
                If ValidaFecha(txtBusqueda.Text.Trim) Then
                    AplicaFiltro()
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha de surtido es incorrecto")
                End If
            Case "FechaEntrega"
                If ValidaFecha(txtBusqueda.Text.Trim) Then
                    AplicaFiltro()
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha de entrega es incorrecto")
                End If
            Case Else
                AplicaFiltro()
        End Select
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Changing AllowPaging has no effect until the grid is bound again.
        AplicaFiltro()
    End Sub

End Class
