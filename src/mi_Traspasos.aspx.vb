' Lists the stock sets of one warehouse that have no pending movement and moves the rows the user
' checks to a chosen destination location. The first load reads the company from the session and
' the warehouse and filters from the query string, then Recupera fills the grid through
' refreshGrid. Sorting goes through the refreshGrid overload, which stores the sort in ViewState
' so that later reloads keep it. The transfer button walks the checked rows and calls TraspasarChk
' for each one, stopping at the first failure. Every request first passes ValidaPermisos.
Imports LORSANIX.Common_Class
Imports LORSANIX.Conjunto_Class
Imports LORSANIX.Producto_Class
Imports LORSANIX.Bodega_Class
Imports LORSANIX.Seguridad_Class
Imports LORSANIX.Movimiento_Class
Imports LORSANIX.TipoMovimiento_Class
Imports LORSANIX.Traspaso_Class
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HTMLControls


Partial Public Class mi_Traspasos
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " INICIALIZACION Y RUTINAS DE AYUDA "

    ''' <summary>
    ''' Builds the query from the filter boxes and sets only the filters that are non-empty.
    ''' Warehouse and company are always set with CLng, so an empty or non-numeric value in either
    ''' box throws. The sort is IDConjunto ASC unless ViewState holds a sort from an earlier header
    ''' click.
    ''' </summary>
    Private Sub refreshGrid()
        Dim l_Movimiento_Class As New Conjunto_Class
        l_Movimiento_Class.IDBodega = CLng(txtIDBodega.Text)


        If txtIDConjunto.Text <> Nothing Then _
            l_Movimiento_Class.IDConjunto = Trim(txtIDConjunto.Text)

        If txtDocumentoIngreso.Text <> Nothing Then _
            l_Movimiento_Class.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)

        If txtIDProducto.Text <> Nothing Then
            l_Movimiento_Class.IDProducto = txtIDProducto.Text.Trim
            ' Looks up the product name again on each refresh so that the name label matches the
            ' product filter in use.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDUbicacion.Text <> Nothing Then _
            l_Movimiento_Class.IDUbicacion = CInt(txtIDUbicacion.Text)

        If txtLoteInterno.Text <> Nothing Then _
            l_Movimiento_Class.LoteInterno = Trim(txtLoteInterno.Text)

        If txtEstadoCalidad.Text <> Nothing Then _
            l_Movimiento_Class.IDEstadoCalidad = Trim(txtEstadoCalidad.Text)

        l_Movimiento_Class.IDCompania = CLng(txtIDCompania.Text)
        l_Movimiento_Class.CampoOrdena = "IDConjunto"
        l_Movimiento_Class.TipoOrdena = "ASC"
        ' Only the sort overload writes these keys, and it writes both of them together, so the
        ' order is read as a pair.
        If ViewState("CampoOrdena") IsNot Nothing Then
            l_Movimiento_Class.CampoOrdena = CStr(ViewState("CampoOrdena"))
            l_Movimiento_Class.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim l_DataSet As DataSet
        l_DataSet = l_Movimiento_Class.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        ' When the query fails the error is shown and the grid keeps the rows from its last
        ' binding.
        If l_Movimiento_Class.Err Then
            Common_Class.DisplayError(Me, l_Movimiento_Class.ErrorStr)
        Else
            DGDatos.DataSource = l_DataSet
            DGDatos.DataBind()
        End If

        l_Movimiento_Class = Nothing
        ' The DataSet is disposed only after DataBind has already built the grid items from it.
        If l_DataSet IsNot Nothing Then
            l_DataSet.Dispose()
            l_DataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs on a header click. IDProducto and IDUbicacion are sent with a "C." prefix, and any
    ''' other sort expression is passed unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim l_Movimiento_Class As New Conjunto_Class
        Select Case _CampoOrdena
            Case "IDProducto"
                l_Movimiento_Class.CampoOrdena = "C.IDProducto"

            Case "IDUbicacion"
                l_Movimiento_Class.CampoOrdena = "C.IDUbicacion"

            Case Else
                l_Movimiento_Class.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the last column sorted ascending, compared by its raw expression. For
        ' example, clicking IDProducto gives ASC and stores it, clicking it again gives DESC and
        ' clears the label, and a third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            l_Movimiento_Class.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            l_Movimiento_Class.TipoOrdena = "ASC"
        End If
        ' Stores the mapped expression, such as "C.IDProducto", so that the plain refreshGrid
        ' reuses this sort after filtering or after a transfer.
        ViewState("CampoOrdena") = l_Movimiento_Class.CampoOrdena
        ViewState("TipoOrdena") = l_Movimiento_Class.TipoOrdena

        l_Movimiento_Class.IDBodega = CLng(txtIDBodega.Text)

        If txtIDConjunto.Text <> Nothing Then _
            l_Movimiento_Class.IDConjunto = Trim(txtIDConjunto.Text)

        If txtDocumentoIngreso.Text <> Nothing Then _
            l_Movimiento_Class.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)

        If txtIDProducto.Text <> Nothing Then
            l_Movimiento_Class.IDProducto = txtIDProducto.Text.Trim
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDUbicacion.Text <> Nothing Then _
            l_Movimiento_Class.IDUbicacion = CInt(txtIDUbicacion.Text)

        If txtLoteInterno.Text <> Nothing Then _
            l_Movimiento_Class.LoteInterno = Trim(txtLoteInterno.Text)

        If txtEstadoCalidad.Text <> Nothing Then _
            l_Movimiento_Class.IDEstadoCalidad = Trim(txtEstadoCalidad.Text)

        l_Movimiento_Class.IDCompania = CLng(txtIDCompania.Text)

        Dim l_DataSet As DataSet
        l_DataSet = l_Movimiento_Class.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If l_Movimiento_Class.Err Then
            Common_Class.DisplayError(Me, l_Movimiento_Class.ErrorStr)
        Else
            DGDatos.DataSource = l_DataSet
            DGDatos.DataBind()
        End If

        l_Movimiento_Class = Nothing
        If l_DataSet IsNot Nothing Then
            l_DataSet.Dispose()
            l_DataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Clears the destination and the row selection before reloading, so a destination typed for
    ''' the old rows is not carried over. It does nothing further when no warehouse is set.
    ''' </summary>
    Private Sub Recupera()
        txtIDUbicacionDestino.Text = Nothing
        DGDatos.SelectedIndex = -1
        If txtIDBodega.Text = Nothing Then Exit Sub

        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

        If txtIDProducto.Text.Trim <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        refreshGrid()
    End Sub

    ''' <summary>
    ''' Transfers the single set named in txtIDConjuntoTraspasar, then reloads the grid and shows a
    ''' success message, or shows the error text from Traspaso_Class.
    ''' </summary>
    Private Sub Traspasar()
        Dim l_Traspaso_Class As New Traspaso_Class

        Dim l_IDConjunto As String
        Dim l_Usuario As String
        Dim l_IDBodega As Long
        Dim l_IDUbicacionDestino As Long
        Dim l_Rol As Int32

        l_IDConjunto = txtIDConjuntoTraspasar.Text.Trim
        l_Usuario = User.Identity.Name
        ' Implicit conversion from the box text, which throws if the text is not numeric.
        l_IDBodega = txtIDBodega.Text
        l_IDUbicacionDestino = txtIDUbicacionDestino.Text
        l_Rol = Session("Rol")
        l_Traspaso_Class.TraspasoInterno(l_IDConjunto, l_Usuario, l_IDBodega, l_IDUbicacionDestino, l_Rol)

        If Not l_Traspaso_Class.Err Then
            Recupera()
            Common_Class.DisplayMsg(Me, "Traspaso de pallet", "Traspaso completado con exito")
        Else
            Common_Class.DisplayError(Me, l_Traspaso_Class.ErrorStr)
        End If

        l_Traspaso_Class = Nothing
    End Sub

    ''' <summary>
    ''' Requires a destination, then performs the transfer itself for the set in
    ''' txtIDConjuntoTraspasar and returns True when Traspaso_Class reports no error. It neither
    ''' reloads the grid nor shows a success message, so a caller can loop over many rows and report
    ''' once at the end.
    ''' </summary>
    Private Function TraspasarChk() As Boolean
        If txtIDUbicacionDestino.Text.Trim = Nothing Then
            Common_Class.DisplayError(Me, "Es necesario indicar la ubicacion destino.")
            Return False
        End If

        Dim l_Traspaso_Class As New Traspaso_Class

        Dim l_IDConjunto As String
        Dim l_Usuario As String
        Dim l_IDBodega As Long
        Dim l_IDUbicacionDestino As Long
        Dim l_Rol As Int32

        l_IDConjunto = txtIDConjuntoTraspasar.Text.Trim
        l_Usuario = User.Identity.Name
        l_IDBodega = txtIDBodega.Text
        l_IDUbicacionDestino = txtIDUbicacionDestino.Text
        l_Rol = Session("Rol")
        l_Traspaso_Class.TraspasoInterno(l_IDConjunto, l_Usuario, l_IDBodega, l_IDUbicacionDestino, l_Rol)

        ' Err is copied before the object reference is released so that the result can still be
        ' returned.
        Dim l_Err As Boolean = l_Traspaso_Class.Err
        If l_Traspaso_Class.Err Then
            Common_Class.DisplayError(Me, l_Traspaso_Class.ErrorStr)
        End If

        l_Traspaso_Class = Nothing

        Return Not (l_Err)
    End Function
    ''' <summary>
    ''' The warehouse comes from the query string and is set to 1 when it is absent. The other
    ''' filters, and the product name, are also pre-filled from the query string before the first
    ''' load.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        If txtIDBodega.Text = Nothing Then txtIDBodega.Text = 1
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjuntoFiltro")
            txtDocumentoIngreso.Text = Page.Request.QueryString.Get("DocumentoIngreso")
            txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
            End If

            txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
            txtLoteInterno.Text = Page.Request.QueryString.Get("LoteInterno")

            Recupera()
        End If
    End Sub

    ''' <summary>
    ''' On a postback the menu cookie is deleted before access is checked. If Valida rejects the
    ''' user and role with the fixed arguments shown, the request is redirected to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim l_Seguridad_Class As New Seguridad_Class
        If Page.IsPostBack Then
            l_Seguridad_Class.EliminaCookie(Page) 'Elimina Cookie de Menu
        End If

        If Not l_Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 2, 10, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        l_Seguridad_Class = Nothing

    End Sub

