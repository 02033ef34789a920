' Lists the users that are connected or blocked, lets the operator filter them by a chosen field,
' sort by column and disconnect the checked rows. Page_Load checks permissions on every request,
' and on the first load it fills the search combo and the grid. The sort state is split between
' lblSort, which holds the column last sorted ascending, and ViewState, which holds the field and
' direction, so that refreshGrid() with no arguments reapplies the last sort after filtering or
' disconnecting. Disconnecting sets the user's state to not connected and closes their open
' session row. The Multicuenta setting decides whether the session table is reached through the
' external or the regular database calls.
#Region " Namespaces "
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data

#End Region
#Region "Clase de Desconectar Usuarios"
Public Class prs_DesfirmarUsuario
    Inherits System.Web.UI.Page
    'Controles del Web Form
#Region " Controles "
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDesconectar As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Its value, 1, is written to IDEstadoUsuario when a user is disconnected.
    ''' </summary>
    Private Enum EstadoUsuario
        NoConectado = 1
    End Enum

#End Region

#Region " Metodos Generales "
#Region " Page_Init "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada.
        InitializeComponent()
    End Sub
#End Region
#Region "refreshGrid"
    ''' <summary>
    ''' Default listing, ordered by IDUsuario ascending until a column sort is chosen, which is then
    ''' kept. Storing IDUsuario in lblSort means a click on the same header next reverses the order.
    ''' </summary>
    Private Sub refreshGrid()
        Dim usuario As New Usuario_Class
        Dim ds As DataSet
        usuario.CampoOrdena = "IDUsuario"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = usuario.CampoOrdena
        usuario.TipoOrdena = "ASC"
        ' ViewState holds the mapped column, such as "U.Nombre", and not the raw sort expression,
        ' so it is passed to CampoOrdena unchanged.
        If ViewState("CampoOrdena") IsNot Nothing Then
            usuario.CampoOrdena = CStr(ViewState("CampoOrdena"))
            usuario.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        usuario.IDUsuario = User.Identity.Name
        ' Trim of blank or whitespace-only text gives "", which VB treats as equal to Nothing, so
        ' an empty search box lists every connected or blocked user.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = usuario.Selecciona(Usuario_Class.OpcionConsulta.SeleccionaConectadosBloqueados)
        Else
            ' The search field is picked by the dropdown's position, not by its text, so the
            ' combo's item order must match what ComboSeleccion expects.
            usuario.CampoBusca = usuario.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            usuario.ValorBusca = Trim(txtBusqueda.Text)
            ds = usuario.SeleccionaBusca(Usuario_Class.OpcionConsulta.SeleccionaConectadosBloqueados)
        End If

        If usuario.Err Then
            Common_Class.DisplayError(Me, usuario.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' DataGrid throws when CurrentPageIndex falls past the last page, which can happen
            ' when a filter shrinks the result. The retry binds again from the first page, and a
            ' second failure propagates.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If
        usuario = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Handles header clicks. Nombre and IDEstadoUsuario are qualified with "U." and any other
    ''' expression is used as given. Clicking Nombre with lblSort empty gives ASC and sets lblSort
    ''' to "Nombre". A second click gives DESC and clears lblSort, and a third click gives ASC
    ''' again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim usuario As New Usuario_Class
        Dim ds As DataSet
        Select Case _CampoOrdena
            Case "Nombre"
                usuario.CampoOrdena = "U.Nombre"
            Case "IDEstadoUsuario"
                usuario.CampoOrdena = "U.IDEstadoUsuario"
            Case Else
                usuario.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            usuario.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            usuario.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = usuario.CampoOrdena
        ViewState("TipoOrdena") = usuario.TipoOrdena

        ' Only Selecciona is called here, so a header click lists all connected or blocked users
        ' regardless of the search box. This bind has no page-index retry.
        ds = usuario.Selecciona(Usuario_Class.OpcionConsulta.SeleccionaConectadosBloqueados)
        If usuario.Err Then
            Common_Class.DisplayError(Me, usuario.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()
        End If
        usuario = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

#End Region
#Region "DesconectaUsuarios"
    ''' <summary>
    ''' Returns False only when the state update reports Err. Lookup or update failures while
    ''' closing the session are swallowed, so they never change the result.
    ''' </summary>
    Private Function DesconectaUsuario(ByVal _IDUsuario As String) As Boolean
        Dim usuario As New Usuario_Class
        Dim sesion As New Sesion_Class
        Dim sesionID As Integer = 0

        DesconectaUsuario = True
        usuario.IDUsuario = _IDUsuario
        usuario.IDEstadoUsuario = EstadoUsuario.NoConectado
        usuario.Modifica(Usuario_Class.TipoModificacion.EstadoUsuario)
        ' The open session is looked up after the state change. The lookup yields 0 when the query
        ' fails.
        sesionID = obtieneIDSesion(_IDUsuario)
        FinalizaSesion(sesionID)

        If usuario.Err Then
            Common_Class.DisplayError(Me, usuario.ErrorStr, False)
            DesconectaUsuario = False
        End If
    End Function
    ''' <summary>
    ''' Looks for the user's session that has no end time, comparing against the upper-cased ID with
    ''' single quotes doubled. A Multicuenta value of exactly "SI" sends the query to the external
    ''' database.
    ''' </summary>
    Function obtieneIDSesion(ByVal IDUsuario As String) As Integer
        Dim db As New DBNew_Class
        Dim sqlQry As String, sqlQry2 As String
        Dim ds As DataSet
        Dim Result As Integer = 0
        Try

            sqlQry2 = db.ObtienePrimerDato("Select Multicuenta From ConfiguracionSistema")
            sqlQry = "select IDSesion from sesion where IDUsuario = '" & UCase(Replace(IDUsuario, "'", "''")) & "' and FechaHoraFin is null"
            If sqlQry2 = "SI" Then
                Result = db.ObtienePrimerDatoExterna(sqlQry)
            Else
                Result = db.ObtienePrimerDato(sqlQry)
            End If

        Catch ex As Exception

            Result = 0
        Finally
            db = Nothing
            sqlQry = Nothing
        End Try

        Return (Result)

    End Function
    ''' <summary>
    ''' The Integer session ID arrives implicitly converted to String and is turned back into a
    ''' number with CLng before it is built into the update. Any exception is discarded, so callers
    ''' get no signal of failure.
    ''' </summary>
    Sub FinalizaSesion(ByVal IDSesion As String)
        Dim db As New DBNew_Class
        Dim sqlQry As String, sqlQry2 As String
        Try
            sqlQry2 = db.ObtienePrimerDato("Select Multicuenta From ConfiguracionSistema")
            sqlQry = "update  sesion set FechaHoraFin=" & General_Module.FormateaFechaHora(Date.Now)
            sqlQry += " where idSesion =" & CLng(IDSesion)
            If sqlQry2 = "SI" Then
                db.EjecutaQueryExterna(sqlQry)
            Else
                db.EjecutaQuery(sqlQry)
            End If


        Catch ex As Exception

        Finally
            db = Nothing
            sqlQry = Nothing


        End Try

    End Sub
#End Region

#Region "Page_Load"
    Private Sub IniciaCamposGrid()
        Dim usuario As New Usuario_Class
        usuario.ComboBusqueda(ddlBusqueda, False)
        If usuario.Err Then
            Common_Class.DisplayError(Me, usuario.ErrorStr, False)
        End If
        usuario = Nothing
    End Sub
    ''' <summary>
    ''' On a postback the security cookie is removed first. The role comes from Session("Rol"), and
    ''' a failed check redirects to the invalid-access page. Response.Redirect ends the request, so
    ''' the rest of Page_Load does not run.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            seguridad.EliminaCookie(Page)
        End If
        If Not seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.Sistemas.Personal, Seguridad_Class.ModulosPersonal.Reportes, Seguridad_Class.GrupoOpciones.ReportePersonal) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        seguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
            ' Wires the header checkbox to the client-side SelectAll function, passing its
            ' rendered ClientID so the script can find it.
            CType(FindControl("chkAsigAll"), CheckBox).Attributes.Add("onclick", "javascript:SelectAll('" & CType(FindControl("chkAsigAll"), CheckBox).ClientID & "')")
        End If
    End Sub
