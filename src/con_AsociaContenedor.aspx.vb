' Lists a warehouse's sets that match the filter boxes and associates the rows the user checks
' with the container typed on the page. On the first request, permissions are checked, the filters
' are filled from the query string and the grid is loaded; later requests refresh it through
' Recupera or a header sort. The sort column and direction are kept in ViewState, so a plain
' refresh reuses the last sort chosen. The associate button sends each checked row's first cell
' through txtIDConjuntoAsociar to Asociar and stops at the first failure.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports LORSANIX.Seguridad_Class
Imports LORSANIX.Common_Class
Public Class con_AsociaContenedor
    Inherits System.Web.UI.Page


#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
    End Enum


#Region " Funciones/Subrutinas Locales "

    ''' <summary>
    ''' Builds the query only from the non-empty filter boxes and binds the result to DGDatos. CLng
    ''' fails on a blank or non-numeric warehouse box, so callers only run this when txtIDBodega has
    ''' text.
    ''' </summary>
    Private Sub refreshGrid()

        Dim myConjunto As New Conjunto_Class

        myConjunto.IDBodega = CLng(txtIDBodega.Text)

        ' In VB a string compared with Nothing is treated as an empty string, so this skips blank
        ' boxes.
        If txtIDConjunto.Text <> Nothing Then
            myConjunto.IDConjunto = Trim(txtIDConjunto.Text)
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            myConjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            myConjunto.IDProducto = Trim(txtIDProducto.Text)
        End If

        If txtIDUbicacion.Text <> Nothing Then
            myConjunto.IDUbicacion = txtIDUbicacion.Text
        End If

        If txtLoteInterno.Text <> Nothing Then
            myConjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        myConjunto.IDCompania = CLng(Session("Cia"))

        myConjunto.CampoOrdena = "IDConjunto"
        myConjunto.TipoOrdena = "ASC"
        ' A sort chosen earlier overrides the default IDConjunto ASC, so filtering or associating
        ' keeps the user's order.
        If ViewState("CampoOrdena") IsNot Nothing Then
            myConjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            myConjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim myDataSet = myConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteAduanado)

        ' On error the grid is not rebound and keeps showing its previous rows.
        If myConjunto.Err Then
            DisplayError(Me, myConjunto.ErrorStr)
        Else

            Me.DGDatos.DataSource = myDataSet
            Me.DGDatos.DataBind()

        End If

        myConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Used when a column header is clicked. It toggles the direction, stores it and then runs the
    ''' same filtered query as the overload without parameters.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim myConjunto As New Conjunto_Class
        Dim myDataSet As DataSet

        ' Only IDProducto and IDUbicacion are prefixed with the alias "C."; other sort expressions
        ' pass through unchanged.
        Select Case _CampoOrdena
            Case "IDProducto"
                myConjunto.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                myConjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                myConjunto.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the column last sorted ascending. Clicking IDProducto gives ASC and sets
        ' lblSort; a second click gives DESC and clears it; a third click gives ASC again. The raw
        ' expression is compared here, not the prefixed one.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            myConjunto.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            myConjunto.TipoOrdena = "ASC"
        End If
        ' Saved so that later calls to refreshGrid() without a column repeat this order.
        ViewState("CampoOrdena") = myConjunto.CampoOrdena
        ViewState("TipoOrdena") = myConjunto.TipoOrdena

        myConjunto.IDBodega = CLng(txtIDBodega.Text)

        If txtIDConjunto.Text <> Nothing Then
            myConjunto.IDConjunto = Trim(txtIDConjunto.Text)
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            myConjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            myConjunto.IDProducto = Trim(txtIDProducto.Text)
        End If

        If txtIDUbicacion.Text <> Nothing Then
            myConjunto.IDUbicacion = txtIDUbicacion.Text
        End If

        If txtLoteInterno.Text <> Nothing Then
            myConjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        myConjunto.IDCompania = CLng(Session("Cia"))

        myDataSet = myConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteAduanado)

        If myConjunto.Err Then
            DisplayError(Me, myConjunto.ErrorStr)
        Else

            Me.DGDatos.DataSource = myDataSet
            Me.DGDatos.DataBind()

        End If

        myConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Refreshes the warehouse and product name boxes from their IDs. It reloads the grid only when
    ''' a warehouse is set.
    ''' </summary>
    Private Sub Recupera()

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If

        If txtIDProducto.Text.Trim <> Nothing Then
            ' The product lookup takes the company from txtIDCompania, which InicializaForma fills
            ' from the session.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDBodega.Text <> Nothing Then
            refreshGrid()
        End If

    End Sub

    ''' <summary>
    ''' Associates the single set in txtIDConjuntoAsociar with the container, using the user name
    ''' and session role. It returns False after showing the error, so the caller must fill
    ''' txtIDConjuntoAsociar first.
    ''' </summary>
    Private Function Asociar() As Boolean

        Dim pagina = New AsociaContenedor_Class

        Dim p_IDContenedor = txtIDContenedor.Text.Trim
        Dim p_Conjunto = txtIDConjuntoAsociar.Text.Trim
        Dim p_Usuario = User.Identity.Name
        Dim p_Rol = CType(Session("Rol"), Integer)

        pagina.AsociarConjunto(p_IDContenedor, p_Conjunto, p_Usuario, p_Rol)

        If pagina.Err Then
            Asociar = False
            DisplayError(Me, pagina.ErrorStr)
        Else
            Asociar = True
        End If

        pagina = Nothing

    End Function

    Private Sub InicializaForma()

        Me.txtIDCompania.Text = Session("Cia")
        Me.txtNombreCompania.Text = Session("CiaDesc")

        Me.txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        ' Without IDBodega in the query string the other filters are not read and the grid stays
        ' empty.
        If txtIDBodega.Text <> Nothing Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            Me.txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjuntoFiltro")

            Me.txtDocumentoIngreso.Text = Page.Request.QueryString.Get("DocumentoIngreso")

            Me.txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
            If Me.txtIDProducto.Text <> Nothing Then
                Me.txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
            End If

            Me.txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")

            Me.txtLoteInterno.Text = Page.Request.QueryString.Get("LoteInterno")

            Recupera()

        End If

    End Sub

    Private Sub ValidaPermisos()
        Dim mySeguridad = New Seguridad_Class

        ' On a postback the cookie is removed through EliminaCookie before access is validated.
        If Page.IsPostBack = True Then
            mySeguridad.EliminaCookie(Page)
        End If

        ' Any failed validation sends the user to the invalid-access page, which ends the request.
        If mySeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 42, 5) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        mySeguridad = Nothing
    End Sub

#End Region

#Region " Eventos "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ' Permissions are checked on every request, postbacks included.
        ValidaPermisos()

        ' Setup runs only on the first request, so a postback keeps what the user typed into the
        ' filters.
        If Not Page.IsPostBack Then

            Me.lblUsuario.Text = User.Identity.Name

            InicializaForma()
            LongitudTextConjunto(Session("Cia"), Me.txtIDConjunto)
            LongitudTextConjunto(Session("Cia"), Me.txtIDContenedor)

        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after all data rows, so Items.Count here is the full number
                ' of rows shown.
                e.Item.Cells(1).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdAsociar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAsociar.ServerClick
        Dim i As Long
        Dim myCantUnidades As Long
        Dim myItemsChecked As Boolean = False
        Dim myOK As Boolean = False

        ' Each row of DGDatos is checked in turn, and every checked row is associated on its own.
        myCantUnidades = Me.DGDatos.Items.Count

        For i = 0 To myCantUnidades - 1
            ' The checkbox is the second control in the last column's cell.
            If CType(Me.DGDatos.Items(i).Cells(Me.DGDatos.Columns.Count() - 1).Controls(1), CheckBox).Checked = True Then
                myItemsChecked = True

                ' Cell 0 holds the set ID that Asociar reads from this box.
                txtIDConjuntoAsociar.Text = Me.DGDatos.Items(i).Cells(0).Text
                myOK = Asociar()

                ' Stops at the first failure. Rows associated before it stay associated, and
                ' Asociar has already shown the error.
                If myOK = False Then
                    Exit For
                End If

            End If

        Next

        ' The success message appears only when every checked row succeeded. The grid is reloaded
        ' whether or not a failure happened.
        If myItemsChecked Then
            If myOK Then
                DisplayMsg(Me, "Asociar pallet a contenedor", "Asociar pallet a contenedor completado con exito")

            End If

            Recupera()

        Else
            ' When no row is checked, nothing is sent and the grid is not reloaded.
            DisplayMsg(Me, "Asociar pallet a contenedor", "Debe seleccionar almenos un conjunto")

        End If


    End Sub

#End Region

End Class
