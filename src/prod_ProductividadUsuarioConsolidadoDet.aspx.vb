''' <summary>
''' Shows a grid of transaction data for one warehouse, company, date range and transaction class,
''' using filter values stored per user by the consolidated productivity page. Page_Load checks
''' permissions on every request; only on the first load does it record the user name, load the
''' filters through Inicializa and bind the grid. A header click calls the sorting overload of
''' refreshGrid, which flips the direction and saves it in ViewState. Paging and the paging checkbox
''' call the parameterless overload, which reuses that saved sort. After any bind that yields rows,
''' the current transaction class is written back for the user.
''' </summary>
Public Class prod_ProductividadUsuarioConsolidadoDet
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The numbers match the text in txtClaseTransaccion, and each one picks both a query option in
    ''' refreshGrid and a caption in Inicializa. Any other number matches no case, so no query runs;
    ''' text that is not numeric makes CInt throw.
    ''' </summary>
    Private Enum TipoTransaccion As Integer
        General = 0
        Ingreso = 1
        MovimientoInterno = 2
        Salida = 3
    End Enum

    ''' <summary>
    ''' Stores the transaction class under the user's name, so that ObtieneValores can read it back
    ''' when a later request has no ClaseTransaccion in its query string. It is called only after a
    ''' bind that produced rows.
    ''' </summary>
    Private Sub EscribeValores()
        Dim oVariablesPC As New VariablesPC_Class

        oVariablesPC.Escribe(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.ClaseTransaccion", txtClaseTransaccion.Text)
        If oVariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    Private Sub refreshGrid()
        Dim oDataSet As DataSet
        Dim oTransConjuntoDet As New TransConjunto_Class

        ' Paging and toggling paging call this overload, so they keep the last column sort
        ' (ascending Trans.IDUsuario until one is chosen).
        oTransConjuntoDet.CampoOrdena = "Trans.IDUsuario"
        ' The sort overload compares the raw sort expression with lblSort. A header expression of
        ' IDUsuario therefore does not equal this seeded value, so the first click on that column
        ' still sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oTransConjuntoDet.CampoOrdena
        oTransConjuntoDet.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oTransConjuntoDet.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oTransConjuntoDet.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' CLng throws on empty or non-numeric text, so the stored warehouse and company values
        ' must be numbers.
        oTransConjuntoDet.IDBodega = CLng(txtIDBodega.Text)
        oTransConjuntoDet.IDCompania = CLng(txtIDCompania.Text)

        ' In VB, comparing a string with Nothing treats Nothing as an empty string, so a blank
        ' date leaves that bound unset.
        If txtFechaInicial.Text <> Nothing Then
            oTransConjuntoDet.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            ' Setting the end to 23:59:59 makes the final day inclusive: a final date of one day
            ' covers every transaction up to the last second of that day.
            oTransConjuntoDet.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        Select Case CInt(txtClaseTransaccion.Text)
            Case TipoTransaccion.General
                oDataSet = oTransConjuntoDet.Selecciona(TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoIMS)
            Case TipoTransaccion.Ingreso
                oDataSet = oTransConjuntoDet.Selecciona(TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoPorIngreso)
            Case TipoTransaccion.MovimientoInterno
                oDataSet = oTransConjuntoDet.Selecciona(TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoPorMovtoInterno)
            Case TipoTransaccion.Salida
                oDataSet = oTransConjuntoDet.Selecciona(TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoPorSalida)
        End Select

        ' On a query error the grid is not rebound, so it keeps whatever it showed before.
        If oTransConjuntoDet.Err Then
            Common_Class.DisplayError(Me, oTransConjuntoDet.ErrorStr, False)
        Else
            DGDatos.DataSource = oDataSet
            ' If CurrentPageIndex is past the new page count, DataBind throws. For example, a user
            ' on page 3 whose new result fills only 2 pages is reset to page 0 and the grid is
            ' rebound.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' Finally runs whether or not the retry was needed. With no rows, the grid is
                ' bound to Nothing so it renders empty, and the class is not saved.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        ' The dataset is disposed only after binding, because the grid items have already been
        ' created from it by then.
        If oDataSet IsNot Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        oTransConjuntoDet = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oDataSet As DataSet
        Dim oTransConjuntoDet As New TransConjunto_Class

        ' IDUsuario is qualified with its table name; every other sort expression is passed to the
        ' query unchanged.
        Select Case _CampoOrdena
            Case "IDUsuario"
                oTransConjuntoDet.CampoOrdena = "Trans.IDUsuario"
            Case Else
                oTransConjuntoDet.CampoOrdena = _CampoOrdena
        End Select
        ' The sort direction toggles per column. The first click stores the expression in lblSort
        ' and sorts ascending. A second click on the same column matches, clears lblSort and sorts
        ' descending, and a third click sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oTransConjuntoDet.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oTransConjuntoDet.TipoOrdena = "ASC"
        End If
        ' Saved so that the parameterless overload, used by paging and the paging toggle, keeps
        ' this column and direction.
        ViewState("CampoOrdena") = oTransConjuntoDet.CampoOrdena
        ViewState("TipoOrdena") = oTransConjuntoDet.TipoOrdena

        oTransConjuntoDet.IDBodega = CLng(txtIDBodega.Text)
        oTransConjuntoDet.IDCompania = CLng(txtIDCompania.Text)

        If txtFechaInicial.Text <> Nothing Then
            oTransConjuntoDet.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            oTransConjuntoDet.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        Select Case CInt(txtClaseTransaccion.Text)
            Case TipoTransaccion.General
                oDataSet = oTransConjuntoDet.Selecciona(TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoIMS)
            Case TipoTransaccion.Ingreso
                oDataSet = oTransConjuntoDet.Selecciona(TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoPorIngreso)
            Case TipoTransaccion.MovimientoInterno
                oDataSet = oTransConjuntoDet.Selecciona(TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoPorMovtoInterno)
            Case TipoTransaccion.Salida
                oDataSet = oTransConjuntoDet.Selecciona(TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoPorSalida)
        End Select

        If oTransConjuntoDet.Err Then
            Common_Class.DisplayError(Me, oTransConjuntoDet.ErrorStr, False)
        Else
            DGDatos.DataSource = oDataSet
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        oTransConjuntoDet = Nothing
        If oDataSet IsNot Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
    End Sub

    Private Sub ObtieneValores()
        Dim oVariablesPC As New VariablesPC_Class

        txtIDBodega.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.IDBodega")

        txtIDCompania.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.IDCompania")

        ' The query string takes precedence. A missing key returns Nothing, which equals an empty
        ' string here, so the stored value is used only when the query string gives none.
        txtClaseTransaccion.Text = Me.Page.Request.QueryString.Get("ClaseTransaccion")
        If txtClaseTransaccion.Text = Nothing Then
            txtClaseTransaccion.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.ClaseTransaccion")
        End If

        txtFechaInicial.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.FechaInicial")

        txtFechaFinal.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.FechaFinal")

        oVariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario must already hold the user name, because every stored value is read under that
    ''' name.
    ''' </summary>
    Private Sub Inicializa()
        ObtieneValores()

        ' Bodega_Class.readIndex and Compania_Class.readIndex supply the display text for the
        ' stored IDs.
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)

        Select Case CInt(txtClaseTransaccion.Text)
            Case TipoTransaccion.General
                txtNombreClaseTransaccion.Text = "General"
            Case TipoTransaccion.Ingreso
                txtNombreClaseTransaccion.Text = "Recibo"
            Case TipoTransaccion.MovimientoInterno
                txtNombreClaseTransaccion.Text = "Movimiento Interno"
            Case TipoTransaccion.Salida
                txtNombreClaseTransaccion.Text = "Salida"
        End Select
    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, so a user who loses access is stopped on the
    ''' next action as well as on the first visit.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oPermiso As New Seguridad_Class

        ' Si la pagina se llama de "regreso" del browser, elimina el cache
        If Page.IsPostBack Then
            oPermiso.EliminaCookie(Me.Page)
        End If
        If Not oPermiso.Valida(User.Identity.Name, Session("Rol"), 1, 4, 48) Then
            ' Response.Redirect with one argument ends the current response, so the rest of
            ' Page_Load does not run for a user who fails the check.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oPermiso = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Postbacks skip the setup and rely on ViewState for the text boxes and the grid, while
        ' the event handlers rebind as needed.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid binds, or the grid would show the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so Items.Count holds the rows on the
                ' current page, not the full result, when paging is on.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub
    ''' <summary>
    ''' CurrentPageIndex is left unchanged when paging is switched back on. If it is then out of
    ''' range, the catch in refreshGrid resets it to page 0.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then 'Sin paginacion
            DGDatos.AllowPaging = False
        Else 'Con paginacion
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

End Class