#End Region


#End Region

#Region "Eventos operaciones"
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub


    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    ''' <summary>
    ''' Walks the grid rows, reading the checkbox from the last column and the user ID from the
    ''' first cell. It stops at the first checked row that is the signed-in user or that fails to
    ''' disconnect. For example, with rows A, self and C all checked, A is disconnected, the warning
    ''' is shown, C is left alone and the grid is not refreshed.
    ''' </summary>
    Private Sub cmdDesconectar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDesconectar.ServerClick
        Dim I As Long
        Dim Cont As Long
        Dim strVar As String
        Dim Var_Aux As Boolean
        Dim count As Long
        Dim chkBorrar As CheckBox

        Cont = DGDatos.Items.Count
        Var_Aux = False
        Try

            count = Cont - 1
            For I = 0 To count
                chkBorrar = CType(DGDatos.Items(I).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox)
                If chkBorrar.Checked = True Then
                    Var_Aux = True
                    strVar = DGDatos.Items(I).Cells(0).Text
                    ' Compares against the signed-in user ignoring case.
                    If UCase(strVar) = UCase(User.Identity.Name) Then
                        Common_Class.DisplayMsg(Me, "Desconectar usuario", "No se permite desconectar al mismo usuario que esta firmado.", False)
                        Exit Sub
                    Else
                        If Not DesconectaUsuario(strVar) Then
                            Exit Sub
                        End If
                    End If
                End If
            Next
            ' Var_Aux becomes True once any checked row is seen, so the success message and
            ' refresh happen only when at least one row was selected and the loop finished.
            If Var_Aux Then
                Common_Class.DisplayMsg(Me, "Desconectar usuario", "Exito en la desconeccion o desbloqueo del(los) usuario(s)", False)
                refreshGrid()
            Else
                Common_Class.DisplayMsg(Me, "Desconectar usuario", "Seleccionar al menos un usuario", False)
            End If

        Catch ex As Exception

            Common_Class.DisplayMsg(Me, "Desconectar usuario", ex.Message, False)
        End Try
    End Sub

#End Region

End Class
#End Region
