' Maintains the detail rows of one PDF layout, the positioned fields with their font, size,
' coordinates and value, for the PDF whose id arrives in the query string. Page_Load checks
' permissions on every request. On the first load it copies the query-string ids into the form,
' binds the grid and fills the font and field lists. Selecting a grid row loads that record into
' the text boxes. The grid's SelectedIndex decides whether Aceptar adds a new row (-1) or modifies
' the selected one. txtIDPDF holds the current PDF id that every data call reads, and the chosen
' sort survives postbacks in ViewState and lblSort.
Option Strict Off
Option Explicit On 
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.UI


Public Class DetallePDF
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita esta declaración.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the current PDF's detail rows and binds them. Errors come back through Err and
    ''' ErrorStr rather than as exceptions, so the grid is only rebound when Err is false.
    ''' </summary>
    Private Sub refreshGrid()
        Dim clsDetallePDF As New DetallePDF_Class
        clsDetallePDF.IDPDF = txtIDPDF.Text
        ' This overload keeps the last column sort (the fixed ascending order until one is chosen), so
        ' paging, saving or deleting keeps any column sort the user picked.
        clsDetallePDF.CampoOrdena = "IDPDF, IDDetallePDF"
        clsDetallePDF.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            clsDetallePDF.CampoOrdena = CStr(ViewState("CampoOrdena"))
            clsDetallePDF.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Dim ds As DataSet = clsDetallePDF.Selecciona()
        If (clsDetallePDF.Err) Then
            Common_Class.DisplayError(Me, clsDetallePDF.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' A failed bind, such as a current page index past the last page after rows were
            ' deleted or paging changed, is retried once from the first page.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            End Try

        End If
        clsDetallePDF = Nothing
    End Sub
    ''' <summary>
    ''' Toggles sorting for a clicked column and remembers it. lblSort holds the column last sorted
    ''' ascending. Clicking Xi three times gives Xi ASC (lblSort = Xi), then Xi DESC (lblSort
    ''' cleared), then Xi ASC again. Clicking another column always starts ascending.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim clsDetallePDF As New DetallePDF_Class
        clsDetallePDF.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            clsDetallePDF.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            clsDetallePDF.TipoOrdena = "ASC"
        End If
        ' The sort is saved in ViewState so the parameterless refreshGrid keeps it when paging,
        ' saving or deleting.
        ViewState("CampoOrdena") = clsDetallePDF.CampoOrdena
        ViewState("TipoOrdena") = clsDetallePDF.TipoOrdena
        clsDetallePDF.IDPDF = txtIDPDF.Text
        Dim ds As DataSet = clsDetallePDF.Selecciona

        If (clsDetallePDF.Err) Then
            Common_Class.DisplayError(Me, clsDetallePDF.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            End Try

        End If

        clsDetallePDF = Nothing

    End Sub
    ''' <summary>
    ''' Proposes the next detail id as the current maximum for this PDF plus one. For example, a
    ''' maximum of 7 puts 8 in the box. With Option Strict Off, the Long result is converted to text
    ''' implicitly.
    ''' </summary>
    Private Sub MaxDetalle()
        Dim clsPDF As New DetallePDF_Class
        clsPDF.IDPDF = txtIDPDF.Text
        Dim max As Long = clsPDF.Maximo()
        If Not (clsPDF.Err) Then
            txtIDDetallePDF.Text = max + 1
        Else
            Common_Class.DisplayError(Me, clsPDF.ErrorStr, False)
        End If
        clsPDF = Nothing
    End Sub
    ''' <summary>
    ''' Both IDPDF and IDTipoPDF must be in the query string. Get returns Nothing for a missing key,
    ''' and Trim on it then throws. IDPDF must also be numeric for CInt.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDPDF.Text = Me.Page.Request.QueryString.[Get]("IDPDF").Trim()
        txtNombrePDF.Text = Etiqueta_Class.readIndex(CInt(txtIDPDF.Text))
        txtIDTipoPDF.Text = Me.Page.Request.QueryString.[Get]("IDTipoPDF").Trim()

        txtNombreTipoPDF.Text = EntidadC_Class.readIndex(txtIDTipoPDF.Text, EntidadC_Class.Entidad.TipoPDF)
        ' Called last so that a freshly initialized form always shows the next free detail id.
        MaxDetalle()
    End Sub
    ''' <summary>
    ''' Returns the form to add mode. Clearing DGDatos.SelectedIndex to -1 is what makes Agrega
    ''' insert instead of modify. The closing InicializaForma reloads the query-string ids and
    ''' proposes a new detail id.
    ''' </summary>
    Private Sub resetCampos()
        txtIDDetallePDF.Text = Nothing
        txtValor.Text = Nothing
        txtCampo.Text = Nothing
        txtObjeto.Text = Nothing
        txtTamaño.Text = Nothing
        txtXi.Text = Nothing
        txtXf.Text = Nothing
        txtYi.Text = Nothing
        txtYf.Text = Nothing
        txtIDTipoCodigo.Text = Nothing
        txtDetalleNum.Text = Nothing
        txtIDBodega.Text = Nothing
        txtIDCompania.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtNombreCompania.Text = Nothing
        txtSalto.Text = Nothing
        DGDatos.SelectedIndex = -1
        cmdAceptar.Value = "Aceptar"
        cmdBorrar.Disabled = True
        InicializaForma()
    End Sub
    ''' <summary>
    ''' Deletes the selected row, using the first grid cell as the detail key. A row must be
    ''' selected, because SelectedItem is Nothing otherwise. On success the form is reset before the
    ''' grid reloads, so the proposed id reflects the deletion.
    ''' </summary>
    Private Sub Elimina()
        Dim clsDetallePDF As New DetallePDF_Class
        clsDetallePDF.IDPDF = txtIDPDF.Text
        clsDetallePDF.IDDetallePDF = CLng(DGDatos.SelectedItem.Cells(0).Text)
        clsDetallePDF.Elimina()
        If (clsDetallePDF.Err) Then
            Common_Class.DisplayError(Me, clsDetallePDF.ErrorStr, False)
        Else
            resetCampos()
            refreshGrid()
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
        End If
        clsDetallePDF = Nothing
    End Sub
    ''' <summary>
    ''' Lists the font families installed on the web server, not on the browser's machine. A saved
    ''' font that is not in this list cannot be selected again in refreshCampos.
    ''' </summary>
    Private Sub MuestraFuentes()

        ddlFuente.Width = 200
        Dim ifc As New System.Drawing.Text.InstalledFontCollection()
        ddlFuente.Items.Clear()
        Dim fontFamily As System.Drawing.FontFamily
        For Each fontFamily In System.Drawing.FontFamily.Families
            ddlFuente.Items.Add(fontFamily.Name)
        Next fontFamily
        ifc.Dispose()

    End Sub

    ''' <summary>
    ''' Fills ddlFuente with the same server font names, skipping any family whose name is empty,
    ''' and leaves the list width unchanged.
    ''' </summary>
    Private Sub MuestraTamaños()
        Dim ifc As New System.Drawing.Text.InstalledFontCollection()
        ddlFuente.Items.Clear()
        Dim fontFamily As System.Drawing.FontFamily
        For Each fontFamily In System.Drawing.FontFamily.Families
            If fontFamily.Name <> Nothing Then
                ddlFuente.Items.Add(fontFamily.Name)
            End If

        Next fontFamily

    End Sub
    ''' <summary>
    ''' Fills ddlCampos with the fields available for the current PDF. txtIDPDF must already be set,
    ''' which is why Page_Load runs it after InicializaForma.
    ''' </summary>
    Private Sub MuestraCampos()
        ddlCampos.Width = 200

        Dim clsPDF1 As New PDF1_Class
        clsPDF1.IDPDF = txtIDPDF.Text
        clsPDF1.CargaComboDBDetalles(ddlCampos)

    End Sub
    ''' <summary>
    ''' Copies the form into the entity. Each IIf turns an empty box into Nothing, and anything else
    ''' is passed as text and converted to the property's type. For example, an empty txtXi gives Xi
    ''' = Nothing and "120" gives "120". DetalleNum alone is trimmed before the check, so blanks
    ''' there count as empty.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _DetallePDF As DetallePDF_Class)
        _DetallePDF.IDPDF = txtIDPDF.Text
        _DetallePDF.IDDetallePDF = txtIDDetallePDF.Text
        _DetallePDF.Campo = IIf(txtCampo.Text = Nothing, Nothing, txtCampo.Text)
        _DetallePDF.Objeto = IIf(txtObjeto.Text = Nothing, Nothing, txtObjeto.Text)
        _DetallePDF.Fuente = IIf(ddlFuente.SelectedValue = Nothing, Nothing, ddlFuente.SelectedValue)
        _DetallePDF.Tamano = IIf(txtTamaño.Text = Nothing, Nothing, txtTamaño.Text)
        _DetallePDF.Xi = IIf(txtXi.Text = Nothing, Nothing, txtXi.Text)
        _DetallePDF.Xf = IIf(txtXf.Text = Nothing, Nothing, txtXf.Text)
        _DetallePDF.Yi = IIf(txtYi.Text = Nothing, Nothing, txtYi.Text)
        _DetallePDF.Yf = IIf(txtYf.Text = Nothing, Nothing, txtYf.Text)
        _DetallePDF.Valor = IIf(txtValor.Text = Nothing, Nothing, txtValor.Text)
        _DetallePDF.IDTipoCodigo = IIf(txtIDTipoCodigo.Text = Nothing, Nothing, txtIDTipoCodigo.Text)
        _DetallePDF.DetalleNum = IIf(txtDetalleNum.Text.Trim() = Nothing, Nothing, txtDetalleNum.Text)
        _DetallePDF.IDBodega = IIf(txtIDBodega.Text = Nothing, Nothing, txtIDBodega.Text)
        _DetallePDF.IDCompania = IIf(txtIDCompania.Text = Nothing, Nothing, txtIDCompania.Text)
        _DetallePDF.Salto = IIf(txtSalto.Text = Nothing, Nothing, txtSalto.Text)



    End Sub
    ''' <summary>
    ''' Handles both insert and update. The permission check uses the specific action (Agrega or
    ''' Modifica). Response.Redirect ends the response, so a rejected user never reaches the write.
    ''' After an insert the form is cleared for the next row. After an update the row stays selected
    ''' and a message is shown. Both paths rebind the grid.
    ''' </summary>
    Private Sub Agrega()
        Dim clsDetallePDF As New DetallePDF_Class
        AsignaPropiedades(clsDetallePDF)
        Dim clsSeguridad As New Seguridad_Class
        Dim accion As AccionesClass.Acciones = AccionesClass.Acciones.Modifica
        If (DGDatos.SelectedIndex = -1) Then accion = AccionesClass.Acciones.Agrega
        If (clsSeguridad.Valida(User.Identity.Name(), Session("Rol"), AplicacionesClass.SubConjunto.Configuracion, AplicacionesClass.Conjunto.Personal, AplicacionesClass.Aplicaciones.Detalle_PDF, accion) = False) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        clsSeguridad = Nothing
        If (DGDatos.SelectedIndex = -1) Then
            clsDetallePDF.Agrega()
        Else
            clsDetallePDF.Modifica()
        End If
        If (clsDetallePDF.Err) Then
            Common_Class.DisplayError(Me, clsDetallePDF.ErrorStr, False)
        Else
            If Not (DGDatos.SelectedIndex = -1) Then
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
            Else
                resetCampos()
                MaxDetalle()
            End If
            refreshGrid()
        End If
        clsDetallePDF = Nothing
    End Sub

    ''' <summary>
    ''' Reads the selected record by PDF id and the key from the first grid cell, fills every input
    ''' from it, and enables Borrar, which resetCampos disables again.
    ''' </summary>
    Private Sub refreshCampos()
        Dim clsDetallePDF As New DetallePDF_Class
        clsDetallePDF.IDPDF = Trim(txtIDPDF.Text)
        clsDetallePDF.IDDetallePDF = CLng(DGDatos.SelectedItem.Cells(0).Text)
        clsDetallePDF.SeleccionaProceso()
        If (clsDetallePDF.Err) Then
            Common_Class.DisplayError(Me, clsDetallePDF.ErrorStr, False)
        Else

            txtIDDetallePDF.Text = clsDetallePDF.IDDetallePDF
            txtCampo.Text = clsDetallePDF.Campo
            txtObjeto.Text = clsDetallePDF.Objeto
            '''Necesario para buscar en el combo
            Try
                ' Setting SelectedValue to a font that is not in the list throws. The catch clears
                ' the selection so the rest of the record still loads.
                ddlFuente.SelectedValue = clsDetallePDF.Fuente
            Catch ex As Exception
                ddlFuente.ClearSelection()
            End Try

            txtTamaño.Text = clsDetallePDF.Tamano
            txtXi.Text = clsDetallePDF.Xi
            txtXf.Text = clsDetallePDF.Xf
            txtYi.Text = clsDetallePDF.Yi
            txtYf.Text = clsDetallePDF.Yf
            txtValor.Text = clsDetallePDF.Valor
            txtIDTipoCodigo.Text = clsDetallePDF.IDTipoCodigo
            txtSalto.Text = clsDetallePDF.Salto
            txtDetalleNum.Text = clsDetallePDF.DetalleNum
            txtIDBodega.Text = clsDetallePDF.IDBodega
            txtIDCompania.Text = clsDetallePDF.IDCompania
            txtSalto.Text = clsDetallePDF.Salto
            cmdBorrar.Disabled = False
        End If

        clsDetallePDF = Nothing

    End Sub
    ''' <summary>
    ''' Runs on every request. A user without general access to this screen is redirected. Otherwise
    ''' each button is shown only for the action the user holds: Nuevo for add, Borrar for delete,
    ''' and Aceptar for modify or add, since Aceptar performs both.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim clsSeguridad As New Seguridad_Class
        If (Me.Page.IsPostBack) Then
            clsSeguridad.EliminaCookie(Me.Page)
        End If
        If (clsSeguridad.Valida(User.Identity.Name(), Session("Rol"), AplicacionesClass.SubConjunto.Configuracion, AplicacionesClass.Conjunto.Personal, AplicacionesClass.Aplicaciones.Detalle_PDF) = False) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdNuevo.Visible = clsSeguridad.Valida(User.Identity.Name(), Session("Rol"), AplicacionesClass.SubConjunto.Configuracion, AplicacionesClass.Conjunto.Personal, AplicacionesClass.Aplicaciones.Detalle_PDF, AccionesClass.Acciones.Agrega)
            Me.cmdAceptar.Visible = (clsSeguridad.Valida(User.Identity.Name(), Session("Rol"), AplicacionesClass.SubConjunto.Configuracion, AplicacionesClass.Conjunto.Personal, AplicacionesClass.Aplicaciones.Detalle_PDF, AccionesClass.Acciones.Modifica) Or Me.cmdNuevo.Visible)
            Me.cmdBorrar.Visible = clsSeguridad.Valida(User.Identity.Name(), Session("Rol"), AplicacionesClass.SubConjunto.Configuracion, AplicacionesClass.Conjunto.Personal, AplicacionesClass.Aplicaciones.Detalle_PDF, AccionesClass.Acciones.Elimina)
        End If
        clsSeguridad = Nothing
    End Sub
    ''' <summary>
    ''' Permissions are checked before anything else. The first-load order matters because
    ''' refreshGrid and MuestraCampos read txtIDPDF, which InicializaForma sets. Postbacks keep
    ''' control values through ViewState.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            refreshGrid()
            MuestraFuentes()
            MuestraCampos()
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Agrega()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    Private Sub cmdNuevo_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.ServerClick
        resetCampos()
    End Sub

    ''' <summary>
    ''' Switches to modify mode and locks the id box so the key of the record being edited cannot
    ''' change before saving.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        cmdAceptar.Value = "Modificar"
        txtIDDetallePDF.ReadOnly = True
        refreshCampos()

    End Sub

    ''' <summary>
    ''' The selection is cleared on a page change because SelectedIndex is a position within the
    ''' page, so keeping it would highlight a different record on the new page.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        resetCampos()
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Rebinds at once. If the current page index no longer fits, refreshGrid's retry falls back to
    ''' the first page.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so the count covers the rows shown. With paging on,
    ''' that is only the current page, not every record.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
