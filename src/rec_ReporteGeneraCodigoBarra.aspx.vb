' Lets a user pick documents in one grid (DGDatos) and link them to, or unlink them from, a
' personal list shown in a second grid (DGDatos1). The list is kept in per-user variables through
' VariablesPC_Class: one entry per document under numbered Docto names, plus a Documento entry
' that holds the whole comma-separated list. Each link or unlink changes the Docto entries, then
' RevisaDocumento reads them back into txtListaDocumentos and replaces the Documento entry. On the
' first request the Docto entries are deleted and rebuilt from the Documento entry, and Reinicia
' then rebinds both grids. Helpers report failures to their callers through _Err and _ErrorStr.
Partial Class rec_DocumentoIngreso
	Inherits System.Web.UI.Page

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private designerPlaceholderDeclaration As System.Object

	''' <summary>
	''' Only ListaDocumentos resets these two fields on success. EliminaVariables and EscribeValores
	''' set them only when they fail, so a caller that checks _Err after those calls also sees an
	''' earlier failure that was never reset.
	''' </summary>
	Private _Err As Boolean
	Private _ErrorStr As String
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
		'No la modifique con el editor de código.
		InitializeComponent()
	End Sub

#Region " Procedimientos "

	''' <summary>
	''' Rebuilds txtListaDocumentos from scratch by joining the Valor of each row returned for this
	''' user and the Docto variable name with a comma. If no rows come back, the text stays empty,
	''' which callers read as "no documents linked".
	''' </summary>
	Private Sub ListaDocumentos()
		Dim Variables As VariablesPC_Class
		Dim Ds As DataSet
		Dim Dt As DataTable
		Dim intCont As Integer = 0

		Me.txtListaDocumentos.Text = Nothing

		Variables = New VariablesPC_Class
		With Variables
			.IDUsuario = lblUsuario.Text
			.NombreVariable = "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Docto"
			Ds = .Selecciona(VariablesPC_Class.TipoConsulta.PorUsuarioNombreVariable)
			If .Err Then
				_Err = .Err
				_ErrorStr = .ErrorStr
			Else
				_Err = False
				_ErrorStr = Nothing
				Dt = Ds.Tables(0)
				If Dt.Rows.Count > 0 Then
					For Each mDataRow As DataRow In Dt.Rows
						.Valor = Dt.Rows(intCont).Item("Valor")
						Me.txtListaDocumentos.Text = ConcatenaCadena(Me.txtListaDocumentos.Text, .Valor, ",")
						intCont += 1
					Next
				End If
			End If
		End With
		'liberar recursos
		Variables = Nothing
		If Not Ds Is Nothing Then
			Ds.Dispose()
			Ds = Nothing
		End If
		If Not Dt Is Nothing Then
			Dt.Dispose()
			Dt = Nothing
		End If
	End Sub

	''' <summary>
	''' Binds DGDatos to the documents for the selected warehouse and the session's "Cia" company.
	''' The sort comes from ViewState written by the sorting overload and defaults to
	''' IDDocumentoIngreso ascending. With no stored sort, lblSort is set to that field, so a first
	''' header click on IDDocumentoIngreso gives descending.
	''' </summary>
	Private Sub refreshGrid()
		Dim DI As DocumentoIngreso_Class
		Dim Ds As DataSet

		DI = New DocumentoIngreso_Class
		With DI
			.CampoOrdena = "IDDocumentoIngreso"
			If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = .CampoOrdena
			.TipoOrdena = "ASC"
			If ViewState("CampoOrdena") IsNot Nothing Then
			    .CampoOrdena = CStr(ViewState("CampoOrdena"))
			    .TipoOrdena = CStr(ViewState("TipoOrdena"))
			End If
			.IDBodega = Me.ddlBodega.SelectedValue
			.IDCompania = Me.Session.Item("Cia")
			' The user and variable name are set on the query only when the user's list is
			' non-empty; otherwise they stay unset.
			If Me.txtListaDocumentos.Text <> Nothing Then
				.IDUsuario = lblUsuario.Text
				.NombreVariable = "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Docto"
			End If

			' Search text that is blank or only spaces uses the plain query. Otherwise the search
			' field is whatever ComboSeleccion returns for the index chosen in ddlBusqueda.
			If trim(Me.txtBusqueda.Text) = Nothing Then
				Ds = .Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatio)
			Else
				.CampoBusca = .ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
				.ValorBusca = trim(Me.txtBusqueda.Text)
				Ds = .SeleccionaBusca(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatio)
			End If

			If .Err Then
				Common_Class.DisplayError(Me, .ErrorStr, False)
			Else
				DGDatos.DataSource = Ds
				' If binding throws, for instance when a shorter result leaves CurrentPageIndex
				' past the last page, the grid is rebound from page 0.
				Try
					DGDatos.DataBind()
				Catch ex As System.Exception
					DGDatos.CurrentPageIndex = 0
					DGDatos.DataBind()
				End Try
			End If
		End With
		'liberar recursos
		DI = Nothing
		If Not Ds Is Nothing Then
			Ds.Dispose()
			Ds = Nothing
		End If
	End Sub

	''' <summary>
	''' Called from the column header sort. Four sort expressions get the "DI." prefix and any other
	''' expression is used as given.
	''' </summary>
	Private Sub refreshGrid(ByVal _CampoOrdena As String)
		Dim DI As DocumentoIngreso_Class
		Dim Ds As DataSet

		DI = New DocumentoIngreso_Class
		With DI
			Select Case _CampoOrdena
				Case "IDBodega"
					.CampoOrdena = "DI.IDBodega"
				Case "IDTipoIngreso"
					.CampoOrdena = "DI.IDTipoIngreso"
				Case "IDEstadoIngreso"
					.CampoOrdena = "DI.IDEstadoIngreso"
				Case "IDOrigen"
					.CampoOrdena = "DI.IDOrigen"
				Case Else
					.CampoOrdena = _CampoOrdena
			End Select

			' Toggle on lblSort: clicking IDBodega gives ASC and stores "IDBodega"; a second click
			' gives DESC and clears the label; a third gives ASC again. lblSort is shared with the
			' DGDatos1 sort, so sorting one grid changes the toggle state the other sees.
			If _CampoOrdena = Me.lblSort.Text Then
				Me.lblSort.Text = Nothing
				.TipoOrdena = "DESC"
			Else
				Me.lblSort.Text = _CampoOrdena
				.TipoOrdena = "ASC"
			End If
			' Keeps the chosen sort so that the parameterless refreshGrid, called after filters
			' and links, binds in the same order.
			ViewState("CampoOrdena") = .CampoOrdena
			ViewState("TipoOrdena") = .TipoOrdena

			.IDBodega = Me.ddlBodega.SelectedValue
			.IDCompania = Me.Session.Item("Cia")
			If Me.txtListaDocumentos.Text <> Nothing Then
				.IDUsuario = lblUsuario.Text
				.NombreVariable = "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Docto"
			End If

			If Trim(Me.txtBusqueda.Text) = Nothing Then
				Ds = .Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatio)
			Else
				.CampoBusca = .ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
				.ValorBusca = Trim(Me.txtBusqueda.Text)
				Ds = .SeleccionaBusca(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatio)
			End If
			If .Err Then
				Common_Class.DisplayError(Me, .ErrorStr, False)
			Else
				DGDatos.DataSource = Ds
				Try
					DGDatos.DataBind()
				Catch ex As System.Exception
					DGDatos.CurrentPageIndex = 0
					DGDatos.DataBind()
				End Try
			End If
		End With
		'liberar recursos
		DI = Nothing
		If Not Ds Is Nothing Then
			Ds.Dispose()
			Ds = Nothing
		End If
	End Sub

	''' <summary>
	''' Same flow as refreshGrid, but for DGDatos1. It uses its own ViewState keys (suffix 1), a
	''' "DI."-qualified default and a different query option, and it applies no search text.
	''' </summary>
	Private Sub refreshGrid1()
		Dim DI As DocumentoIngreso_Class
		Dim Ds As DataSet

		DI = New DocumentoIngreso_Class
		With DI
			.CampoOrdena = "DI.IDDocumentoIngreso"
			If ViewState("CampoOrdena1") Is Nothing Then Me.lblSort.Text = .CampoOrdena
			.TipoOrdena = "ASC"
			If ViewState("CampoOrdena1") IsNot Nothing Then
			    .CampoOrdena = CStr(ViewState("CampoOrdena1"))
			    .TipoOrdena = CStr(ViewState("TipoOrdena1"))
			End If
			.IDBodega = Me.ddlBodega.SelectedValue
			.IDCompania = Me.Session.Item("Cia")
			If Me.txtListaDocumentos.Text <> Nothing Then
				.IDUsuario = lblUsuario.Text
				.NombreVariable = "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Docto"
			End If

			Ds = .Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaDeUnaListaConPatio)
			If .Err Then
				Common_Class.DisplayError(Me, .ErrorStr, False)
			Else
				Me.DGDatos1.DataSource = Ds
				Try
					DGDatos1.DataBind()
				Catch ex As System.Exception
					DGDatos1.CurrentPageIndex = 0
					DGDatos1.DataBind()
				End Try
			End If
		End With
		'liberar recursos
		DI = Nothing
		If Not Ds Is Nothing Then
			Ds.Dispose()
			Ds = Nothing
		End If
	End Sub

	Private Sub refreshGrid1(ByVal _CampoOrdena As String)
		Dim DI As DocumentoIngreso_Class
		Dim Ds As DataSet

		DI = New DocumentoIngreso_Class
		With DI
			Select Case _CampoOrdena
				Case "IDBodega"
					.CampoOrdena = "DI.IDBodega"
				Case "IDTipoIngreso"
					.CampoOrdena = "DI.IDTipoIngreso"
				Case "IDEstadoIngreso"
					.CampoOrdena = "DI.IDEstadoIngreso"
				Case "IDOrigen"
					.CampoOrdena = "DI.IDOrigen"
				Case Else
					.CampoOrdena = _CampoOrdena
			End Select

			If _CampoOrdena = Me.lblSort.Text Then
				Me.lblSort.Text = Nothing
				.TipoOrdena = "DESC"
			Else
				Me.lblSort.Text = _CampoOrdena
				.TipoOrdena = "ASC"
			End If
			ViewState("CampoOrdena1") = .CampoOrdena
			ViewState("TipoOrdena1") = .TipoOrdena

			.IDBodega = Me.ddlBodega.SelectedValue
			.IDCompania = Me.Session.Item("Cia")
			If Me.txtListaDocumentos.Text <> Nothing Then
				.IDUsuario = lblUsuario.Text
				.NombreVariable = "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Docto"
			End If

			Ds = .Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaDeUnaListaConPatio)
			If .Err Then
				Common_Class.DisplayError(Me, .ErrorStr, False)
			Else
				Me.DGDatos1.DataSource = Ds
				Try
					DGDatos1.DataBind()
				Catch ex As System.Exception
					DGDatos1.CurrentPageIndex = 0
					DGDatos1.DataBind()
				End Try
			End If
		End With
		'liberar recursos
		DI = Nothing
		If Not Ds Is Nothing Then
			Ds.Dispose()
			Ds = Nothing
		End If
	End Sub

	''' <summary>
	''' Refreshes the linked-documents grid. An empty list unbinds DGDatos1 rather than running the
	''' query. A failure in ListaDocumentos is left in _Err for the caller to show.
	''' </summary>
	Private Sub RevisaListaDocumentos()
		ListaDocumentos()
		If _Err Then
			Exit Sub
		End If
		If Me.txtListaDocumentos.Text <> Nothing Then
			refreshGrid1()
		Else
			DGDatos1.DataSource = Nothing
			DGDatos1.DataBind()
		End If
	End Sub

	''' <summary>
	''' Rebinds both grids. DGDatos is refreshed only if reading the list succeeded; otherwise the
	''' stored error is shown.
	''' </summary>
	Private Sub Reinicia()
		RevisaListaDocumentos()
		If Not _Err Then
			refreshGrid()
		Else
			Common_Class.DisplayError(Me, _ErrorStr, False)
		End If
	End Sub

	''' <summary>
	''' Deletes this user's variables by name. It touches _Err only on failure.
	''' </summary>
	Private Sub EliminaVariables(ByVal sNombreVariable As String)
		Dim obj As VariablesPC_Class

		obj = New VariablesPC_Class
		With obj
			.IDUsuario = lblUsuario.Text
			.NombreVariable = sNombreVariable
			.Elimina(VariablesPC_Class.TipoEliminacion.PorUsuarioNombreVariable)
			If .Err Then
				_Err = .Err
				_ErrorStr = .ErrorStr
			End If
		End With
		'liberar recursos
		obj = Nothing
	End Sub

	''' <summary>
	''' Saves the whole comma-separated list from txtListaDocumentos as the single Documento
	''' variable, so the list can be restored on a later first load.
	''' </summary>
	Private Sub EscribeValores()
		Dim Variables As VariablesPC_Class
		Variables = New VariablesPC_Class
		With Variables
			.Escribe(lblUsuario.Text, "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Documento", Me.txtListaDocumentos.Text)
			If .Err Then
				_Err = .Err
				_ErrorStr = "No se escribieron los valores de las variables de la pagina"
			End If
		End With
		'liberar recursos
		Variables = Nothing
	End Sub

	''' <summary>
	''' Rereads the Docto entries, deletes the old Documento entry and writes the new one, in that
	''' order. The result is True only if all three steps succeed, and each failure shows its own
	''' error.
	''' </summary>
	Private Function RevisaDocumento() As Boolean
		Dim Result As Boolean = False

		ListaDocumentos()
		If Not _Err Then
			EliminaVariables("/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Documento")
			If Not _Err Then
				EscribeValores()
				If Not _Err Then
					Result = True
				Else
					Common_Class.DisplayError(Me, _ErrorStr, False)
				End If
			Else
				Common_Class.DisplayError(Me, _ErrorStr, False)
			End If
		Else
			Common_Class.DisplayError(Me, _ErrorStr, False)
		End If
		Return Result
	End Function

	''' <summary>
	''' Stores one document id under the Docto name with currRow appended (for example Docto3), then
	''' updates the Documento entry.
	''' </summary>
	Private Function AsociaDocumento(ByVal _IDDocumentoIngreso As String, ByVal currRow As Long) As Boolean
		Dim Variables As VariablesPC_Class
		Dim Result As Boolean = False

		Variables = New VariablesPC_Class
		With Variables
			.Escribe(lblUsuario.Text, "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Docto" & currRow, _IDDocumentoIngreso)
			If .Err Then
				Common_Class.DisplayError(Me, .ErrorStr, False)
			Else
				Result = RevisaDocumento()
			End If
		End With
		'liberar recursos
		Variables = Nothing
		Return Result
	End Function

	''' <summary>
	''' Deletes every variable of this user whose value equals the id, whatever its Docto number,
	''' then updates the Documento entry.
	''' </summary>
	Private Function DesasociaDocumento(ByVal _IDDocumentoIngreso As String) As Boolean
		Dim Variables As VariablesPC_Class
		Dim Result As Boolean = False

		Variables = New VariablesPC_Class
		With Variables
			.IDUsuario = lblUsuario.Text
			.Valor = _IDDocumentoIngreso
			.Elimina(VariablesPC_Class.TipoEliminacion.PorValor)
			If .Err Then
				Common_Class.DisplayError(Me, .ErrorStr, False)
			Else
				Result = RevisaDocumento()
			End If
		End With
		'liberar recursos
		Variables = Nothing
		Return Result
	End Function

	''' <summary>
	''' Writes the list in txtListaDocumentos as Docto0, Docto1 and so on; for example "A,B" gives
	''' Docto0=A and Docto1=B. A failure is shown here and does not set _Err.
	''' </summary>
	Private Sub EscribeListaDocumentos()
		Dim Variables As VariablesPC_Class
		Dim Item As Integer = 0
		Dim Valor As String

		Variables = New VariablesPC_Class
		With Variables
			' The loop stops only when the text box is empty or a write fails. It therefore
			' depends on ObtieneSubCadena shortening txtListaDocumentos.Text, and on normal exit
			' the box is left empty.
			Do While Me.txtListaDocumentos.Text <> Nothing And (.Err = False)
				Valor = ObtieneSubCadena(Me.txtListaDocumentos.Text, ",")
				.Escribe(lblUsuario.Text, "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Docto" & Item, Valor)
				Item += 1
			Loop
			If .Err Then
				Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
			End If
		End With
		'liberar recursos
		Variables = Nothing
	End Sub

	''' <summary>
	''' Loads the saved Documento list into the text box and rewrites it as numbered Docto entries.
	''' Reinicia then rebinds both grids unless an earlier step set _Err.
	''' </summary>
	Private Sub ObtieneValores()
		Dim Variables As VariablesPC_Class

		'ObtieneListaDoctos
		Variables = New VariablesPC_Class
		With Variables
			Me.txtListaDocumentos.Text = .ObtieneValor(lblUsuario.Text, "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Documento")
			If .Err Then
				Common_Class.DisplayError(Me, .ErrorStr, False)
			Else
				If Me.txtListaDocumentos.Text <> Nothing Then
					EscribeListaDocumentos()
				End If

				If Not _Err Then
					Reinicia()
				End If
			End If
		End With
		'liberar recursos
		Variables = Nothing
	End Sub

	''' <summary>
	''' First-load setup: fills the search field list, deletes all Docto entries for the user, then
	''' restores them from the Documento entry. ObtieneValores runs only if the delete succeeded.
	''' </summary>
	Private Sub IniciaCamposGrid()
		Dim DI As DocumentoIngreso_Class

		DI = New DocumentoIngreso_Class
		With DI
			.ComboBusqueda(Me.ddlBusqueda)

			If .Err Then
				Common_Class.DisplayError(Me, .ErrorStr, False)
			Else
				EliminaVariables("/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Docto")
				If Not _Err Then
					ObtieneValores()
				Else
					Common_Class.DisplayError(Me, _ErrorStr, False)
				End If
			End If
		End With
		'liberar recursos
		DI = Nothing
	End Sub

	''' <summary>
	''' Fills ddlBodega with the warehouses for this user and company.
	''' </summary>
	Private Sub LlenaComboBodega()
		Dim Bodegas As UsuarioBodegaCompania_Class
		Bodegas = New UsuarioBodegaCompania_Class
		With Bodegas
			.IDUsuario = lblUsuario.Text
			.IDCompania = Me.Session.Item("Cia")
			.CargaComboDB(ddlBodega)
			If .Err Then
				Common_Class.DisplayError(Me, .ErrorStr, False)
			Else
				' Preselects the item that BuscaEnCombo finds for the IDBodega query string value.
				Me.ddlBodega.SelectedIndex = Common_Class.BuscaEnCombo(ddlBodega, CLng(Me.Page.Request.QueryString.Get("IDBodega")))
			End If
		End With
		'liberar recursos
		Bodegas = Nothing
	End Sub

#End Region


	''' <summary>
	''' On postbacks, EliminaCookie runs before Valida checks the user and session role. If the
	''' check fails, the request is redirected to the invalid-access page.
	''' </summary>
	Private Sub ValidaPermisos()
		Dim Seguridad As Seguridad_Class
		Seguridad = New Seguridad_Class
		If Page.IsPostBack Then
			With Seguridad
				.EliminaCookie(Page)
			End With
		End If
		If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 14, 5) Then
			Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
			Exit Sub
		End If
		'liberar recursos
		Seguridad = Nothing
	End Sub

	''' <summary>
	''' The permission check runs on every request. The setup runs only on the first one, and
	''' lblUsuario then carries the user name, which the helpers read on later postbacks.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
		ValidaPermisos()
		If Me.Page.IsPostBack = False Then
			lblUsuario.Text = User.Identity.Name
			LlenaComboBodega()
			IniciaCamposGrid()
		End If
	End Sub

	Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
		Reinicia()
	End Sub

	Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
		refreshGrid(e.SortExpression)
	End Sub


	''' <summary>
	''' The footer is bound after the data rows, so Items.Count is the number of rows on the current
	''' page.
	''' </summary>
	Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
		Select Case e.Item.ItemType
			Case ListItemType.Footer
				e.Item.Cells(0).Text = "Registros: " + Me.DGDatos.Items.Count.ToString
		End Select
	End Sub

	Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
		refreshGrid1(e.SortExpression)
	End Sub


	Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
		Select Case e.Item.ItemType
			Case ListItemType.Footer
				e.Item.Cells(0).Text = "Registros: " + Me.DGDatos1.Items.Count.ToString
		End Select
	End Sub

	Private Sub ddlBodega_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlBodega.SelectedIndexChanged
		Reinicia()
	End Sub

	''' <summary>
	''' Links every checked document in DGDatos to the user's list, then rebinds both grids if at
	''' least one was checked and none failed.
	''' </summary>
	Private Sub cmdAsocia_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAsocia.ServerClick
		Dim lastRow As Long
		Dim rows As Long
		Dim lastRow1 As Long
		Dim _IDDocumentoIngreso As String
		Dim Seleccion As Boolean = False
		Dim Resultado As Boolean = True

		lastRow = Me.DGDatos.Items.Count
		' The Docto entries are written again as Docto0, Docto1 and so on, so new numbers
		' start after the last existing one.
		ListaDocumentos()
		If _Err Then
			Common_Class.DisplayError(Me, _ErrorStr, False)
			Exit Sub
		End If
		lastRow1 = 0
		If Me.txtListaDocumentos.Text <> Nothing Then
			' lastRow1 must be taken before EscribeListaDocumentos, which empties the text box.
			' For example, a list of 2 ids is rewritten as Docto0 and Docto1, so checked rows 0
			' and 3 become Docto2 and Docto5.
			lastRow1 = Split(Me.txtListaDocumentos.Text, ",").Length
			EliminaVariables("/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx.Docto")
			If _Err Then
				Common_Class.DisplayError(Me, _ErrorStr, False)
				Exit Sub
			End If
			EscribeListaDocumentos()
		End If

		For rows = 0 To lastRow - 1
			' The checkbox is taken from Controls(1) of the last column and the id from the text
			' of cell 0. A different column layout breaks both reads.
			If DirectCast(Me.DGDatos.Items(rows).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
				Seleccion = True
				_IDDocumentoIngreso = Me.DGDatos.Items(rows).Cells(0).Text
				' Each call also rewrites the Documento entry. The loop stops at the first
				' failure, and documents linked before it stay linked.
				Resultado = AsociaDocumento(_IDDocumentoIngreso, rows + lastRow1)
				If Resultado = False Then
					Exit For
				End If
			End If
		Next

		If Seleccion Then
			If Resultado = True Then
				Reinicia()
			End If
		Else
			Common_Class.DisplayMsg(Me, "Asociación de documento", "Seleccionar al menos de documento de ingreso", False)
		End If
	End Sub

	''' <summary>
	''' Unlinks every checked document in DGDatos1 by its id, stopping at the first failure. Both
	''' grids are rebound only if something was checked and every unlink succeeded.
	''' </summary>
	Private Sub cmdDesasocia_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDesasocia.ServerClick
		Dim lastRow As Long
		Dim rows As Long
		Dim _IDDocumentoIngreso As String
		Dim Seleccion As Boolean = False
		Dim Resultado As Boolean = True

		lastRow = Me.DGDatos1.Items.Count
		For rows = 0 To lastRow - 1
			If DirectCast(Me.DGDatos1.Items(rows).Cells(DGDatos1.Columns.Count - 1).Controls(1), CheckBox).Checked Then
				Seleccion = True
				_IDDocumentoIngreso = Me.DGDatos1.Items(rows).Cells(0).Text
				Resultado = DesasociaDocumento(_IDDocumentoIngreso)
				If Not Resultado Then
					Exit For
				End If
			End If
		Next

		If Seleccion Then
			If Resultado = True Then
				Reinicia()
			End If
		Else
			Common_Class.DisplayMsg(Me, "Desasociación de documento", "Seleccionar al menos un documento de ingreso", False)
		End If
	End Sub

End Class
