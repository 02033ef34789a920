''' <summary>
''' Lets a user grant and revoke permissions for one role, using two grids: DGDatos lists the role's
''' missing permissions (NoPermisoRol query) and DGDatos1 lists the ones it has (PermisoParaRol
''' query). Every request first passes the access check in ValidaPermisos, and the first load fills
''' both search dropdowns. Accepting a role, filtering, or adding or removing checked rows reloads
''' the grids through Permiso_Class, each with its own search box and dropdown. Each grid's sort
''' field and direction live in ViewState and in a label that decides the toggle. The _Err field
''' lets a handler skip the second grid when the first refresh failed.
''' </summary>
Public Class Permiso
    Inherits System.Web.UI.Page

#Region "Declaraciones"

    ''' <summary>
    ''' Starts each request as False and is set by refreshGrid1 on a bad role or a data error, and
    ''' by refreshGrid2 on a data error; cmdAceptar clears it before refreshing, and the add, remove
    ''' and accept handlers read it after refreshGrid1 to decide whether refreshGrid2 runs.
    ''' </summary>
    Private _Err As Boolean

    ''' <summary>
    ''' SistemaLORSANIX carries the value 1, the same system number written literally into
    ''' EliminaPermiso and AgregaPermiso.
    ''' </summary>
    Private Enum Sistema
        SistemaLORSANIX = 1
    End Enum

#End Region

