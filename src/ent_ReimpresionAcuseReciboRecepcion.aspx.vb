' Lists a warehouse's transport receptions, current or historical, in a paged and sortable grid
' with an optional search, and reports which receptions an entry document belongs to. Page_Load
' checks permissions on every request; on the first request Inicializa fills the type list,
' prepares the search combo, restores the warehouse and type saved for this user and page, and
' calls AplicaFiltro. AplicaFiltro is the single refresh path: it looks up the warehouse name and
' sends control to Recepcion or Historico, with or without a sort field. lblSort and
' ViewState("CampoOrdena") together hold the sort state that sorting and paging rely on.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ent_ReimpresionAcuseReciboRecepcion
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkPDF As System.Web.UI.WebControls.CheckBox
    Protected WithEvents rblTipoReporte As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlTipo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdRecepcion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDDocumentoIngreso As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Passed as IDTipoTransaccion only by the two Historico overloads, so history rows are limited
    ''' to that transaction type while current receptions are not.
    ''' </summary>
    Private Enum TipoTransaccion
        RegistraEntrada = 37
    End Enum
    ''' <summary>
    ''' The member names become the ddlTipo item texts, and AplicaFiltro and
    ''' ddlTipo_SelectedIndexChanged compare SelectedValue against Tipo.Vigente.ToString, so
    ''' renaming a member changes which query runs.
    ''' </summary>
    Private Enum Tipo
        Vigente
        Histórico
    End Enum
    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Persists the warehouse and the selected type index under keys built from the page path plus
    ''' a suffix, scoped by the user in lblUsuario; ObtieneValores reads the same keys, so both
    ''' suffixes must stay identical in the two methods.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Variables_PC As New VariablesPC_Class
        Variables_PC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        Variables_PC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Tipo", ddlTipo.SelectedIndex)

        If Variables_PC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub
    ''' <summary>
    ''' Default history load: sorted ascending by IDRecepcionTransporte then FechaHora, and lblSort
    ''' records that string so a later toggle compares against it.
    ''' </summary>
    Private Sub Historico()
        Dim EntSal As New HistTransRecepcionTransporte_Class
        Dim dsDatos As DataSet

        EntSal.CampoOrdena = "IDRecepcionTransporte,FechaHora"
        lblSort.Text = EntSal.CampoOrdena
        EntSal.TipoOrdena = "ASC"

        EntSal.IDTipoTransaccion = TipoTransaccion.RegistraEntrada
        ' AplicaFiltro only calls this after IsNumeric(txtIDBodega.Text) is True, so the
        ' conversion is guarded there.
        EntSal.IDBodega = CLng(txtIDBodega.Text)
        EntSal.IDCompania = CLng(Session("Cia"))
        ' A string compared with Nothing in VB is compared as empty, so blank or all-space search
        ' text takes the unfiltered Selecciona query.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = EntSal.Selecciona
        Else
            ' The dropdown index is turned into the field to search by the data class.
            EntSal.CampoBusca = EntSal.ComboSeleccion(ddlBusqueda.SelectedIndex)
            EntSal.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = EntSal.SeleccionaBusca
        End If
        If EntSal.Err Then
            Common_Class.DisplayError(Me, EntSal.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            ' If binding throws, the grid is reset to page 0 and bound again; a DataGrid rejects a
            ' CurrentPageIndex beyond its page count, e.g. staying on page 5 after a search leaves
            ' only 3 pages.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' Items.Count counts the rows on the shown page; only a non-empty result saves the
                ' warehouse and type, otherwise the grid is bound to Nothing so rows from an
                ' earlier query do not remain.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        EntSal = Nothing

        ' Guarded because dsDatos can still be Nothing here; the DataSet is released only after
        ' the grid has been bound.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Sort-by-field variant of Historico; the bare grid sort expressions IDBodega and
    ''' IDTipoRecepcion are given the HTR prefix and any other expression is passed on unchanged.
    ''' </summary>
    Private Sub Historico(ByVal _CampoOrdena As String)
        Dim EntSal As New HistTransRecepcionTransporte_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                EntSal.CampoOrdena = "HTR.IDBodega"
            Case "IDTipoRecepcion"
                EntSal.CampoOrdena = "HTR.IDTipoRecepcion"
            Case Else
                EntSal.CampoOrdena = _CampoOrdena
        End Select


        ' Toggles direction: clicking the field already in lblSort sorts DESC and clears lblSort,
        ' so a third click sorts ASC again. Example: FechaHora gives ASC with lblSort=FechaHora,
        ' again gives DESC with lblSort empty. The comparison uses the unprefixed name.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            EntSal.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            EntSal.TipoOrdena = "ASC"
        End If

        EntSal.IDTipoTransaccion = TipoTransaccion.RegistraEntrada
        EntSal.IDBodega = CLng(txtIDBodega.Text)
        EntSal.IDCompania = CLng(Session("Cia"))
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = EntSal.Selecciona
        Else
            EntSal.CampoBusca = EntSal.ComboSeleccion(ddlBusqueda.SelectedIndex)
            EntSal.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = EntSal.SeleccionaBusca
        End If
        If EntSal.Err Then
            Common_Class.DisplayError(Me, EntSal.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        EntSal = Nothing
    End Sub

    ''' <summary>
    ''' Current-reception counterpart of Historico: same bind, retry and save flow, default sort by
    ''' IDRecepcionTransporte, and no transaction-type filter.
    ''' </summary>
    Private Sub Recepcion()
        Dim EntSal As New RecepcionTransporte_Class
        Dim dsDatos As DataSet

        EntSal.CampoOrdena = "IDRecepcionTransporte"
        lblSort.Text = EntSal.CampoOrdena
        EntSal.TipoOrdena = "ASC"

        EntSal.IDBodega = CLng(txtIDBodega.Text)
        EntSal.IDCompania = CLng(Session("Cia"))
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = EntSal.Selecciona
        Else
            EntSal.CampoBusca = EntSal.ComboSeleccion(ddlBusqueda.SelectedIndex)
            EntSal.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = EntSal.SeleccionaBusca
        End If
        If EntSal.Err Then
            Common_Class.DisplayError(Me, EntSal.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        EntSal = Nothing

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same as Historico(String) but the two mapped sort fields take the R prefix used by the
    ''' current-reception query.
    ''' </summary>
    Private Sub Recepcion(ByVal _CampoOrdena As String)
        Dim EntSal As New RecepcionTransporte_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                EntSal.CampoOrdena = "R.IDBodega"
            Case "IDTipoRecepcion"
                EntSal.CampoOrdena = "R.IDTipoRecepcion"
            Case Else
                EntSal.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            EntSal.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            EntSal.TipoOrdena = "ASC"
        End If

        EntSal.IDBodega = CLng(txtIDBodega.Text)
        EntSal.IDCompania = CLng(Session("Cia"))
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = EntSal.Selecciona
        Else
            EntSal.CampoBusca = EntSal.ComboSeleccion(ddlBusqueda.SelectedIndex)
            EntSal.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = EntSal.SeleccionaBusca
        End If
        If EntSal.Err Then
            Common_Class.DisplayError(Me, EntSal.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        EntSal = Nothing

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

    End Sub
    ''' <summary>
    ''' A non-numeric warehouse clears the name and returns without querying, so the grid keeps its
    ''' previous contents. Any type other than Vigente, including Histórico, runs the history query;
    ''' an empty sort field counts as none.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If IsNumeric(txtIDBodega.Text) Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            If ddlTipo.SelectedValue = Tipo.Vigente.ToString Then
                If _CampoOrdena = Nothing Then
                    Recepcion()
                Else
                    Recepcion(_CampoOrdena)
                End If
            Else
                If _CampoOrdena = Nothing Then
                    Historico()
                Else
                    Historico(_CampoOrdena)
                End If
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The search combo is always filled from RecepcionTransporte_Class, yet Historico passes the
    ''' same SelectedIndex to the history class's ComboSeleccion, so both lists need matching order.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim Casilla_Class As New RecepcionTransporte_Class

        Casilla_Class.ComboBusqueda(ddlBusqueda)
        If Casilla_Class.Err Then
            Common_Class.DisplayError(Me, Casilla_Class.ErrorStr, False)
        Else
            ' Runs only when the combo loaded without error, restoring the search field and text
            ' saved for this user and page.
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        End If

        Casilla_Class = Nothing
    End Sub
    ''' <summary>
    ''' Restores by index rather than text, so it relies on Inicializa adding the ddlTipo items
    ''' first and in the same order as when the index was saved.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim Variables_PC As New VariablesPC_Class

        txtIDBodega.Text = Variables_PC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        ddlTipo.SelectedIndex = CInt(Variables_PC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Tipo"))

        Variables_PC = Nothing
    End Sub
    Private Sub InicializaForma()
        ObtieneValores()

        AplicaFiltro()
    End Sub
    Private Sub Inicializa()
        ' Items go in as Vigente at index 0 and Histórico at index 1 before ObtieneValores sets
        ' SelectedIndex.
        ddlTipo.Items.Add(Tipo.Vigente.ToString)
        ddlTipo.Items.Add(Tipo.Histórico.ToString)

        IniciaCamposGrid()

        InicializaForma()
    End Sub
    ''' <summary>
    ''' On a postback the cookie is removed before validation. A failed check redirects;
    ''' Response.Redirect ends the response by default, so nothing after it runs for that request.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Permisos_Class As New Seguridad_Class

        If Page.IsPostBack Then
            Permisos_Class.EliminaCookie(Me.Page)
        End If

        If Not Permisos_Class.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.TipoPermiso.tpForma, Seguridad_Class.TipoPermiso.tpPage, 31, Seguridad_Class.TipoPermiso.tpBoton_Imprimir) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Permisos_Class = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, postbacks included, while the controls are initialised only on
        ' the first request.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' Stored so DGDatos_PageIndexChanged can reapply the same field when the page changes.
        ViewState("CampoOrdena") = e.SortExpression
        AplicaFiltro(e.SortExpression)
    End Sub
    ''' <summary>
    ''' Each sorted query flips lblSort, so lblSort is pre-flipped here to keep the current
    ''' direction. Sorted ASC by X: lblSort=X is cleared, the query sees a mismatch and stays ASC.
    ''' Sorted DESC: lblSort is empty and is set to X, the query sees a match and stays DESC. With
    ''' no stored field the default sort is used.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        Dim Campo As String = CStr(ViewState("CampoOrdena"))
        ' Set before AplicaFiltro so the new page index is used by the bind.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        If Campo <> Nothing AndAlso lblSort.Text = Campo Then
            lblSort.Text = Nothing
            AplicaFiltro(Campo)
        ElseIf Campo <> Nothing AndAlso lblSort.Text = Nothing Then
            lblSort.Text = Campo
            AplicaFiltro(Campo)
        Else
            AplicaFiltro()
        End If
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so this shows the rows on the current
                ' page, not the total found.
                e.Item.Cells.Item(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The search is saved first and the grid is refreshed only when EscribeBusqueda returns
        ' True.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            AplicaFiltro()
        End If
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' The query runs again so the grid is rebound with the new paging mode.
        AplicaFiltro()
    End Sub
    Private Sub ddlTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlTipo.SelectedIndexChanged
        AplicaFiltro()

        ' The PDF and report-type options appear only for the history view; for Vigente they are
        ' hidden and the PDF box is unchecked.
        chkPDF.Visible = True
        rblTipoReporte.Visible = True
        If ddlTipo.SelectedValue = Tipo.Vigente.ToString Then
            chkPDF.Visible = False
            chkPDF.Checked = False
            rblTipoReporte.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' Builds one T-SQL batch that gathers every reception linked to the typed document from both
    ''' the current and history tables; UNION removes pairs found in both.
    ''' </summary>
    Private Sub cmdRecepcion_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRecepcion.ServerClick
        Dim mydb As New DBNew_Class
        Dim sqlStr As String
        Dim myStr As String
        sqlStr = "     declare @Recepcion as VarChar(200)"
        sqlStr += "    set @Recepcion=''"
        ' Each id is placed before the text built so far, so ids 7 then 12 give "7, " then "12, 7,
        ' ", with a trailing separator. The VarChar(200) variable keeps at most 200 characters.
        sqlStr += "    select @Recepcion=IDRecepcionTransporte+', '+@Recepcion from ("
        sqlStr += "    select idrecepciontransporte,iddocumentoingreso from recepciondoctoingreso"
        sqlStr += "    union"
        sqlStr += "    select idrecepciontransporte,iddocumentoingreso from HistRecepcionDetIngreso)a"
        ' Single quotes are doubled so the typed document id stays inside the SQL string literal.
        sqlStr += "    where iddocumentoingreso='" + txtIDDocumentoIngreso.Text.Trim.Replace("'", "''") + "'"
        sqlStr += "    select @Recepcion"

        myStr = mydb.ObtienePrimerDato(sqlStr)
        ' No matching rows leaves the variable as its empty start value, which is replaced by a
        ' message.
        If myStr.Trim = "" Then
            myStr = "El documento no esta asociado a ninguna Recepción."
        End If

        Common_Class.DisplayMsg(Me, "Recepción", myStr, False)
        ' The connection object is disposed after the message is queued.
        mydb.Dispose()
    End Sub
End Class