#End Region

#Region " RUTINAS DE EVENTOS "

    ''' <summary>
    ''' Checks permissions on every request. Form setup and client-side wiring happen only on the
    ''' first load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()

            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)

            ' Hooks the header checkbox to the client SelectAll function, passing its ClientID so
            ' that the script can find it.
            CType(FindControl("chkAsigAll"), CheckBox).Attributes.Add("onclick", "javascript:SelectAll('" + CType(FindControl("chkAsigAll"), CheckBox).ClientID + "')")

            ' Disables the button on the client to block a double click. A disabled button does
            ' not submit the form, so the postback is started explicitly through the postback
            ' event reference.
            cmdTraspasar.Attributes.Add("onclick", " this.disabled = true; " & ClientScript.GetPostBackEventReference(cmdTraspasar, ""))
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Enables the transfer button and copies the set ID from the first cell of the selected row.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        cmdTraspasar.Disabled = False
        Me.txtIDConjuntoTraspasar.Text = DGDatos.SelectedItem.Cells(0).Text
    End Sub

    Private Sub DGDatos_ItemDataBound(sender As Object, e As DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the item rows, so Items.Count here is the number of
                ' rows shown.
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdTraspasar_ServerClick(sender As Object, e As EventArgs) Handles cmdTraspasar.ServerClick
        TraspasarConCheck()
    End Sub

    ''' <summary>
    ''' Each checked row has its ID placed in txtIDConjuntoTraspasar and is transferred through
    ''' TraspasarChk. The checkbox is read as control 1 in the last column. The loop stops at the
    ''' first failure, and transfers already made are not undone here. For example, if rows 0 and 2
    ''' are checked and row 2 fails, row 0 stays moved, the error is shown and the grid is not
    ''' reloaded.
    ''' </summary>
    Private Sub TraspasarConCheck()
        Dim l_IRow As Long

        Dim l_Paso1 As Boolean = False

        Dim l_Success As Boolean = True
        For l_IRow = 0 To DGDatos.Items.Count - 1
            Dim Cell As TableCell = DGDatos.Items(l_IRow).Cells(DGDatos.Columns.Count - 1)

            If CType(Cell.Controls(1), CheckBox).Checked Then
                l_Paso1 = True
                Me.txtIDConjuntoTraspasar.Text = DGDatos.Items(l_IRow).Cells(0).Text

                l_Success = TraspasarChk()
                If Not l_Success Then
                    l_Success = False
                    Exit For
                End If
            End If
        Next

        ' The grid is reloaded and the single success message is shown only when at least one row
        ' was checked and all of them succeeded. When no row was checked the user is asked to pick
        ' one.
        If l_Paso1 Then
            If l_Success Then
                Recupera()
                Common_Class.DisplayMsg(Me, "Traspaso de pallet", "Traspaso completado con exito")
            End If
        Else
            Common_Class.DisplayMsg(Me, "Traspaso de pallet", "Seleccionar al menos un pallet a traspasar")
        End If

        ' Clears the working ID so that no set ID remains in the box after the loop.
        txtIDConjuntoTraspasar.Text = Nothing

    End Sub

#End Region

End Class