#Region "Código generado por el Diseñador de Web Forms "

    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents lblSort1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblSort2 As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtRol As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreRol As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdRol As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdElimina As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAgrega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DGDatos1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents cmdFiltro1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtBusqueda1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBusqueda1 As System.Web.UI.WebControls.DropDownList

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones y Procedimientos"

    ''' <summary>
    ''' Reloads the grid of permissions the role lacks, reusing any sort a header click saved in
    ''' ViewState; otherwise it sorts ascending by system, module, submodule and process and puts
    ''' that list in lblSort1.
    ''' </summary>
    Private Sub refreshGrid1()
        Dim objPermiso As New Permiso_Class

        objPermiso.CampoOrdena = "PSM.IDSistema,PSM.IDModulo,PSM.IDSubmodulo,PSM.IDProceso"
        If ViewState("CampoOrdena1") Is Nothing Then lblSort1.Text = objPermiso.CampoOrdena
        objPermiso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena1") IsNot Nothing Then
            objPermiso.CampoOrdena = CStr(ViewState("CampoOrdena1"))
            objPermiso.TipoOrdena = CStr(ViewState("TipoOrdena1"))
        End If
        ' An empty or non-numeric role box stops the refresh and marks the error for callers.
        Dim intRol As Integer
        If Not Integer.TryParse(Trim(txtRol.Text), intRol) Then
            _Err = True
            Common_Class.DisplayMsg(Me, "Permisos a rol", "Capturar un rol válido")
            Exit Sub
        End If
        objPermiso.IDRol = intRol

        ' With a blank search box every missing permission is loaded; otherwise the search field
        ' is picked by the dropdown's selected position, as filled by ComboBusqueda in
        ' IniciaCamposGrid.
        Dim dsDatos As DataSet
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = objPermiso.Selecciona(Permiso_Class.TipoConsulta.NoPermisoRol)
        Else
            objPermiso.CampoBusca = objPermiso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objPermiso.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objPermiso.SeleccionaBusca(Permiso_Class.TipoConsulta.NoPermisoRol)
        End If


        If objPermiso.Err Then
            _Err = True
            Common_Class.DisplayError(Me, objPermiso.ErrorStr)
        Else

            DGDatos.DataSource = dsDatos
            ' Binding can throw when the saved page index lies past the last page of newly shorter
            ' data; the retry binds again from the first page.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If

        objPermiso = Nothing
    End Sub

    ''' <summary>
    ''' Sort-header handler for DGDatos, which maps a header's SortExpression to a prefixed column,
    ''' toggles direction and saves both in ViewState so later plain refreshes keep this order.
    ''' </summary>
    Private Sub refreshGrid1(ByVal _CampoOrdena As String)
        Dim objPermiso As New Permiso_Class
        Dim dsDatos As DataSet

        ' Only the three names listed get the PSM prefix; any other expression is passed through
        ' unchanged as the sort field.
        Select Case _CampoOrdena
            Case "IDModulo"
                objPermiso.CampoOrdena = "PSM.IDModulo"
            Case "IDSubModulo"
                objPermiso.CampoOrdena = "PSM.IDSubModulo"
            Case "IDProceso"
                objPermiso.CampoOrdena = "PSM.IDProceso"
            Case Else
                objPermiso.CampoOrdena = _CampoOrdena

        End Select

        ' The label holds the last ascending sort field. Clicking the same header again sorts
        ' descending and clears the label, so a third click goes ascending. The default refresh
        ' stores the multi-column list, so the first header click is always ascending while no column sort was chosen.
        If _CampoOrdena = lblSort1.Text Then
            lblSort1.Text = Nothing
            objPermiso.TipoOrdena = "DESC"
        Else
            lblSort1.Text = _CampoOrdena
            objPermiso.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the prefixed column while lblSort1 keeps the raw expression; for
        ' example, clicking IDProceso twice stores PSM.IDProceso ASC, then PSM.IDProceso DESC with
        ' the label cleared.
        ViewState("CampoOrdena1") = objPermiso.CampoOrdena
        ViewState("TipoOrdena1") = objPermiso.TipoOrdena

        ' The role is read from the text box on each call, so a sort uses whatever role is typed
        ' now.
        objPermiso.IDRol = CInt(txtRol.Text)

        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = objPermiso.Selecciona(Permiso_Class.TipoConsulta.NoPermisoRol)
        Else
            objPermiso.CampoBusca = objPermiso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objPermiso.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objPermiso.SeleccionaBusca(Permiso_Class.TipoConsulta.NoPermisoRol)
        End If


        If objPermiso.Err Then
            Common_Class.DisplayError(Me, objPermiso.ErrorStr)
        Else

            DGDatos.DataSource = dsDatos
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        objPermiso = Nothing

    End Sub

    ''' <summary>
    ''' Same pattern as refreshGrid1 for the granted-permissions grid, but its default order also
    ''' ends with the role column and it uses the second search box and dropdown.
    ''' </summary>
    Private Sub refreshGrid2()
        Dim objPermiso As New Permiso_Class

        objPermiso.CampoOrdena = "Per.IDSistema,Per.IDModulo,Per.IDSubmodulo,Per.IDProceso,Per.IDRol"

        If ViewState("CampoOrdena2") Is Nothing Then lblSort2.Text = objPermiso.CampoOrdena
        objPermiso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena2") IsNot Nothing Then
            objPermiso.CampoOrdena = CStr(ViewState("CampoOrdena2"))
            objPermiso.TipoOrdena = CStr(ViewState("TipoOrdena2"))
        End If
        Dim intRol As Integer
        ' An invalid role shows the message and returns without setting _Err.
        If Not Integer.TryParse(Trim(txtRol.Text), intRol) Then
            Common_Class.DisplayMsg(Me, "Permisos a rol", "Capturar un rol válido")
            Exit Sub
        End If
        objPermiso.IDRol = intRol

        Dim dsDatos As DataSet
        If Trim(txtBusqueda1.Text) = Nothing Then
            dsDatos = objPermiso.Selecciona(Permiso_Class.TipoConsulta.PermisoParaRol)
        Else
            objPermiso.CampoBusca = objPermiso.ComboSeleccion(ddlBusqueda1.SelectedIndex)
            objPermiso.ValorBusca = Trim(txtBusqueda1.Text)
            dsDatos = objPermiso.SeleccionaBusca(Permiso_Class.TipoConsulta.PermisoParaRol)
        End If

        If objPermiso.Err Then
            _Err = True

            Common_Class.DisplayError(Me, objPermiso.ErrorStr)
        Else

            DGDatos1.DataSource = dsDatos
            Try
                DGDatos1.DataBind()
            Catch ex As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
            End Try
        End If

        objPermiso = Nothing
    End Sub

    ''' <summary>
    ''' Sort-header handler for DGDatos1, mapping names to Per-prefixed columns with the same
    ''' label-based ASC/DESC toggle as refreshGrid2's twin for the first grid.
    ''' </summary>
    Private Sub refreshGrid2(ByVal _CampoOrdena As String)
        Dim objPermiso As New Permiso_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDModulo"
                objPermiso.CampoOrdena = "Per.IDModulo"
            Case "IDSubModulo"
                objPermiso.CampoOrdena = "Per.IDSubModulo"
            Case "IDProceso"
                objPermiso.CampoOrdena = "Per.IDProceso"
            Case Else
                objPermiso.CampoOrdena = _CampoOrdena

        End Select

        If _CampoOrdena = lblSort2.Text Then
            lblSort2.Text = Nothing
            objPermiso.TipoOrdena = "DESC"
        Else
            lblSort2.Text = _CampoOrdena
            objPermiso.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena2") = objPermiso.CampoOrdena
        ViewState("TipoOrdena2") = objPermiso.TipoOrdena


        objPermiso.IDRol = CInt(txtRol.Text)
        If Trim(txtBusqueda1.Text) = Nothing Then
            dsDatos = objPermiso.Selecciona(Permiso_Class.TipoConsulta.PermisoParaRol)
        Else
            objPermiso.CampoBusca = objPermiso.ComboSeleccion(ddlBusqueda1.SelectedIndex)
            objPermiso.ValorBusca = Trim(txtBusqueda1.Text)
            dsDatos = objPermiso.SeleccionaBusca(Permiso_Class.TipoConsulta.PermisoParaRol)
        End If

        If objPermiso.Err Then
            Common_Class.DisplayError(Me, objPermiso.ErrorStr)
        Else

            ' Clears the row selection before the rows are replaced, then binds with the
            ' page-index retry.
            DGDatos1.SelectedIndex = -1
            DGDatos1.DataSource = dsDatos
            Try
                DGDatos1.DataBind()
            Catch ex As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
            End Try
        End If

        objPermiso = Nothing
    End Sub

    ''' <summary>
    ''' Revokes one permission for the role in txtRol, keyed by system 1 and the given module,
    ''' submodule and process, and returns False after showing the error so the caller's loop can
    ''' stop.
    ''' </summary>
    Public Function EliminaPermiso(ByVal _IDModulo As Integer, ByVal _IDSubmodulo As Integer, ByVal _IDProceso As Integer) As Boolean
        Dim objPermiso As New Permiso_Class
        objPermiso.IDProceso = _IDProceso
        ' Must match General_Module.Sistema.
        objPermiso.IDSistema = 1 ' LORSANIX
        objPermiso.IDModulo = _IDModulo
        objPermiso.IDSubModulo = _IDSubmodulo
        objPermiso.IDRol = CInt(txtRol.Text)

        objPermiso.Elimina()

        If objPermiso.Err Then
            Common_Class.DisplayError(Me, objPermiso.ErrorStr)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Grants one permission with the same key as EliminaPermiso, returning False after showing any
    ''' error from Agrega.
    ''' </summary>
    Public Function AgregaPermiso(ByVal _IDModulo As Integer, ByVal _IDSubmodulo As Integer, ByVal _IDProceso As Integer) As Boolean
        Dim objPermiso As New Permiso_Class
        objPermiso.IDProceso = _IDProceso
        objPermiso.IDSistema = 1 ' LORSANIX
        objPermiso.IDModulo = _IDModulo
        objPermiso.IDSubModulo = _IDSubmodulo
        objPermiso.IDRol = CInt(txtRol.Text)

        objPermiso.Agrega()

        If objPermiso.Err Then
            Common_Class.DisplayError(Me, objPermiso.ErrorStr)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Fills both search dropdowns, and the second is filled only when the first succeeded, so at
    ''' most one error message is shown.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objPermiso As New Permiso_Class

        objPermiso.ComboBusqueda(ddlBusqueda)
        If Not objPermiso.Err Then
            objPermiso.ComboBusqueda(ddlBusqueda1)
            If objPermiso.Err Then
                Common_Class.DisplayError(Me, objPermiso.ErrorStr)
            End If
        Else
            Common_Class.DisplayError(Me, objPermiso.ErrorStr)
        End If

        objPermiso = Nothing
    End Sub

#End Region

#Region "Section"
    ''' <summary>
    ''' Checks the current user and the role held in Session against the system number and the fixed
    ''' values 6 and 12; on postbacks EliminaCookie runs first, before Valida is called.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeg As New Seguridad_Class
        If Me.Page.IsPostBack Then
            objSeg.EliminaCookie(Me.Page)
        End If


        If Not objSeg.Valida(User.Identity.Name, Session("Rol"), _
                             General_Module.Sistema, _
                             6, _
                             12) Then
            ' Redirect with a single argument ends the response, so a denied user never reaches
            ' the rest of Page_Load.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        objSeg = Nothing
    End Sub
