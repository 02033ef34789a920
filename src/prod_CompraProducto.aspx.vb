' Shows a purchase calendar of product requirements for one warehouse and company, filtered by a
' weekday, and lets the user run a purchase calculation for that day. Page_Load checks permissions
' on every request; on the first load, Inicializa takes the company from the session, sets today's
' date and weekday, restores the user's saved warehouse ID, and queries the grid through
' AplicaFiltro. Changing the day dropdown goes through ValidaDia. It branches on today's weekday
' name, kept in txtDiaHoy, to a routine that either sets txtFecha to the date of the chosen day or
' rejects a day earlier in the week. Column sorts are kept in ViewState, so later refreshGrid
' calls reuse them, and each non-empty query saves the warehouse and company IDs through
' EscribeValores.
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports LORSANIX.Common_Class

Public Class prod_CompraProducto
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCalcular As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdComprarProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtFecha As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents txtDia As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlDia As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtDiaHoy As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Today is Sunday, so every day can be chosen. Sunday maps to today (offset 0) and Monday
    ''' through Saturday map 1 to 6 days ahead. For example, choosing Jueves gives Date.Now plus 4
    ''' days.
    ''' </summary>
    Private Sub Domingo()
        txtDia.Text = ddlDia.SelectedValue
        Select Case ddlDia.SelectedValue
            Case "Lunes"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, Date.Now()))
            Case "Martes"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 2, Date.Now()))
            Case "Miercoles"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 3, Date.Now()))
            Case "Jueves"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 4, Date.Now()))
            Case "Viernes"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 5, Date.Now()))
            Case "Sabado"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 6, Date.Now()))
            Case "Domingo"
                txtFecha.Text = ConvierteFecha(Date.Now())
        End Select
    End Sub

    ''' <summary>
    ''' Today is Saturday, so only Saturday (offset 0) and Sunday (offset 1) are accepted. Choosing
    ''' Monday to Friday sets the dropdown to index 5, copies that item's value into txtDia, shows a
    ''' message and leaves txtFecha unchanged.
    ''' </summary>
    Private Sub Sabado()
        txtDia.Text = ddlDia.SelectedValue
        Select Case ddlDia.SelectedValue
            Case "Lunes"
                ddlDia.SelectedIndex = 5
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Lunes", False)
            Case "Martes"
                ddlDia.SelectedIndex = 5
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Martes", False)
            Case "Miercoles"
                ddlDia.SelectedIndex = 5
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Miercoles", False)
            Case "Jueves"
                ddlDia.SelectedIndex = 5
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Jueves", False)
            Case "Viernes"
                ddlDia.SelectedIndex = 5
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Viernes", False)
            Case "Sabado"
                txtFecha.Text = ConvierteFecha(Date.Now())
            Case "Domingo"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, Date.Now()))
        End Select
    End Sub

    ''' <summary>
    ''' Today is Friday: Friday, Saturday and Sunday give offsets 0, 1 and 2. Choosing Monday to
    ''' Thursday resets the dropdown to index 4, updates txtDia and shows a message, with no date
    ''' change.
    ''' </summary>
    Private Sub Viernes()
        txtDia.Text = ddlDia.SelectedValue
        Select Case ddlDia.SelectedValue
            Case "Lunes"
                ddlDia.SelectedIndex = 4
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Lunes", False)
            Case "Martes"
                ddlDia.SelectedIndex = 4
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Martes", False)
            Case "Miercoles"
                ddlDia.SelectedIndex = 4
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Miercoles", False)
            Case "Jueves"
                ddlDia.SelectedIndex = 4
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Jueves", False)
            Case "Viernes"
                txtFecha.Text = ConvierteFecha(Date.Now())
            Case "Sabado"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, Date.Now()))
            Case "Domingo"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 2, Date.Now()))
        End Select
    End Sub

    ''' <summary>
    ''' Today is Thursday: Thursday to Sunday give offsets 0 to 3. Choosing an earlier day resets
    ''' the dropdown to index 3 and reports it. The reset index rises by one for each later weekday
    ''' routine (Martes 1 up to Sabado 5).
    ''' </summary>
    Private Sub Jueves()
        txtDia.Text = ddlDia.SelectedValue
        Select Case ddlDia.SelectedValue
            Case "Lunes"
                ddlDia.SelectedIndex = 3
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Lunes", False)
            Case "Martes"
                ddlDia.SelectedIndex = 3
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Martes", False)
            Case "Miercoles"
                ddlDia.SelectedIndex = 3
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Miercoles", False)
            Case "Jueves"
                txtFecha.Text = ConvierteFecha(Date.Now())
            Case "Viernes"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, Date.Now()))
            Case "Sabado"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 2, Date.Now()))
            Case "Domingo"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 3, Date.Now()))
        End Select
    End Sub

    ''' <summary>
    ''' Today is Wednesday: Wednesday to Sunday give offsets 0 to 4. Choosing Monday or Tuesday
    ''' resets the dropdown to index 2 and reports it.
    ''' </summary>
    Private Sub Miercoles()
        txtDia.Text = ddlDia.SelectedValue
        Select Case ddlDia.SelectedValue
            Case "Lunes"
                ddlDia.SelectedIndex = 2
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Lunes", False)
            Case "Martes"
                ddlDia.SelectedIndex = 2
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Martes", False)
            Case "Miercoles"
                txtFecha.Text = ConvierteFecha(Date.Now())
            Case "Jueves"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, Date.Now()))
            Case "Viernes"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 2, Date.Now()))
            Case "Sabado"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 3, Date.Now()))
            Case "Domingo"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 4, Date.Now()))
        End Select
    End Sub

    ''' <summary>
    ''' Today is Tuesday: Tuesday to Sunday give offsets 0 to 5. Only Monday is rejected, and it
    ''' resets the dropdown to index 1.
    ''' </summary>
    Private Sub Martes()
        txtDia.Text = ddlDia.SelectedValue
        Select Case ddlDia.SelectedValue
            Case "Lunes"
                ddlDia.SelectedIndex = 1
                txtDia.Text = ddlDia.SelectedValue
                DisplayError(Me, "No se puede seleccionar el Lunes", False)
            Case "Martes"
                txtFecha.Text = ConvierteFecha(Date.Now())
            Case "Miercoles"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, Date.Now()))
            Case "Jueves"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 2, Date.Now()))
            Case "Viernes"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 3, Date.Now()))
            Case "Sabado"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 4, Date.Now()))
            Case "Domingo"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 5, Date.Now()))
        End Select
    End Sub

    ''' <summary>
    ''' Today is Monday, so no day is rejected and Monday to Sunday give offsets 0 to 6. For
    ''' example, choosing Domingo sets txtFecha to Date.Now plus 6 days.
    ''' </summary>
    Private Sub Lunes()
        txtDia.Text = ddlDia.SelectedValue
        Select Case ddlDia.SelectedValue
            Case "Lunes"
                txtFecha.Text = ConvierteFecha(Date.Now())
            Case "Martes"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, Date.Now()))
            Case "Miercoles"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 2, Date.Now()))
            Case "Jueves"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 3, Date.Now()))
            Case "Viernes"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 4, Date.Now()))
            Case "Sabado"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 5, Date.Now()))
            Case "Domingo"
                txtFecha.Text = ConvierteFecha(DateAdd(DateInterval.Day, 6, Date.Now()))
        End Select
    End Sub

    ''' <summary>
    ''' Empties the grid first, so rows queried for the previous day are not shown next to the new
    ''' date. The grid is not requeried here.
    ''' </summary>
    Private Sub ValidaDia()
        DGDatos.DataSource = Nothing
        DGDatos.DataBind()

        ' Branches on the day name stored at first load, not on the current clock. A value that
        ' matches no case only leaves the grid cleared. The chosen routine still adds its offset
        ' to the current Date.Now.
        Select Case txtDiaHoy.Text
            Case "Lunes"
                Lunes()
            Case "Martes"
                Martes()
            Case "Miercoles"
                Miercoles()
            Case "Jueves"
                Jueves()
            Case "Viernes"
                Viernes()
            Case "Sabado"
                Sabado()
            Case "Domingo"
                Domingo()
        End Select

    End Sub


    ''' <summary>
    ''' Saves the warehouse and company IDs for this user, keyed by the page path plus a suffix.
    ''' ObtieneValores reads back only the IDBodega key on a later first load.
    ''' </summary>
    Private Sub EscribeValores()
        Dim vl_VariablePC As New VariablesPC_Class

        vl_VariablePC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega", txtIDBodega.Text)
        vl_VariablePC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDCompania", txtIDCompania.Text)

        If vl_VariablePC.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Queries the purchase calendar with the saved sort, or by default with "RP.IDCompania,
    ''' RP.IDProducto" ascending. lblSort takes the default text only while no sort has been saved,
    ''' so the first header click on any column sorts it ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim vl_consulta As New RequerimientoProducto_Class

        vl_consulta.CampoOrdena = "RP.IDCompania, RP.IDProducto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = vl_consulta.CampoOrdena
        vl_consulta.TipoOrdena = "ASC"
        ' ViewState("CampoOrdena") is set only by the sort overload, which always writes
        ' TipoOrdena with it, so both values are present together.
        If ViewState("CampoOrdena") IsNot Nothing Then
            vl_consulta.CampoOrdena = CStr(ViewState("CampoOrdena"))
            vl_consulta.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' CLng throws on empty or non-numeric text, so callers reach this only after checking that
        ' txtIDBodega is not empty.
        vl_consulta.IDBodega = CLng(txtIDBodega.Text)
        vl_consulta.IDCompania = CLng(txtIDCompania.Text)
        vl_consulta.Dia = txtDia.Text.Trim

        DGDatos.DataSource = vl_consulta.Selecciona(RequerimientoProducto_Class.TipoConsulta.CalendarioCompra)
        If Not vl_consulta.Err Then
            chkPaginacion.Enabled = True
            DGDatos.DataBind()

            ' Values are saved only when the query returns rows. An empty result is rebound to
            ' Nothing so the grid shows nothing.
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        Else
            DisplayError(Me, vl_consulta.ErrorStr, False)
        End If
        vl_consulta = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. If the expression equals lblSort, it sorts descending and clears
    ''' lblSort; otherwise it sorts ascending and stores the expression. Example: clicking
    ''' IDProducto gives ASC, clicking it again gives DESC, and a third click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim vl_consulta As New RequerimientoProducto_Class

        ' IDProducto is the only expression given the RP prefix; any other sort expression is
        ' passed through unchanged.
        Select Case _CampoOrdena
            Case "IDProducto"
                vl_consulta.CampoOrdena = "RP.IDProducto"
            Case Else
                vl_consulta.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw expression, such as "IDProducto", while ViewState holds the mapped
        ' field, such as "RP.IDProducto". The toggle compares against the raw one.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            vl_consulta.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            vl_consulta.TipoOrdena = "ASC"
        End If
        ' Saving the field and direction lets the parameterless refreshGrid keep this order after
        ' a purchase calculation, a paging toggle or a filter.
        ViewState("CampoOrdena") = vl_consulta.CampoOrdena
        ViewState("TipoOrdena") = vl_consulta.TipoOrdena

        vl_consulta.IDBodega = CLng(txtIDBodega.Text)
        vl_consulta.IDCompania = CLng(txtIDCompania.Text)
        vl_consulta.Dia = txtDia.Text.Trim

        DGDatos.DataSource = vl_consulta.Selecciona(RequerimientoProducto_Class.TipoConsulta.CalendarioCompra)
        If Not vl_consulta.Err Then
            chkPaginacion.Enabled = True
            DGDatos.DataBind()

            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        Else
            DisplayError(Me, vl_consulta.ErrorStr, False)
        End If
        vl_consulta = Nothing
    End Sub


    ''' <summary>
    ''' Runs the purchase calculation for the warehouse, company, selected day and user. On success
    ''' it clears and requeries the grid; on error it shows the message and leaves the grid as it
    ''' was.
    ''' </summary>
    Private Sub CalculaCompraProducto()
        Dim vl_consulta As New CompraProducto_Class

        ' Only the warehouse is checked for empty text. CLng on txtIDCompania throws if the
        ' session gave no numeric company.
        If txtIDBodega.Text <> Nothing Then
            vl_consulta.CompraProducto(CLng(txtIDBodega.Text), CLng(txtIDCompania.Text), txtDia.Text.Trim, lblUsuario.Text)
            If Not vl_consulta.Err Then
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
                refreshGrid()
            Else
                DisplayError(Me, vl_consulta.ErrorStr, False)
            End If
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If

        vl_consulta = Nothing
    End Sub

    ''' <summary>
    ''' Refreshes the warehouse name from its ID and requeries the grid with the current sort. With
    ''' no warehouse it only clears the grid.
    ''' </summary>
    Private Sub AplicaFiltro()
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            refreshGrid()
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Restores only the warehouse ID. If nothing was saved, the field is left without a value and
    ''' Inicializa skips the query.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim vl_VariablePC As New VariablesPC_Class

        txtIDBodega.Text = vl_VariablePC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega")

        vl_VariablePC = Nothing
    End Sub

    Private Sub Inicializa()
        'Básicas
        txtIDCompania.Text = Session("Cia")
        ' The company comes from the session on every first load, not from the saved page values.
        txtNombreCompania.Text = Session("CiaDesc")
        txtFecha.Text = ConvierteFecha(Date.Now)
        ' DatePart counts weekdays with Sunday as 1 through Saturday as 7, and DiaDeSemana turns
        ' that number into the name used by the dropdown and the Select Case branches.
        txtDia.Text = DiaDeSemana(DatePart(DateInterval.Weekday, Date.Now, Microsoft.VisualBasic.FirstDayOfWeek.Sunday))
        ' Keeps today's name fixed for ValidaDia, while txtDia follows the user's later choice.
        txtDiaHoy.Text = txtDia.Text
        LlenacomboDia(ddlDia)

        ' The name must match an item filled by LlenacomboDia for the dropdown to show today.
        ddlDia.SelectedValue = txtDia.Text

        ObtieneValores()
        'Aplica Filtro, dependiendo de los valores ingresados
        '---------------------------------------------------
        If txtIDBodega.Text <> Nothing Then
            AplicaFiltro()
        End If

    End Sub

    ''' <summary>
    ''' On postbacks the cookie is removed through EliminaCookie before the check. If Valida fails
    ''' for the user and the session role, the request is redirected to the invalid-access page, and
    ''' Response.Redirect ends the response, so Page_Load goes no further.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim vl_Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            vl_Seguridad.EliminaCookie(Page)
        End If

        If Not vl_Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 4, 35) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        vl_Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, but initialization runs only on the first load.
    ''' Postbacks rely on the control values kept in ViewState.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' The purchase calculation runs only from this button; changing the day does not run it.
    ''' </summary>
    Private Sub cmdCalcular_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCalcular.ServerClick
        CalculaCompraProducto()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' In the footer row, Items.Count is the number of item rows already bound, which is the
    ''' current page's rows when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

    ''' <summary>
    ''' Switches grid paging to match the checkbox, then requeries so the grid is rebound with the
    ''' new setting.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' Requerying through AplicaFiltro also keeps the last column sort.
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Checks the new day against today's weekday and updates txtDia and txtFecha. The grid is left
    ''' empty until the next query.
    ''' </summary>
    Private Sub ddlDia_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlDia.SelectedIndexChanged
        ValidaDia()
    End Sub

End Class
