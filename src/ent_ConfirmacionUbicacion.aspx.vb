' Lists the sets pending location confirmation for the chosen warehouse and company, and lets the
' user confirm the rows they tick. Permissions are checked on every request. On first load the
' page restores the filters this user last saved for this page path, resolves the display names
' and binds the grid. Sorting and filtering both pass through AplicaFiltro into Grid, and the sort
' column and direction are kept in ViewState so later refreshes reuse them. While the grid binds,
' the running quantity total is accumulated in txtTotalCantidad and shown in the footer.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports LORSANIX.General_Module

Public Class ent_ConfirmacionUbicacion
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Passed to Conjunto_Class as IDTipoTarea. This page only queries PorConfirmarUbicacion.
    ''' </summary>
    Private Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
    End Enum

    ''' <summary>
    ''' Saves each filter box under a key made of the page's AbsolutePath plus a field suffix,
    ''' scoped to the user name in lblUsuario. ObtieneValores reads the same seven keys, so both
    ''' lists must change together. The company is not saved because it always comes from the
    ''' session.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _VariablesPC As New VariablesPC_Class
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso", txtDocumentoIngreso.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDestino", txtIDDestino.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".LoteInterno", txtLoteInterno.Text)
        If _VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Requires numeric warehouse and company text, since CLng throws on empty or non-numeric
    ''' input. Optional filters are set only when their box has text. In VB an empty string equals
    ''' Nothing, so blank boxes leave the filter unset.
    ''' </summary>
    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)
        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        _Conjunto.IDCompania = CLng(txtIDCompania.Text)
        If txtIDConjunto.Text <> Nothing Then _Conjunto.IDConjunto = Trim(txtIDConjunto.Text)
        If txtDocumentoIngreso.Text <> Nothing Then _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        If txtIDProducto.Text <> Nothing Then _Conjunto.IDProducto = txtIDProducto.Text.Trim
        If txtIDDestino.Text <> Nothing Then _Conjunto.IDDestino = txtIDDestino.Text.Trim
        If txtLoteInterno.Text <> Nothing Then _Conjunto.LoteInterno = Trim(txtLoteInterno.Text)
        ' The location filter goes through CInt, so a non-numeric location throws here rather than
        ' being ignored.
        If txtIDUbicacion.Text <> Nothing Then _Conjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        _Conjunto.IDTipoTarea = TipoTarea.PorConfirmarUbicacion
        Dim ds As DataSet = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)
        If _Conjunto.Err Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()

            ' Filters are persisted only when the query returns rows, so a search with no results
            ' does not overwrite the last useful filter set.
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If
        ' Runs whether or not the query failed. A Nothing result is tolerated.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Defaults to C.IDConjunto ascending. A sort stored by the other overload replaces that
    ''' default, so filter and confirm refreshes keep the user's chosen order.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Conjunto As New Conjunto_Class()
        _Conjunto.CampoOrdena = "C.IDConjunto"
        _Conjunto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Conjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Conjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_Conjunto)
        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Maps grid sort expressions to qualified column names. Unrecognised expressions pass through
    ''' unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ds As DataSet
        Dim _Conjunto As New Conjunto_Class()
        Select Case _CampoOrdena
            Case "IDConjunto"
                _Conjunto.CampoOrdena = "C.IDConjunto"
            Case "IDDestino"
                _Conjunto.CampoOrdena = "C.IDDestino"
            Case "IDProducto"
                _Conjunto.CampoOrdena = "C.IDProducto"
            Case "IDEstadoCalidad"
                _Conjunto.CampoOrdena = "C.IDEstadoCalidad"
            Case "IDUbicacion"
                _Conjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                _Conjunto.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the last column sorted ascending, and the direction toggles on each click.
        ' For example, clicking IDProducto sets lblSort and sorts ASC. Clicking it again clears
        ' lblSort and sorts DESC. A third click finds lblSort empty and sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Conjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Conjunto.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _Conjunto.CampoOrdena
        ViewState("TipoOrdena") = _Conjunto.TipoOrdena
        Grid(_Conjunto)
        _Conjunto = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Does nothing beyond clearing the warehouse name when no warehouse is entered, so the grid is
    ''' not refreshed in that case. A Nothing sort expression reuses the stored sort. A real
    ''' expression toggles it.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

            If txtIDCompania.Text <> Nothing Then
                txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
            Else
                txtNombreCompania.Text = Nothing
            End If


            If txtIDProducto.Text <> Nothing Then
                ' The product name lookup is keyed by company as well as product code.
                txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
            Else
                txtNombreProducto.Text = Nothing
            End If

            ' Trimmed first, so a destination made only of spaces counts as empty.
            If txtIDDestino.Text.Trim <> Nothing Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            Else
                txtNombreDestino.Text = Nothing
            End If

            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Adds this row's quantity, rounded to nDECIMALES, to the running total held as text in
    ''' txtTotalCantidad. For example, with nDECIMALES = 2, a total of "1.5" and a cell of "3.456"
    ''' give 1.5 + 3.46 = "4.96".
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        ' The DataGrid shows an empty cell as "&nbsp;", so empty quantities are skipped. Column 10
        ' must be the quantity column, here and in the footer.
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            txtTotalCantidad.Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES))
        End If
    End Sub

    ''' <summary>
    ''' Confirms one set for the current user and session role. On failure it shows the class's own
    ''' error text and returns False, so the caller can stop.
    ''' </summary>
    Private Function Confirmacion(ByVal _IDConjunto As String) As Boolean
        Dim _ConfirmaUbica As New ConfirmaUbica_Class
        Dim _IDUsuario As String = User.Identity.Name
        Dim _Rol As Integer = CType(Session("Rol"), Integer)
        _ConfirmaUbica.ConfirmaUbicacion(_IDConjunto, _IDUsuario, _Rol, 0)
        If _ConfirmaUbica.Err Then
            Common_Class.DisplayError(Me, _ConfirmaUbica.ErrorStr, False)
            _ConfirmaUbica = Nothing
            Return False
        Else
            _ConfirmaUbica = Nothing
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads back the values stored by EscribeValores, using the same user and path keys.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim _VariablesPC As New VariablesPC_Class
        txtIDBodega.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtIDConjunto.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
        txtDocumentoIngreso.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso")
        txtIDProducto.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        txtIDDestino.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDestino")
        txtIDUbicacion.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        txtLoteInterno.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".LoteInterno")
        _VariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' The company comes from the session, not from the saved page values.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        ObtieneValores()
    End Sub

    ''' <summary>
    ''' On postback the cookie is removed before validating. A failed validation redirects to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        If Me.Page.IsPostBack = True Then
            _Seguridad.EliminaCookie(Me.Page)
        End If
        If _Seguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 18, 5) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario must be filled before InicializaForma, because it is the user key for the saved
    ''' filter values. Filtering on first load then binds the grid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If (Not Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            AplicaFiltro()
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub


    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The header item binds before any rows, so resetting the total there starts each binding from
    ''' zero. By the time the footer binds, every row has been added, so both the count and the
    ''' total are complete.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidad.Text = CStr(0)
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                e.Item.Cells(3).Text = "Total: "
                e.Item.Cells(10).Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES))
        End Select
    End Sub

    ''' <summary>
    ''' Each row's checkbox is read from the second control of the grid's last cell, and the set ID
    ''' from the text of the first cell.
    ''' </summary>
    Private Sub cmdConfirmaUbicacion_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirmaUbicacion.ServerClick
        Dim _Longitud As Long = DGDatos.Items.Count
        Dim i As Long
        Dim _IDConjunto As String
        Dim _Seleccionados As Boolean = False
        Dim _Confirmado As Boolean = False
        For i = 0 To _Longitud - 1
            If CType(DGDatos.Items(CInt(i)).Cells(DGDatos.Columns.Count - 1).Controls(1), System.Web.UI.WebControls.CheckBox).Checked = True Then
                _Seleccionados = True
                _IDConjunto = DGDatos.Items(CInt(i)).Cells(0).Text

                _Confirmado = Confirmacion(_IDConjunto)
                ' Stops at the first failed confirmation. Rows already confirmed earlier in the
                ' loop are not undone here.
                If _Confirmado = False Then Exit For
            End If
        Next
        ' After a failure there is no refresh and no success message, so the only message shown is
        ' the error from Confirmacion. If no row was ticked, the user is asked to select one.
        If _Seleccionados = True Then
            If _Confirmado Then
                AplicaFiltro()
                Common_Class.DisplayMsg(Me, "Confirmacion de ubicacion", "Confirmacion de ubicacion completado con exito", False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Asignacion de ubicacion", "Seleccionar al menos un pallet", False)
        End If
    End Sub
End Class