#End Region

#Region "Carga de pagina"

    ''' <summary>
    ''' Access is checked on every request, before anything else; the user label and dropdown items
    ''' are set once and carried on postbacks by view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid1(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Refreshes the role name shown next to the role number before re-sorting, as cmdFiltro does.
    ''' </summary>
    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
        If txtRol.Text.Trim <> Nothing Then
            txtNombreRol.Text = EntidadABC_Class.readIndex(Trim(txtRol.Text), EntidadABC_Class.Entidad.Rol)
        End If

        refreshGrid2(e.SortExpression)


    End Sub
#End Region

#Region "Control Eventos"
    ''' <summary>
    ''' Looks up the role name only when a role is typed, then reloads only the missing-permissions
    ''' grid.
    ''' </summary>
    Private Sub cmdFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFiltro.ServerClick
        If txtRol.Text.Trim <> Nothing Then
            txtNombreRol.Text = EntidadABC_Class.readIndex(Trim(txtRol.Text), EntidadABC_Class.Entidad.Rol)
        End If

        refreshGrid1()
    End Sub

    Private Sub cmdFiltro1_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFiltro1.ServerClick
        refreshGrid2()
    End Sub

    ''' <summary>
    ''' Clears _Err, shows the role's name and checks the role through SeleccionaProceso; only when
    ''' that succeeds are the grids reloaded, the second one only if the first raised no error.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim objRol As New EntidadABC_Class(EntidadABC_Class.Entidad.Rol)

        _Err = False

        txtNombreRol.Text = EntidadABC_Class.readIndex(Trim(txtRol.Text), EntidadABC_Class.Entidad.Rol)
        objRol.ID = Trim(txtRol.Text)

        objRol.SeleccionaProceso()

        If Not objRol.Err Then
            refreshGrid1()

            If Not _Err Then
                refreshGrid2()
            End If
        Else
            Common_Class.DisplayError(Me, objRol.ErrorStr)
        End If

        objRol = Nothing
    End Sub

    Private Sub cmdElimina_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdElimina.ServerClick
        ' Items.Count covers only the rows on the grid's current page, so only visible checked
        ' rows are processed.
        Dim NumRows As Long = DGDatos1.Items.Count
        Dim RowIndex As Long
        Dim IDModulo As Integer
        Dim IDSubmodulo As Integer
        Dim IDProceso As Integer
        Dim SeElimino As Boolean = False

        For RowIndex = 0 To NumRows - 1
            ' The checkbox is taken as Controls(1) of the last cell; cells 0, 2 and 4 must hold
            ' the module, submodule and process numbers as text for CInt.
            If CType(DGDatos1.Items(RowIndex).Cells(DGDatos1.Columns.Count - 1).Controls(1), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked Then
                SeElimino = True

                IDModulo = CInt(DGDatos1.Items(RowIndex).Cells(0).Text)
                IDSubmodulo = CInt(DGDatos1.Items(RowIndex).Cells(2).Text)
                IDProceso = CInt(DGDatos1.Items(RowIndex).Cells(4).Text)
                ' The first failed revoke stops the loop: with rows 0 and 2 checked and row 0
                ' failing, row 2 is not attempted.
                If Not (EliminaPermiso(IDModulo, IDSubmodulo, IDProceso)) Then
                    Exit For
                End If
            End If
        Next

        ' Both grids reload whenever any row was checked, even after a failure, so they show what
        ' was actually changed.
        If SeElimino Then
            refreshGrid1()
            If Not _Err Then
                refreshGrid2()
            End If
        Else
            Common_Class.DisplayMsg(Me, "Permisos a rol", "Seleccionar al menos un permiso")
        End If

    End Sub

    ''' <summary>
    ''' Mirror of cmdElimina for the missing-permissions grid, granting each checked row's
    ''' permission through AgregaPermiso until the first failure.
    ''' </summary>
    Private Sub cmdAgrega_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAgrega.ServerClick
        Dim NumRows As Long = DGDatos.Items.Count
        Dim RowIndex As Long
        Dim IDModulo As Integer
        Dim IDSubmodulo As Integer
        Dim IDProceso As Integer
        Dim SeAgrego As Boolean = False

        For RowIndex = 0 To NumRows - 1
            If CType(DGDatos.Items(RowIndex).Cells(DGDatos.Columns.Count - 1).Controls(1), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked Then
                SeAgrego = True

                IDModulo = CInt(DGDatos.Items(RowIndex).Cells(0).Text)
                IDSubmodulo = CInt(DGDatos.Items(RowIndex).Cells(2).Text)
                IDProceso = CInt(DGDatos.Items(RowIndex).Cells(4).Text)
                If Not (AgregaPermiso(IDModulo, IDSubmodulo, IDProceso)) Then
                    Exit For
                End If
            End If
        Next

        ' A reload only follows when at least one row was checked; with none checked the user is
        ' just asked to select a permission.
        If SeAgrego Then
            refreshGrid1()

            If Not _Err Then
                refreshGrid2()
            End If
        Else
            Common_Class.DisplayMsg(Me, "Permisos a rol", "Seleccionar al menos un permiso")
        End If
    End Sub

#End Region


End Class
