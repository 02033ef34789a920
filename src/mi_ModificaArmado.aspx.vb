' Lets a user filter the sets of a warehouse, pick one in the grid, choose another assembly for it
' (boxes per set, units per box) and save it, optionally printing labels. Page_Load checks
' permissions on every request. On the first request only, it takes the company from the session
' and the warehouse from the query string, restores the filters saved for this user and page, and
' fills the grid. Selecting a row copies its cells into text boxes and starts a lookup chain:
' entry document, then assembly combo, then assembly values. That chain enables cmdModificar, and
' Modificar saves the change and resets the page through Recupera. State between postbacks lives
' in those text boxes, in lblSort and in the ViewState sort keys.
Imports System.Web.UI.WebControls
Imports LORSANIX.General_Module

Public Class mi_ModificaArmado
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Filter fields: refreshGrid reads them to build the query, and EscribeValores and
    ''' ObtieneValores save and restore them per user and page.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentoReferencia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteInterno As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlNivelImpresion As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Several handlers read this grid's cells by fixed position, so reordering its columns changes
    ''' what they pick up.
    ''' </summary>
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the raw sort expression of the last ascending sort, so a second click on the same
    ''' column can be detected and turned into a descending sort.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set only on the first request and then used as the user key for saved filter values, so
    ''' later postbacks rely on the label keeping its text.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConjunto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDocumentoReferencia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLoteInterno As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdObservacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdModificar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlArmado As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' From here down, the fields carry the selected row and its lookups across postbacks;
    ''' Modificar and the label methods read these, not the grid.
    ''' </summary>
    Protected WithEvents txtCajaXConjuntoAModificar As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadXCajaAModificar As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadXCaja As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCajaXConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompaniaConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProductoConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigenConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjuntoAModificar As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDocumentoIngresoConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoIngresoConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArmado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadConjunto As System.Web.UI.WebControls.TextBox

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Enumeraciones"
    ''' <summary>
    ''' Values count up from 1, so Ninguna is 1 and ContenedorCajasPiezas is 7; only Ninguna is
    ''' compared, against the numeric value of ddlNivelImpresion.
    ''' </summary>
    Private Enum NivelImpresionEtiqueta As Integer
        Ninguna = 1
        Contenedor
        Cajas
        Piezas
        ContenedorCajas
        ContenedorPiezas
        ContenedorCajasPiezas
    End Enum
#End Region

    ''' <summary>
    ''' Saves each filter under the page path plus a field suffix for the current user.
    ''' ObtieneValores reads them back on a later first load. It is called only when the grid has
    ''' rows, so a filter that finds nothing is not remembered. Err is checked once, after all
    ''' writes.
    ''' </summary>
    Private Sub EscribeValores()
        Dim oVariablePC As New VariablesPC_Class

        oVariablePC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        oVariablePC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        oVariablePC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        oVariablePC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso", txtDocumentoIngreso.Text)
        oVariablePC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        oVariablePC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        oVariablePC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".LoteInterno", txtLoteInterno.Text)

        If oVariablePC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Builds the query from the filter fields and rebinds the grid, keeping any sort chosen
    ''' earlier. txtIDBodega must be numeric, since CLng runs without a check;
    ''' cmdAplicaFiltro_ServerClick checks this before calling Recupera.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Conjunto As New Conjunto_Class
        Dim ds As DataSet

        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        ' Comparing a String to Nothing in VB treats Nothing as an empty string, so any non-empty
        ' text passes, even spaces only, and an empty field leaves that filter unset.
        If txtIDConjunto.Text <> Nothing Then
            _Conjunto.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If txtDocumentoIngreso.Text <> Nothing Then
            _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If txtIDProducto.Text <> Nothing Then
            _Conjunto.IDProducto = txtIDProducto.Text.Trim
            ' The product name is looked up again on each refresh, so it follows whatever product
            ' id is in the filter.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        If txtIDUbicacion.Text <> Nothing Then
            ' CInt fails on non-numeric text; the filter button accepts an empty or numeric
            ' location only.
            _Conjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        End If
        If txtLoteInterno.Text <> Nothing Then
            _Conjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If
        _Conjunto.IDCompania = txtIDCompania.Text
        ' This sorts ascending by IDConjunto until a column sort is chosen. lblSort is left
        ' unchanged, so the next header click still compares against the last sorted column.
        _Conjunto.CampoOrdena = "IDConjunto"
        _Conjunto.TipoOrdena = "ASC"
        ' Set by the sorting overload. After a header sort, a filter or a post-save refresh keeps
        ' that column and direction, for example C.IDProducto DESC, instead of falling back to
        ' IDConjunto ASC.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Conjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Conjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Both overloads use this same query option, so sorting never widens or narrows the rows
        ' shown.
        ds = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteSinApartar)
        If _Conjunto.Err Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()
            ' With zero rows, the grid is bound again with no source and EscribeValores is
            ' skipped, so the last filters that produced rows stay saved.
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If
        ' The grid has already built its items during DataBind, so the DataSet can be disposed
        ' here.
        _Conjunto = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sorts by a clicked column and runs the same query as refreshGrid(). Example: clicking
    ''' IDProducto sets lblSort to IDProducto and sorts C.IDProducto ASC. Clicking it again clears
    ''' lblSort and sorts DESC. A third click sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Conjunto As New Conjunto_Class
        Dim ds As DataSet

        ' Two expressions are mapped to prefixed names, likely to disambiguate columns in the
        ' query; any other expression is passed to the query unchanged.
        Select Case _CampoOrdena
            Case "IDProducto" : _Conjunto.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion" : _Conjunto.CampoOrdena = "C.IDUbicacion"
            Case Else : _Conjunto.CampoOrdena = _CampoOrdena
        End Select
        ' The toggle compares the raw expression, not the mapped name, since lblSort stores the
        ' raw one.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Conjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Conjunto.TipoOrdena = "ASC"
        End If
        ' The mapped name and direction are kept so refreshGrid() can repeat this order on later
        ' refreshes.
        ViewState("CampoOrdena") = _Conjunto.CampoOrdena
        ViewState("TipoOrdena") = _Conjunto.TipoOrdena

        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        If txtIDConjunto.Text <> Nothing Then
            _Conjunto.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If txtDocumentoIngreso.Text <> Nothing Then
            _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If txtIDProducto.Text <> Nothing Then
            _Conjunto.IDProducto = txtIDProducto.Text.Trim
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        If txtIDUbicacion.Text <> Nothing Then
            _Conjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        End If
        If txtLoteInterno.Text <> Nothing Then
            _Conjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If
        _Conjunto.IDCompania = txtIDCompania.Text

        ds = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteSinApartar)
        If _Conjunto.Err Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If
        _Conjunto = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Resets the edit area and reloads the grid. It disables cmdModificar, empties the assembly
    ''' combo and values, and clears the row selection so no stale set can be saved. It runs after a
    ''' filter, when saved values are restored, and after a successful save.
    ''' </summary>
    Private Sub Recupera()
        cmdModificar.Disabled = True
        ddlArmado.Items.Clear()
        txtCajaXConjunto.Text = Nothing
        txtUnidadXCaja.Text = Nothing

        DGDatos.SelectedIndex = -1
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        If txtIDProducto.Text.Trim <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        ' Returns the print level to the first entry; Modificar reads this level before calling
        ' this method.
        ddlNivelImpresion.SelectedIndex = 0
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Looks up the entry configuration for the warehouse, company and entry type of the selected
    ''' set. On success it returns True and the label id through _IDEtiqueta; on failure it shows
    ''' the error and returns False. txtIDTipoIngresoConjunto is filled by DocumentoIngreso, so a
    ''' row must have been selected.
    ''' </summary>
    Private Function ConfiguracionIngreso(ByRef _IDEtiqueta As Integer) As Boolean
        Dim oConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim lngIDBodega As Long = CLng(txtIDBodega.Text)
        Dim lngIDCompania As Long = CLng(txtIDCompania.Text)
        Dim IDTipoIngreso As Integer = CInt(txtIDTipoIngresoConjunto.Text)
        Dim blnPuedeGenerarArchivo As Boolean = False

        oConfiguracionIngreso.IDBodega = lngIDBodega
        oConfiguracionIngreso.IDCompania = lngIDCompania
        oConfiguracionIngreso.IDTipoIngreso = IDTipoIngreso
        oConfiguracionIngreso.SeleccionaProceso()
        If Not oConfiguracionIngreso.Err Then
            blnPuedeGenerarArchivo = True
            _IDEtiqueta = oConfiguracionIngreso.IDEtiqueta
        Else
            Common_Class.DisplayError(Me, oConfiguracionIngreso.ErrorStr, False)
        End If
        Return blnPuedeGenerarArchivo
    End Function

    ''' <summary>
    ''' Writes the label file only when the configuration lookup succeeds; otherwise the lookup has
    ''' already shown its error.
    ''' </summary>
    Private Sub EtiquetaArchivo(ByVal _Extension As String, ByVal _CadenaEtiqueta As String)
        Dim oGeneraEtiqueta As New GeneraEtiqueta_Class
        Dim strUsuario As String = User.Identity.Name
        Dim intIDEtiqueta As Integer

        If ConfiguracionIngreso(intIDEtiqueta) Then
            oGeneraEtiqueta.GeneraArchivo(strUsuario, intIDEtiqueta, GeneraEtiqueta_Class.TipoEtiqueta.Conjunto, _Extension, _CadenaEtiqueta, 1)
            If oGeneraEtiqueta.Err Then
                Common_Class.DisplayError(Me, oGeneraEtiqueta.ErrorStr, False)
            End If
        End If
        oGeneraEtiqueta = Nothing
    End Sub

    ''' <summary>
    ''' Builds the label text for the set being changed at the chosen print level. It reads
    ''' txtIDConjuntoAModificar and ddlNivelImpresion, so it must run before Recupera resets the
    ''' level.
    ''' </summary>
    Private Sub EtiquetaModificaArmadoConjunto()
        Dim oEtiqueta As New GeneraEtiqueta_Class
        Dim lngIDBodega As Long = CLng(txtIDBodega.Text)
        Dim lngIDCompania As Long = CLng(txtIDCompania.Text)
        Dim intIDTipoIngreso As Integer = CInt(txtIDTipoIngresoConjunto.Text)
        Dim strIDConjunto As String = txtIDConjuntoAModificar.Text.Trim
        Dim strUsuario As String = User.Identity.Name
        Dim intNivelImpresion As Integer = CInt(ddlNivelImpresion.SelectedValue)
        Dim strCadenaEtiqueta As String
        Dim strExtension As String

        oEtiqueta.Conjunto(lngIDBodega, lngIDCompania, intIDTipoIngreso, strIDConjunto, strUsuario, intNivelImpresion, strCadenaEtiqueta, strExtension, False)
        If Not oEtiqueta.Err Then
            ' strCadenaEtiqueta and strExtension are read after the call; when the label text is
            ' empty, no file is written and no message is shown.
            If strCadenaEtiqueta <> Nothing Then
                EtiquetaArchivo(strExtension, strCadenaEtiqueta)
            End If
        Else
            Common_Class.DisplayError(Me, oEtiqueta.ErrorStr, False)
        End If
        oEtiqueta = Nothing
    End Sub

#Region "Modificar"
    ''' <summary>
    ''' Saves in two steps: the assembly first, then the observation only when one was typed. If the
    ''' first step fails, the observation is not attempted. Labels are printed only when both steps
    ''' succeed and the level is not Ninguna.
    ''' </summary>
    Private Sub Modificar()
        Dim _Conjunto As New Conjunto_Class
        Dim strObservacion As String = BuscaEliminaCadena("'", txtObservacion.Text.Trim)
        Dim intNivelImpresion As Integer = CInt(ddlNivelImpresion.SelectedValue)

        _Conjunto.IDConjunto = txtIDConjuntoAModificar.Text.Trim
        ' These values come from Armado(), which also enables cmdModificar, so they are filled
        ' whenever the button can be clicked.
        _Conjunto.CajaXConjunto = CInt(txtCajaXConjunto.Text)
        _Conjunto.UnidadXCaja = CDbl(txtUnidadXCaja.Text)
        _Conjunto.Modifica(Conjunto_Class.TipoModificacion.Armado)
        If _Conjunto.Err Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        Else
            If strObservacion <> Nothing Then
                _Conjunto.Observacion = strObservacion
                _Conjunto.Modifica(Conjunto_Class.TipoModificacion.Observacion)
            End If

            ' When no observation was typed, Err still holds the result of the assembly step,
            ' which already passed.
            If _Conjunto.Err Then
                Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
            Else

                If intNivelImpresion <> NivelImpresionEtiqueta.Ninguna Then
                    'Se generan las etiquetas
                    EtiquetaModificaArmadoConjunto()
                End If
                ' Recupera runs after printing because it resets the print level that
                ' EtiquetaModificaArmadoConjunto reads.
                Recupera()
                Common_Class.DisplayMsg(Me, "Modificar armado de pallet", "Modificacion de armado del pallet completado con exito", False)
            End If
        End If
        _Conjunto = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Loads boxes per set and units per box for the assembly id in txtIDArmado and enables
    ''' cmdModificar only on success. A non-numeric id, such as the empty value of an empty combo,
    ''' shows a message and leaves the button disabled.
    ''' </summary>
    Private Sub Armado()
        Dim _Armado As New Armado_Class
        If IsNumeric(txtIDArmado.Text) Then
            _Armado.IDArmado = CInt(txtIDArmado.Text)
            _Armado.SeleccionaProceso(Armado_Class.TipoConsulta.PorLlave)
            If Not _Armado.Err Then
                cmdModificar.Disabled = False
                txtCajaXConjunto.Text = _Armado.CajaXConjunto
                txtUnidadXCaja.Text = _Armado.UnidadXCaja
            Else
                Common_Class.DisplayError(Me, _Armado.ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, "El producto no cuenta con Armado o Armado Origen", False)
        End If
        _Armado = Nothing
    End Sub

    Private Sub LlenaComboArmado()
        Dim _Armado As New Armado_Class

        ' The grid cell text is converted through Double first, so numeric text with decimals is
        ' accepted; CInt then rounds it to a whole company id.
        _Armado.IDCompania = CInt(CDbl(txtIDCompaniaConjunto.Text))
        _Armado.IDProducto = txtIDProductoConjunto.Text.Trim
        ' Right after the combo is filled, its selected entry is loaded, so the values shown
        ' always match the entry shown.
        _Armado.CargaComboDBSinOrigen(ddlArmado)
        If Not _Armado.Err Then
            txtIDArmado.Text = ddlArmado.SelectedValue
            Armado()
        Else
            Common_Class.DisplayError(Me, _Armado.ErrorStr, False)
        End If
        _Armado = Nothing
    End Sub

    ''' <summary>
    ''' Second link of the selection chain. It gets the entry type, needed later for label
    ''' configuration, and the origin from the set's entry document, then fills the assembly combo.
    ''' A lookup error stops the chain, leaving cmdModificar disabled.
    ''' </summary>
    Private Sub DocumentoIngreso()
        Dim _DocumentoIngreso As New DocumentoIngreso_Class

        _DocumentoIngreso.IDDocumentoIngreso = txtIDDocumentoIngresoConjunto.Text.Trim
        _DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If Not _DocumentoIngreso.Err Then
            txtIDTipoIngresoConjunto.Text = _DocumentoIngreso.IDTipoIngreso
            txtIDOrigenConjunto.Text = _DocumentoIngreso.IDOrigen
            LlenaComboArmado()
        Else
            Common_Class.DisplayError(Me, _DocumentoIngreso.ErrorStr, False)
        End If
        _DocumentoIngreso = Nothing
    End Sub

    Private Sub ObtieneValores()
        Dim oVariablePC As New VariablesPC_Class

        ' This replaces the bodega taken from the query string with the value remembered for this
        ' user and page, when one exists. The other filters are restored only when a bodega is present. IDCompania
        ' is written but not read back, since the company comes from the session.
        Dim strIDBodega As String = oVariablePC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        If strIDBodega <> Nothing Then
            txtIDBodega.Text = strIDBodega
        End If
        If txtIDBodega.Text <> Nothing Then
            txtIDConjunto.Text = oVariablePC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
            txtDocumentoIngreso.Text = oVariablePC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso")
            txtIDProducto.Text = oVariablePC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
            txtIDUbicacion.Text = oVariablePC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
            txtLoteInterno.Text = oVariablePC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".LoteInterno")
            ' On the first request the grid is filled only here, so a page opened with no saved or
            ' query-string warehouse shows an empty grid.
            Recupera()
        End If
        oVariablePC = Nothing
    End Sub

    ''' <summary>
    ''' Fills the print-level dropdown from its entity table; Modificar converts the selected value
    ''' with CInt.
    ''' </summary>
    Private Sub NivelImpresion()
        Dim oNivelImpresionEtiquetaEntidadC As New EntidadC_Class(EntidadC_Class.Entidad.NivelImpresionEtiqueta)
        oNivelImpresionEtiquetaEntidadC.CargaComboDB(ddlNivelImpresion)
        If oNivelImpresionEtiquetaEntidadC.Err Then
            Common_Class.DisplayError(Me, oNivelImpresionEtiquetaEntidadC.ErrorStr, False)
        End If
        oNivelImpresionEtiquetaEntidadC = Nothing
    End Sub

    ''' <summary>
    ''' Fills the form on the first request. The bodega from the query string may be replaced by the
    ''' saved one inside ObtieneValores. The warehouse and product names are looked up afterwards,
    ''' so they match the restored ids.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = CStr(Session.Item("Cia"))
        txtNombreCompania.Text = CStr(Session.Item("CiaDesc"))
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        ObtieneValores()
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        'Llena Combo NivelImpresion
        NivelImpresion()
    End Sub

    ''' <summary>
    ''' On postbacks a cookie is removed through Seguridad_Class before validating. A failed check
    ''' redirects, and Response.Redirect ends the response, so the rest of Page_Load does not run.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seg As New Seguridad_Class
        If Me.Page.IsPostBack Then
            Seg.EliminaCookie(Me.Page)
        End If
        If Not Seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 51, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Seg = Nothing
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()
        ' Form setup runs once; on postbacks the controls keep their values and the event handlers
        ' do the work.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            Common_Class.LongitudTextConjunto(Session.Item("Cia"), txtIDConjunto)
        End If
    End Sub

#Region "Filtro"
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Guards the CLng and CInt conversions in refreshGrid: the warehouse must be numeric, and
        ' the location may be empty or numeric.
        If IsNumeric(txtIDBodega.Text) AndAlso (txtIDUbicacion.Text = Nothing OrElse IsNumeric(txtIDUbicacion.Text)) Then
            Recupera()
        Else
            Common_Class.DisplayError(Me, "La bodega y la ubicacion deben ser numericas", False)
        End If
    End Sub
#End Region

#Region "Grid Principal"
    ''' <summary>
    ''' Passes the column's sort expression to the sorting overload, which toggles direction and
    ''' stores it.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Copies cells by position: 0 set id, 2 entry document, 4 company, 5 product, 7 and 8 current
    ''' boxes and units, 10 quantity. It then starts the lookup chain through DocumentoIngreso.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        txtIDConjuntoAModificar.Text = DGDatos.SelectedItem.Cells(0).Text
        txtIDDocumentoIngresoConjunto.Text = DGDatos.SelectedItem.Cells(2).Text
        txtIDCompaniaConjunto.Text = DGDatos.SelectedItem.Cells(4).Text
        txtIDProductoConjunto.Text = DGDatos.SelectedItem.Cells(5).Text
        txtCajaXConjuntoAModificar.Text = DGDatos.SelectedItem.Cells(7).Text
        txtUnidadXCajaAModificar.Text = DGDatos.SelectedItem.Cells(8).Text
        txtCantidadConjunto.Text = DGDatos.SelectedItem.Cells(10).Text
        DocumentoIngreso()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Dim ItemType As ListItemType = e.Item.ItemType
        ' The footer is bound after all data rows, so Items.Count is the row count here; for
        ' example, 12 rows show "Registros: 12".
        If ItemType = ListItemType.Footer Then
            e.Item.Cells(1).Text = "Registros: " + DGDatos.Items.Count.ToString
        End If
    End Sub
#End Region

#Region "Modificar"
    ''' <summary>
    ''' cmdModificar is enabled only after Armado() loads values, and Recupera disables it again
    ''' after a save.
    ''' </summary>
    Private Sub cmdModificar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModificar.ServerClick
        Modificar()
    End Sub
#End Region

    ''' <summary>
    ''' Choosing another assembly reloads its boxes and units and enables cmdModificar again on
    ''' success.
    ''' </summary>
    Private Sub ddlArmado_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlArmado.SelectedIndexChanged
        txtIDArmado.Text = ddlArmado.SelectedValue
        Armado()
    End Sub

End Class
