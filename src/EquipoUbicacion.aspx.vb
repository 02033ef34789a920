' Shows equipment-location records in a DataGrid that the user can search, sort by column and page
' through. Page_Load checks permissions on every request, and only on the first load fills the
' search combo, sets up paging and fills the grid. Both refreshGrid overloads build an
' EquipoUbicacion_Class query and bind it the same way. The sort order is kept in ViewState, so
' the parameterless overload used by paging, filtering and the paging checkbox keeps the last
' column sort, and lblSort holds the sort expression that decides whether the next click on a
' column reverses the order.
Option Explicit On

Imports System.Data.SqlClient

Imports Microsoft.VisualBasic

Public Class EquipoUbicacion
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

        Dim Datos As New EquipoUbicacion_Class
        Dim DatosDB As System.Data.DataSet

        ' This is the default order for a plain refresh until a column sort is chosen. It is also
        ' written to lblSort so a later column click can be compared against it.
        Datos.CampoOrdena = "EU.IDBodega, EU.IDEquipo, EU.IDUbicacion"
        ' lblSort is set only while no column sort is stored, so after a column click it keeps
        ' that column's expression and the toggle still works across paging and filtering.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Datos.CampoOrdena
        Datos.TipoOrdena = "ASC"
        ' A stored column sort replaces the default order and direction, so changing page or
        ' filter keeps the order the user chose.
        If ViewState("CampoOrdena") IsNot Nothing Then
            Datos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Datos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' In VB a string compared with Nothing equals the empty string, so blank or
        ' whitespace-only search text runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then

            DatosDB = Datos.Selecciona()

        Else

            ' The search column comes from the combo's index, not its value, so the order of
            ' ddlBusqueda items must match ComboSeleccion.
            Datos.CampoBusca = Datos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Datos.ValorBusca = Trim(txtBusqueda.Text)
            DatosDB = Datos.SeleccionaBusca()

        End If

        'Se valida si hubo error en el acceso a la Base de Datos
        If Datos.Err Then
            Common_Class.DisplayError(Me, Datos.ErrorStr, False)
        Else

            'Se ejecuta DataBind
            DGDatos.DataSource = DatosDB

            ' DataBind can throw when CurrentPageIndex lies past the last page of a smaller
            ' result, so the catch goes back to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As System.Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Runs after either branch: with rows, the paging choice is passed on with the
                ' user and page path, and with none the grid is bound to no source so it renders
                ' empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If

        Datos = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim Datos As New EquipoUbicacion_Class
        Dim DatosDB As System.Data.DataSet

        ' Maps the grid's sort expressions to qualified columns with the EU or U prefix, and any
        ' other expression is passed to the query unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                Datos.CampoOrdena = "EU.IDBodega"

            Case "IDEquipo"
                Datos.CampoOrdena = "EU.IDEquipo"

            Case "IDUbicacion"
                Datos.CampoOrdena = "EU.IDUbicacion"

            Case "IDNave"
                Datos.CampoOrdena = "U.IDNave"

            Case "IDArea"
                Datos.CampoOrdena = "U.IDArea"

            Case "IDSector"
                Datos.CampoOrdena = "U.IDSector"

            Case "IDPasillo"
                Datos.CampoOrdena = "U.IDPasillo"

            Case "IDLado"
                Datos.CampoOrdena = "U.IDLado"

            Case Else
                Datos.CampoOrdena = _CampoOrdena
        End Select


        ' A second click on the same column sorts descending and clears lblSort, so a third click
        ' sorts ascending again. The first click after a plain refresh never matches, because
        ' refreshGrid() stores the full default order string in lblSort while no column sort was chosen.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Datos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Datos.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the qualified column while lblSort keeps the raw expression. For
        ' example, clicking IDNave stores "U.IDNave" ASC and sets lblSort to "IDNave", and a
        ' second click matches, stores DESC and clears lblSort.
        ViewState("CampoOrdena") = Datos.CampoOrdena
        ViewState("TipoOrdena") = Datos.TipoOrdena


        If Trim(txtBusqueda.Text) = Nothing Then

            DatosDB = Datos.Selecciona()

        Else

            Datos.CampoBusca = Datos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Datos.ValorBusca = Trim(txtBusqueda.Text)
            DatosDB = Datos.SeleccionaBusca()

        End If

        'Se valida si hubo error en el acceso a la Base de Datos
        If Datos.Err Then
            Common_Class.DisplayError(Me, Datos.ErrorStr, False)
        Else

            'Se ejecuta DataBind
            DGDatos.DataSource = DatosDB

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As System.Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If

        Datos = Nothing

    End Sub

    Private Sub InicializaPaginacion()

        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        ' Grid paging follows the checkbox state that IniciaPaginacion has just set.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    Private Sub IniciaCamposGrid()

        Dim Datos As New EquipoUbicacion_Class

        ' The combo is filled before IniciaBusqueda runs so that it has items to select, and
        ' paging is set up only if the fill succeeded.
        Datos.ComboBusqueda(ddlBusqueda)

        If Datos.Err Then
            Common_Class.DisplayError(Me, Datos.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        Datos = Nothing

    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        ' On postbacks EliminaCookie is called before the permission check runs.
        If Me.Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        ' Response.Redirect with only a URL ends the response, so code after this does not run for
        ' a user without access, and for a user with access the added argument 2 decides whether
        ' cmdAlta is shown.
        If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 227) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 227, 2)
        End If

        Seguridad = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        ' lblUsuario is filled only on the first load and is kept in ViewState, and its text is
        ' the user key passed to the search and paging helpers on later postbacks.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True for the chosen field and
        ' text.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before the rebind, and refreshGrid() reuses the stored
        ' sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Paging is turned off while search text is present and back on when the box is blank.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' The grid is rebound so that the new paging mode takes effect on this postback.
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            ' The footer is bound after all item rows, so Items.Count is final here, and with
            ' paging on it counts only the rows on the current page.
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

End Class
