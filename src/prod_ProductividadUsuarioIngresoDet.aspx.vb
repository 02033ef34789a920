' Shows a grid of transactions grouped by user for one warehouse and company, optionally narrowed
' to one transaction type and a date range, with each row's share of a total as a percentage. On
' first load, Page_Load checks access and records the user name. Inicializa then loads the filters
' from the query string or from variables stored per user, and refreshGrid queries and binds the
' grid. The two refreshGrid overloads share the current sort through ViewState and lblSort, so
' sorting, paging and the pagination checkbox all rebind with the same order. After a bind that
' yields rows, the type and total are stored again for later visits.
Imports LORSANIX.General_Class
Imports LORSANIX.Common_Class
Imports LORSANIX.General_Module
Imports System.Data
Imports System.Web.UI.WebControls

Partial Class prod_ProductividadUsuarioIngresoDet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' CreaConjunto is 1, the next three members take 2, 3 and 4 in order, and PorSubir is set to
    ''' 41 explicitly.
    ''' </summary>
    Private Enum TipoTransaccion
        CreaConjunto = 1
        VerificaConjunto
        AsignaUbicacion
        ConfirmaUbicacion
        PorSubir = 41
    End Enum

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

    ''' <summary>
    ''' Stores the type and total under the user name and the ingreso page's keys, which are the
    ''' same keys ObtieneValores falls back to when the query string lacks them. Err is checked only
    ''' once, after both writes.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Pc As New VariablesPC_Class

        Pc.Escribe(Me.lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx.IDTipoTransaccion", Me.txtIDTipoTransaccion.Text)
        Pc.Escribe(Me.lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx.Total", Me.txtTotal.Text)

        If Pc.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Uses the default two-column ascending order until a header click has put a sort in
    ''' ViewState. lblSort is seeded with the default only in that case, so the sort overload can
    ''' compare the next click against it.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Trans_Obj As New TransConjunto_Class
        Dim dsDatos As DataSet

        Trans_Obj.CampoOrdena = "Trans.IDUsuario, Trans.IDTipoTransaccion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Trans_Obj.CampoOrdena
        Trans_Obj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Trans_Obj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Trans_Obj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Trans_Obj.IDBodega = CLng(Me.txtIDBodega.Text)
        Trans_Obj.IDCompania = CLng(Me.txtIDCompania.Text)

        ' The start date is set to 00:00:00 and the end date to 23:59:59, so both boundary days
        ' are included whole.
        If txtFechaInicial.Text <> Nothing Then
            Trans_Obj.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If

        If txtFechaFinal.Text <> Nothing Then
            Trans_Obj.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        ' A type ID above zero selects the grouped query for that single type, while zero selects
        ' the grouping by ingreso over all types.
        If CInt(SSi(Me.txtIDTipoTransaccion.Text, Nothing, Me.txtIDTipoTransaccion.Text)) > 0 Then
            Trans_Obj.IDTipoTransaccion = CInt(Me.txtIDTipoTransaccion.Text)
            dsDatos = Trans_Obj.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuario)
        Else
            dsDatos = Trans_Obj.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorIngreso)
        End If

        If Trans_Obj.Err Then
            Common_Class.DisplayError(Me, Trans_Obj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dsDatos

            ' DataBind can throw when the stored page index is past the last page of a smaller
            ' result, for example page 3 when the filter now yields one page. The catch retries
            ' from the first page.
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
            Catch ex As System.Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            Finally
                ' Rows on the bound page mean the values are stored. Otherwise the grid is rebound
                ' to Nothing so it shows empty.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try

        End If

        'Liberando recursos
        Trans_Obj = Nothing
        ' The DataGrid has already built its items during DataBind, so the DataSet can be disposed
        ' here.
        If Not dsDatos Is Nothing Then dsDatos.Dispose()
        dsDatos = Nothing
    End Sub

    ''' <summary>
    ''' Clicking the same column twice gives ASC and then DESC. The DESC click clears lblSort, so a
    ''' third click is ASC again. The chosen order goes into ViewState for the parameterless
    ''' overload. Querying and binding otherwise match that overload.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Trans_Obj As New TransConjunto_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDUsuario"
                Trans_Obj.CampoOrdena = "Trans.IDUsuario"
            Case Else
                Trans_Obj.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            Trans_Obj.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            Trans_Obj.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = Trans_Obj.CampoOrdena
        ViewState("TipoOrdena") = Trans_Obj.TipoOrdena

        Trans_Obj.IDBodega = CLng(Me.txtIDBodega.Text)
        Trans_Obj.IDCompania = CLng(Me.txtIDCompania.Text)

        If txtFechaInicial.Text <> Nothing Then
            Trans_Obj.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If

        If txtFechaFinal.Text <> Nothing Then
            Trans_Obj.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        If CInt(SSi(Me.txtIDTipoTransaccion.Text, Nothing, Me.txtIDTipoTransaccion.Text)) > 0 Then
            Trans_Obj.IDTipoTransaccion = CInt(Me.txtIDTipoTransaccion.Text)
            dsDatos = Trans_Obj.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuario)
        Else
            dsDatos = Trans_Obj.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorIngreso)
        End If

        If Trans_Obj.Err Then
            Common_Class.DisplayError(Me, Trans_Obj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dsDatos

            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
            Catch ex As System.Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        'Liberando recursos
        Trans_Obj = Nothing
        If Not dsDatos Is Nothing Then dsDatos.Dispose()
        dsDatos = Nothing
    End Sub

    ''' <summary>
    ''' Warehouse, company and dates come only from stored variables. Type and total prefer the
    ''' query string and fall back to stored values. lblUsuario must already hold the user name,
    ''' because it is the storage key.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim Pc As New VariablesPC_Class

        Me.txtIDBodega.Text = Pc.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx.IDBodega")
        Me.txtIDCompania.Text = Pc.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx.IDCompania")

        Me.txtIDTipoTransaccion.Text = Me.Page.Request.QueryString.Get("IDTipoTransaccion")
        If Me.txtIDTipoTransaccion.Text = Nothing Then
            Me.txtIDTipoTransaccion.Text = Pc.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx.IDTipoTransaccion")
        End If

        Me.txtFechaInicial.Text = Pc.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx.FechaInicial")
        Me.txtFechaFinal.Text = Pc.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx.FechaFinal")

        Me.txtTotal.Text = Me.Page.Request.QueryString.Get("Total")
        If Me.txtTotal.Text = Nothing Then
            Me.txtTotal.Text = Pc.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx.Total")
        End If

        Pc = Nothing
    End Sub


    ''' <summary>
    ''' Display names are looked up from the IDs that ObtieneValores loaded. Type 0 is shown as all
    ''' transactions rather than looked up.
    ''' </summary>
    Private Sub Inicializa()
        ObtieneValores()

        Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))
        Me.txtNombreCompania.Text = Compania_Class.readIndex(CLng(Me.txtIDCompania.Text))

        If CInt(Me.txtIDTipoTransaccion.Text) = 0 Then
            Me.txtNombreTipoTransaccion.Text = "Todas las transacciones"
        Else
            Me.txtNombreTipoTransaccion.Text = TipoTransaccion_Class.readIndex(CInt(Me.txtIDTipoTransaccion.Text))
        End If

    End Sub

    ''' <summary>
    ''' On postbacks a cookie is removed before validating. The user name and the session role are
    ''' checked with the fixed arguments 1, 4 and 48, and a failed check redirects to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If
        If Not objSeguridad.Valida(Me.User.Identity.Name, CInt(Me.Session.Item("Rol")), 1, 4, 48) Then
            Me.Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        'Liberando recursos
        objSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Access is checked on every request, but the grid is queried here only on first load. Later
    ''' rebinds come from the grid and checkbox handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            'Colocando el usuario que se logueó
            Me.lblUsuario.Text = Me.User.Identity.Name
            Inicializa()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid() keeps the last column sort, so a column sort carries over to another
        ' page.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Column 6 is column 5 divided by the total, times 100, rounded to two places. For example, 25
    ''' out of a total of 200 gives 12.5. txtPorcentaje keeps a running sum of these values and is
    ''' reset at the header, since its text persists across postbacks.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType

            Case ListItemType.Header
                Me.txtPorcentaje.Text = 0

            Case ListItemType.Item
                e.Item.Cells(6).Text = Math.Round((CDbl(e.Item.Cells(5).Text) / CDbl(Me.txtTotal.Text) * 100), 2)
                Me.txtPorcentaje.Text = Math.Round(CDbl(Me.txtPorcentaje.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)

            Case ListItemType.AlternatingItem
                e.Item.Cells(6).Text = Math.Round((CDbl(e.Item.Cells(5).Text) / CDbl(Me.txtTotal.Text) * 100), 2)
                Me.txtPorcentaje.Text = Math.Round(CDbl(Me.txtPorcentaje.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)

            Case ListItemType.Footer
                ' Items.Count is read when the footer binds, after the page's rows, so with paging
                ' it counts only the current page.
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
                e.Item.Cells(5).Text = "Total: " & Me.txtTotal.Text
                ' The footer shows the running percentage sum, which covers only the rows bound on
                ' this page.
                e.Item.Cells(6).Text = Math.Round(CDbl(Me.txtPorcentaje.Text), 2)

        End Select

    End Sub

    ''' <summary>
    ''' AllowPaging takes effect only on the next bind, so the grid is requeried and rebound with
    ''' the sort kept in ViewState.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub


End Class
