''' <summary>
''' Web form for adding, editing, viewing and deleting the receiving settings of one product, keyed
''' by warehouse, company and product IDs passed in the query string. Page_Load checks permissions
''' on every request; on the first request it fills the drop-down lists and picks a mode. When all
''' three keys are "0" the form is blank for a new record; otherwise the record is loaded through
''' refreshCampos into AsignaControles and the key fields are locked. The save button runs
''' Actualiza, which copies the controls into a new ConfiguracionProductoIngreso_Class through
''' AsignaPropiedades and calls Agrega or Modifica; the delete button runs Elimina. Every operation
''' builds its own ConfiguracionProductoIngreso_Class and reads Err and ErrorStr after the call, so
''' across requests the page keeps only control state and the session values it reads.
''' </summary>
Public Class ConfiguracionProductoIngreso_ABC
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
    ''' Deletes the record whose keys come from the query string, not from the textboxes, so the
    ''' delete always hits the record the page was opened for. On failure the error text is shown
    ''' and the user stays on the form. On success a message is queued and the browser is sent back
    ''' to the catalog list page.
    ''' </summary>
    Private Sub Elimina()

        Dim _ConfiguracionProductoIngreso As New ConfiguracionProductoIngreso_Class

        _ConfiguracionProductoIngreso.IDBodega = Request.QueryString.Get("IDBodega")
        _ConfiguracionProductoIngreso.IDCompania = Request.QueryString.Get("IDCompania")
        ' Only the product key is trimmed, so " P1 " in the query string deletes product "P1",
        ' while the warehouse and company keys are passed exactly as received. Calling Trim
        ' requires the IDProducto parameter to be present in the query string.
        _ConfiguracionProductoIngreso.IDProducto = Request.QueryString.Get("IDProducto").Trim
        _ConfiguracionProductoIngreso.Elimina()

        If _ConfiguracionProductoIngreso.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionProductoIngreso.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionProductoIngreso.aspx")
        End If

        _ConfiguracionProductoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Resets the form after a successful add so the next record can be typed. Most lists go back
    ''' to their second entry (index 1), which relies on them still holding the items LlenaCombos
    ''' added on the first request and kept in view state. The company ID and name textboxes are not
    ''' reset, so the company prefilled from the session carries over to the next entry.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDProducto.Text = Nothing
        txtNombreProducto.Text = Nothing
        txtIDEstadoCalidad.Text = Nothing
        txtNombreEstadoCalidad.Text = Nothing
        txtIDTipoContenedor.Text = Nothing
        txtNombreTipoContenedor.Text = Nothing
        txtIDNivelImpresion.Text = Nothing
        txtNombreNivelImpresion.Text = Nothing
        txtIDCondicionIngreso.Text = Nothing
        txtNombreCondicionIngreso.Text = Nothing
        txtIDEtiqueta.Text = Nothing
        txtNombreEtiqueta.Text = Nothing
        ddlAplicaModuloCitas.SelectedIndex = 1
        ddlAplicaModuloPatios.SelectedIndex = 1
        ddlCapturaDoctoEnLinea.SelectedIndex = 1
        ddlTomarIDDoctoOriginal.SelectedIndex = 1
        ' The integer 1 is converted to the text "1", so a new record starts with 1 in the
        ' additional receipt percentage field instead of an empty box.
        txtPorcentajeReciboAdicional.Text = 1
        ddlGeneraConjuntoEnAduana.SelectedIndex = 1
        ddlSolicitaEstadoCalidad.SelectedIndex = 1
        ddlSolicitaTipoContenedor.SelectedIndex = 1
        ddlSolicitaArmado.SelectedIndex = 1
        ddlSolicitaLoteFabricante.SelectedIndex = 1
        ddlSolicitaLoteProveedor.SelectedIndex = 1
        ddlSolicitaFacturaOriginal.SelectedIndex = 1
        ddlSolicitaFechaFactura.SelectedIndex = 1
        ddlSolicitaFechaCaducidad.SelectedIndex = 1
        ddlSolicitaObservacion.SelectedIndex = 1
        ddlMostrarDatosVerificacion.SelectedIndex = 1
        ddlVerificacionAutomatica.SelectedIndex = 1
        ddlVerificaEstadoCalidad.SelectedIndex = 1
        ddlVerificaLoteFabricante.SelectedIndex = 1
        ddlVerificaLoteProveedor.SelectedIndex = 1
        ddlVerificaLoteInterno.SelectedIndex = 1
        ddlVerificaArmado.SelectedIndex = 1
        ddlVerificaProducto.SelectedIndex = 1
        ddlVerificaFechaCaducidad.SelectedIndex = 1
        ddlUbicacionAutomatica.SelectedIndex = 1
        ddlConfirmacionAutomatica.SelectedIndex = 1
        ddlPesarProducto.SelectedIndex = 1
        ddlDistribucionIngreso.SelectedIndex = 1
        ddlNuevoLoteArmadoCompleto.SelectedIndex = 1
        ddlNuevoLoteArmadoIncompleto.SelectedIndex = 1
        ddlAplicaPreverificacion.SelectedIndex = 1
        txtDiasCaducidad.Text = Nothing
        ddlIngresoConPesos.SelectedIndex = 1
        ddlVerificacionConCajas.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' Copies every editable setting from the controls onto the business object, leaving the three
    ''' keys for the caller to set. Actualiza runs this step before choosing between Agrega and
    ''' Modifica, so both paths send the same set of values.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionProductoIngreso As ConfiguracionProductoIngreso_Class)

        ' Only the quality state ID is trimmed and uppercased, so " ab " is sent as "AB". The
        ' other lookup IDs on the following lines are passed exactly as typed.
        _ConfiguracionProductoIngreso.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
        _ConfiguracionProductoIngreso.IDTipoContenedor = txtIDTipoContenedor.Text
        _ConfiguracionProductoIngreso.IDNivelImpresion = txtIDNivelImpresion.Text
        _ConfiguracionProductoIngreso.IDCondicionIngreso = txtIDCondicionIngreso.Text
        _ConfiguracionProductoIngreso.IDEtiqueta = txtIDEtiqueta.Text
        _ConfiguracionProductoIngreso.AplicaModuloCitas = Trim(ddlAplicaModuloCitas.SelectedValue)
        _ConfiguracionProductoIngreso.AplicaModuloPatios = Trim(ddlAplicaModuloPatios.SelectedValue)
        _ConfiguracionProductoIngreso.CapturaDoctoEnLinea = Trim(ddlCapturaDoctoEnLinea.SelectedValue)
        _ConfiguracionProductoIngreso.TomarIDDoctoOriginal = Trim(ddlTomarIDDoctoOriginal.SelectedValue)
        ' The text is parsed as a Double and then rounded to an Integer, so decimal input is
        ' accepted. CInt uses banker's rounding: "12.5" becomes 12 and "13.5" becomes 14. Empty or
        ' non-numeric text throws an InvalidCastException, and the decimal separator follows the
        ' server's current culture.
        _ConfiguracionProductoIngreso.PorcentajeReciboAdicional = CInt(CDbl(txtPorcentajeReciboAdicional.Text))
        _ConfiguracionProductoIngreso.GeneraConjuntoEnAduana = Trim(ddlGeneraConjuntoEnAduana.SelectedValue)
        _ConfiguracionProductoIngreso.SolicitaEstadoCalidad = Trim(ddlSolicitaEstadoCalidad.SelectedValue)
        ' For this list the selected value can be one of the extra codes appended in LlenaCombos
        ' as well as a yes/no entry, and it is passed on unchanged.
        _ConfiguracionProductoIngreso.SolicitaArmado = Trim(ddlSolicitaArmado.SelectedValue)
        _ConfiguracionProductoIngreso.SolicitaTipoContenedor = Trim(ddlSolicitaTipoContenedor.SelectedValue)
        _ConfiguracionProductoIngreso.SolicitaLoteFabricante = Trim(ddlSolicitaLoteFabricante.SelectedValue)
        _ConfiguracionProductoIngreso.SolicitaLoteProveedor = Trim(ddlSolicitaLoteProveedor.SelectedValue)
        _ConfiguracionProductoIngreso.SolicitaFacturaOriginal = Trim(ddlSolicitaFacturaOriginal.SelectedValue)
        _ConfiguracionProductoIngreso.SolicitaFechaFactura = Trim(ddlSolicitaFechaFactura.SelectedValue)
        _ConfiguracionProductoIngreso.SolicitaFechaCaducidad = Trim(ddlSolicitaFechaCaducidad.SelectedValue)
        _ConfiguracionProductoIngreso.SolicitaObservacion = Trim(ddlSolicitaObservacion.SelectedValue)
        _ConfiguracionProductoIngreso.MostrarDatosVerificacion = Trim(ddlMostrarDatosVerificacion.SelectedValue)
        _ConfiguracionProductoIngreso.VerificacionAutomatica = Trim(ddlVerificacionAutomatica.SelectedValue)
        _ConfiguracionProductoIngreso.VerificaEstadoCalidad = Trim(ddlVerificaEstadoCalidad.SelectedValue)
        _ConfiguracionProductoIngreso.VerificaLoteFabricante = Trim(ddlVerificaLoteFabricante.SelectedValue)
        _ConfiguracionProductoIngreso.VerificaLoteProveedor = Trim(ddlVerificaLoteProveedor.SelectedValue)
        _ConfiguracionProductoIngreso.VerificaLoteInterno = Trim(ddlVerificaLoteInterno.SelectedValue)
        _ConfiguracionProductoIngreso.VerificaArmado = Trim(ddlVerificaArmado.SelectedValue)
        _ConfiguracionProductoIngreso.VerificaProducto = Trim(ddlVerificaProducto.SelectedValue)
        _ConfiguracionProductoIngreso.VerificaFechaCaducidad = Trim(ddlVerificaFechaCaducidad.SelectedValue)
        _ConfiguracionProductoIngreso.UbicacionAutomatica = Trim(ddlUbicacionAutomatica.SelectedValue)
        _ConfiguracionProductoIngreso.ConfirmacionAutomatica = Trim(ddlConfirmacionAutomatica.SelectedValue)
        _ConfiguracionProductoIngreso.PesarProducto = Trim(ddlPesarProducto.SelectedValue)
        _ConfiguracionProductoIngreso.DistribucionIngreso = Trim(ddlDistribucionIngreso.SelectedValue)
        _ConfiguracionProductoIngreso.NuevoLoteArmadoCompleto = Trim(ddlNuevoLoteArmadoCompleto.SelectedValue)
        _ConfiguracionProductoIngreso.NuevoLoteArmadoIncompleto = Trim(ddlNuevoLoteArmadoIncompleto.SelectedValue)
        _ConfiguracionProductoIngreso.AplicaPreVerificacion = Trim(ddlAplicaPreverificacion.SelectedValue)
        ' In VB a string compared with Nothing is compared as an empty string, so a blank or
        ' whitespace-only field skips this assignment and leaves DiasCaducidad at whatever value
        ' the new object starts with. Any other text is assigned as typed and is not validated
        ' here.
        If Not txtDiasCaducidad.Text.Trim = Nothing Then _ConfiguracionProductoIngreso.DiasCaducidad = txtDiasCaducidad.Text
        _ConfiguracionProductoIngreso.IngresoConPesos = Trim(ddlIngresoConPesos.SelectedValue)
        _ConfiguracionProductoIngreso.VerificacionConCajas = Trim(ddlVerificacionConCajas.SelectedValue)

    End Sub

    ''' <summary>
    ''' Saves the form. Values are copied first, then the keys are chosen by mode, then Agrega or
    ''' Modifica runs. After an add succeeds the form is cleared for another entry; after a modify
    ''' succeeds the user is redirected to the list page. After either kind of failure the error is
    ''' shown and the typed values stay on the form.
    ''' </summary>
    Private Sub Actualiza()

        Dim _ConfiguracionProductoIngreso As New ConfiguracionProductoIngreso_Class

        AsignaPropiedades(_ConfiguracionProductoIngreso)

        ' Add mode needs all three query keys to be exactly "0". For example IDBodega=0,
        ' IDCompania=0 and IDProducto=0 takes the keys from the textboxes and calls Agrega. Any
        ' other combination, including just one key being "0", takes the query-string keys and
        ' calls Modifica.
        If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDProducto") = "0" Then
            _ConfiguracionProductoIngreso.IDBodega = txtIDBodega.Text
            ' In add mode the company ID comes from the textbox that Page_Load prefilled from the
            ' session, not from user input.
            _ConfiguracionProductoIngreso.IDCompania = txtIDCompania.Text
            _ConfiguracionProductoIngreso.IDProducto = txtIDProducto.Text.Trim
            _ConfiguracionProductoIngreso.Agrega()
        Else
            _ConfiguracionProductoIngreso.IDBodega = Request.QueryString.Get("IDBodega")
            _ConfiguracionProductoIngreso.IDCompania = Request.QueryString.Get("IDCompania")
            ' As in Elimina, only the product key taken from the query string is trimmed.
            _ConfiguracionProductoIngreso.IDProducto = Request.QueryString.Get("IDProducto").Trim
            _ConfiguracionProductoIngreso.Modifica()
        End If

        If _ConfiguracionProductoIngreso.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionProductoIngreso.ErrorStr)
        Else
            ' Repeats the mode test from the save step, so the success message and the follow-up
            ' action match the Agrega or Modifica call that ran.
            If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDProducto") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                ' Runs only after a successful add. The user stays on the page with a reset form
                ' instead of being redirected.
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionProductoIngreso.aspx")
            End If
        End If

        _ConfiguracionProductoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Loads a record into the controls, the reverse of AsignaPropiedades. It also fills the key
    ''' and description textboxes that AsignaPropiedades never reads back. Each list's selected
    ''' index is taken from Common_Class.BuscaEnCombo for the stored value, so the lists must
    ''' already be filled by LlenaCombos before this runs, which Page_Load ensures.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionProductoIngreso As ConfiguracionProductoIngreso_Class)

        txtIDBodega.Text = _ConfiguracionProductoIngreso.IDBodega
        txtNombreBodega.Text = _ConfiguracionProductoIngreso.NombreBodega
        txtIDCompania.Text = _ConfiguracionProductoIngreso.IDCompania
        txtNombreCompania.Text = _ConfiguracionProductoIngreso.NombreCompania
        txtIDProducto.Text = _ConfiguracionProductoIngreso.IDProducto
        txtNombreProducto.Text = _ConfiguracionProductoIngreso.NombreProducto
        txtIDEstadoCalidad.Text = _ConfiguracionProductoIngreso.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _ConfiguracionProductoIngreso.NombreEstadoCalidad
        txtIDTipoContenedor.Text = _ConfiguracionProductoIngreso.IDTipoContenedor
        txtNombreTipoContenedor.Text = _ConfiguracionProductoIngreso.NombreTipoContenedor
        txtIDNivelImpresion.Text = _ConfiguracionProductoIngreso.IDNivelImpresion
        txtNombreNivelImpresion.Text = _ConfiguracionProductoIngreso.NombreNivelImpresion
        txtIDCondicionIngreso.Text = _ConfiguracionProductoIngreso.IDCondicionIngreso
        txtNombreCondicionIngreso.Text = _ConfiguracionProductoIngreso.NombreCondicionIngreso
        txtIDEtiqueta.Text = _ConfiguracionProductoIngreso.IDEtiqueta
        txtNombreEtiqueta.Text = _ConfiguracionProductoIngreso.NombreEtiqueta
        ddlAplicaModuloCitas.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaModuloCitas, _ConfiguracionProductoIngreso.AplicaModuloCitas)
        ddlAplicaModuloPatios.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaModuloPatios, _ConfiguracionProductoIngreso.AplicaModuloPatios)
        ddlCapturaDoctoEnLinea.SelectedIndex = Common_Class.BuscaEnCombo(ddlCapturaDoctoEnLinea, _ConfiguracionProductoIngreso.CapturaDoctoEnLinea)
        ddlTomarIDDoctoOriginal.SelectedIndex = Common_Class.BuscaEnCombo(ddlTomarIDDoctoOriginal, _ConfiguracionProductoIngreso.TomarIDDoctoOriginal)
        ' The stored integer percentage is converted implicitly to text for the textbox.
        txtPorcentajeReciboAdicional.Text = _ConfiguracionProductoIngreso.PorcentajeReciboAdicional
        ddlGeneraConjuntoEnAduana.SelectedIndex = Common_Class.BuscaEnCombo(ddlGeneraConjuntoEnAduana, _ConfiguracionProductoIngreso.GeneraConjuntoEnAduana)
        ddlSolicitaEstadoCalidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaEstadoCalidad, _ConfiguracionProductoIngreso.SolicitaEstadoCalidad)
        ddlSolicitaTipoContenedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaTipoContenedor, _ConfiguracionProductoIngreso.SolicitaTipoContenedor)
        ddlSolicitaArmado.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaArmado, _ConfiguracionProductoIngreso.SolicitaArmado)
        ddlSolicitaLoteFabricante.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaLoteFabricante, _ConfiguracionProductoIngreso.SolicitaLoteFabricante)
        ddlSolicitaLoteProveedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaLoteProveedor, _ConfiguracionProductoIngreso.SolicitaLoteProveedor)
        ddlSolicitaFacturaOriginal.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaFacturaOriginal, _ConfiguracionProductoIngreso.SolicitaFacturaOriginal)
        ddlSolicitaFechaFactura.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaFechaFactura, _ConfiguracionProductoIngreso.SolicitaFechaFactura)
        ddlSolicitaFechaCaducidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaFechaCaducidad, _ConfiguracionProductoIngreso.SolicitaFechaCaducidad)
        ddlSolicitaObservacion.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaObservacion, _ConfiguracionProductoIngreso.SolicitaObservacion)
        ddlMostrarDatosVerificacion.SelectedIndex = Common_Class.BuscaEnCombo(ddlMostrarDatosVerificacion, _ConfiguracionProductoIngreso.MostrarDatosVerificacion)
        ddlVerificacionAutomatica.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificacionAutomatica, _ConfiguracionProductoIngreso.VerificacionAutomatica)
        ddlVerificaEstadoCalidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificaEstadoCalidad, _ConfiguracionProductoIngreso.VerificaEstadoCalidad)
        ddlVerificaLoteFabricante.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificaLoteFabricante, _ConfiguracionProductoIngreso.VerificaLoteFabricante)
        ddlVerificaLoteProveedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificaLoteProveedor, _ConfiguracionProductoIngreso.VerificaLoteProveedor)
        ddlVerificaLoteInterno.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificaLoteInterno, _ConfiguracionProductoIngreso.VerificaLoteInterno)
        ddlVerificaArmado.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificaArmado, _ConfiguracionProductoIngreso.VerificaArmado)
        ddlVerificaProducto.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificaProducto, _ConfiguracionProductoIngreso.VerificaProducto)
        ddlVerificaFechaCaducidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificaFechaCaducidad, _ConfiguracionProductoIngreso.VerificaFechaCaducidad)
        ddlUbicacionAutomatica.SelectedIndex = Common_Class.BuscaEnCombo(ddlUbicacionAutomatica, _ConfiguracionProductoIngreso.UbicacionAutomatica)
        ddlConfirmacionAutomatica.SelectedIndex = Common_Class.BuscaEnCombo(ddlConfirmacionAutomatica, _ConfiguracionProductoIngreso.ConfirmacionAutomatica)
        ddlPesarProducto.SelectedIndex = Common_Class.BuscaEnCombo(ddlPesarProducto, _ConfiguracionProductoIngreso.PesarProducto)
        ddlDistribucionIngreso.SelectedIndex = Common_Class.BuscaEnCombo(ddlDistribucionIngreso, _ConfiguracionProductoIngreso.DistribucionIngreso)
        ddlNuevoLoteArmadoCompleto.SelectedIndex = Common_Class.BuscaEnCombo(ddlNuevoLoteArmadoCompleto, _ConfiguracionProductoIngreso.NuevoLoteArmadoCompleto)
        ddlNuevoLoteArmadoIncompleto.SelectedIndex = Common_Class.BuscaEnCombo(ddlNuevoLoteArmadoIncompleto, _ConfiguracionProductoIngreso.NuevoLoteArmadoIncompleto)
        ddlAplicaPreverificacion.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaPreverificacion, _ConfiguracionProductoIngreso.AplicaPreVerificacion)
        ' DiasCaducidad is converted implicitly to text. On save this field is written back only
        ' when it is not blank.
        txtDiasCaducidad.Text = _ConfiguracionProductoIngreso.DiasCaducidad
        ddlIngresoConPesos.SelectedIndex = Common_Class.BuscaEnCombo(ddlIngresoConPesos, _ConfiguracionProductoIngreso.IngresoConPesos)
        ddlVerificacionConCajas.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificacionConCajas, _ConfiguracionProductoIngreso.VerificacionConCajas)

    End Sub

    ''' <summary>
    ''' Reads the record named by the query-string keys through SeleccionaProceso and, if that call
    ''' reports no error, pushes its values into the controls. The product key is used here without
    ''' trimming, unlike in Elimina and Actualiza.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _ConfiguracionProductoIngreso As New ConfiguracionProductoIngreso_Class

        _ConfiguracionProductoIngreso.IDBodega = Request.QueryString.Get("IDBodega")
        _ConfiguracionProductoIngreso.IDCompania = Request.QueryString.Get("IDCompania")
        _ConfiguracionProductoIngreso.IDProducto = Request.QueryString.Get("IDProducto")
        _ConfiguracionProductoIngreso.SeleccionaProceso()

        If _ConfiguracionProductoIngreso.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionProductoIngreso.ErrorStr)
        Else
            AsignaControles(_ConfiguracionProductoIngreso)
        End If

        _ConfiguracionProductoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Fills every yes/no list, each with "NO" passed as the second argument. It runs only on the
    ''' first request, because the items survive postbacks in view state and adding them again would
    ''' duplicate them.
    ''' </summary>
    Private Sub LlenaCombos()

        Common_Class.LlenacomboSN(ddlAplicaModuloCitas, "NO")
        Common_Class.LlenacomboSN(ddlAplicaModuloPatios, "NO")
        Common_Class.LlenacomboSN(ddlCapturaDoctoEnLinea, "NO")
        Common_Class.LlenacomboSN(ddlTomarIDDoctoOriginal, "NO")
        Common_Class.LlenacomboSN(ddlGeneraConjuntoEnAduana, "NO")
        Common_Class.LlenacomboSN(ddlSolicitaEstadoCalidad, "NO")
        Common_Class.LlenacomboSN(ddlSolicitaTipoContenedor, "NO")
        Common_Class.LlenacomboSN(ddlSolicitaArmado, "NO")
        ' After the yes/no entries, this list gets six extra codes. Their values are saved as
        ' plain strings through SolicitaArmado.
        ddlSolicitaArmado.Items.Add("VARIABLE")
        ddlSolicitaArmado.Items.Add("IGUALCANTIDAD")
        ddlSolicitaArmado.Items.Add("UXCIGUAL1")
        ddlSolicitaArmado.Items.Add("CXPIGUAL1")
        ddlSolicitaArmado.Items.Add("UXCYCXP1")
        ddlSolicitaArmado.Items.Add("SINORIGEN")
        ' Some lists are filled with LlenacomboSNOb instead of LlenacomboSN, so their entries can
        ' differ from the plain yes/no lists, and BuscaEnCombo must find stored values among those
        ' entries.
        Common_Class.LlenacomboSNOb(ddlSolicitaLoteFabricante, "NO")
        Common_Class.LlenacomboSNOb(ddlSolicitaLoteProveedor, "NO")
        Common_Class.LlenacomboSNOb(ddlSolicitaFacturaOriginal, "NO")
        Common_Class.LlenacomboSNOb(ddlSolicitaFechaFactura, "NO")
        Common_Class.LlenacomboSNOb(ddlSolicitaFechaCaducidad, "NO")
        Common_Class.LlenacomboSNOb(ddlSolicitaObservacion, "NO")
        Common_Class.LlenacomboSN(ddlMostrarDatosVerificacion, "NO")
        Common_Class.LlenacomboSN(ddlVerificacionAutomatica, "NO")
        Common_Class.LlenacomboSN(ddlVerificaEstadoCalidad, "NO")
        Common_Class.LlenacomboSNOb(ddlVerificaLoteFabricante, "NO")
        Common_Class.LlenacomboSNOb(ddlVerificaLoteProveedor, "NO")
        Common_Class.LlenacomboSN(ddlVerificaLoteInterno, "NO")
        Common_Class.LlenacomboSN(ddlVerificaArmado, "NO")
        Common_Class.LlenacomboSN(ddlVerificaProducto, "NO")
        Common_Class.LlenacomboSNOb(ddlVerificaFechaCaducidad, "NO")
        Common_Class.LlenacomboSN(ddlUbicacionAutomatica, "NO")
        Common_Class.LlenacomboSN(ddlConfirmacionAutomatica, "NO")
        Common_Class.LlenacomboSN(ddlPesarProducto, "NO")
        Common_Class.LlenacomboSN(ddlDistribucionIngreso, "NO")
        Common_Class.LlenacomboSN(ddlNuevoLoteArmadoCompleto, "NO")
        Common_Class.LlenacomboSN(ddlNuevoLoteArmadoIncompleto, "NO")
        Common_Class.LlenacomboSN(ddlAplicaPreverificacion, "NO")
        Common_Class.LlenacomboSN(ddlIngresoConPesos, "NO")
        Common_Class.LlenacomboSN(ddlVerificacionConCajas, "NO")

    End Sub

    ''' <summary>
    ''' Makes the form view-only. It hides the save and delete buttons and every lookup button,
    ''' makes the lookup IDs and numeric textboxes non-editable, and disables every list. On the
    ''' first request it runs after ValidaPermisos, so it overrides the button visibility that
    ''' permissions set.
    ''' </summary>
    Private Sub InhabilitaDetalle()

        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtIDEstadoCalidad)
        cmdEstadoCalidad.Visible = False
        Common_Class.NoEditable(txtIDTipoContenedor)
        cmdTipoContenedor.Visible = False
        Common_Class.NoEditable(txtIDNivelImpresion)
        cmdNivelImpresion.Visible = False
        Common_Class.NoEditable(txtIDCondicionIngreso)
        cmdCondicionIngreso.Visible = False
        Common_Class.NoEditable(txtIDEtiqueta)
        cmdEtiqueta.Visible = False
        ddlAplicaModuloCitas.Enabled = False
        ddlAplicaModuloPatios.Enabled = False
        ddlCapturaDoctoEnLinea.Enabled = False
        ddlTomarIDDoctoOriginal.Enabled = False
        Common_Class.NoEditable(txtPorcentajeReciboAdicional)
        ddlGeneraConjuntoEnAduana.Enabled = False
        ddlSolicitaEstadoCalidad.Enabled = False
        ddlSolicitaTipoContenedor.Enabled = False
        ddlSolicitaArmado.Enabled = False
        ddlSolicitaLoteFabricante.Enabled = False
        ddlSolicitaLoteProveedor.Enabled = False
        ddlSolicitaFacturaOriginal.Enabled = False
        ddlSolicitaFechaFactura.Enabled = False
        ddlSolicitaFechaCaducidad.Enabled = False
        ddlSolicitaObservacion.Enabled = False
        ddlMostrarDatosVerificacion.Enabled = False
        ddlVerificacionAutomatica.Enabled = False
        ddlVerificaEstadoCalidad.Enabled = False
        ddlVerificaLoteFabricante.Enabled = False
        ddlVerificaLoteProveedor.Enabled = False
        ddlVerificaLoteInterno.Enabled = False
        ddlVerificaArmado.Enabled = False
        ddlVerificaProducto.Enabled = False
        ddlVerificaFechaCaducidad.Enabled = False
        ddlUbicacionAutomatica.Enabled = False
        ddlConfirmacionAutomatica.Enabled = False
        ddlPesarProducto.Enabled = False
        ddlDistribucionIngreso.Enabled = False
        ddlNuevoLoteArmadoCompleto.Enabled = False
        ddlNuevoLoteArmadoIncompleto.Enabled = False
        ddlAplicaPreverificacion.Enabled = False
        Common_Class.NoEditable(txtDiasCaducidad)
        ddlIngresoConPesos.Enabled = False
        ddlVerificacionConCajas.Enabled = False

    End Sub

    ''' <summary>
    ''' Runs in edit mode on the first request. It locks the warehouse and product keys and hides
    ''' their lookup buttons, which keeps the shown record consistent with the query-string keys
    ''' that Actualiza and Elimina use. When the query string has Detalle=SI, the whole form is also
    ''' made view-only.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        txtIDProducto.ReadOnly = True
        Common_Class.NoEditable(txtIDProducto)
        cmdProducto.Visible = False
        If Request.QueryString.Get("Detalle") = "SI" Then InhabilitaDetalle()

    End Sub

    ''' <summary>
    ''' Runs on every request before anything else in Page_Load. A user without access to the
    ''' product receiving submenu is redirected to the invalid-access page. Otherwise the save
    ''' button is shown only with the modify permission in edit mode or the add permission in add
    ''' mode, and the delete button only with the delete permission.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim _Seguridad As New Seguridad_Class

        ' EliminaCookie is called only on postbacks, never on the first request.
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        ' This call passes no option argument and is the general access check for the submenu; the
        ' calls that follow add a specific option.
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.Modulo.Catalogos, Common_Class.Menu.Productos, _
                    Common_Class.SubMenu.Proceso_de_Ingreso) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else

            ' The edit-mode test here requires all three keys to differ from "0", the same test
            ' Page_Load uses. Actualiza uses the opposite form, all three equal to "0" meaning
            ' add.
            If request.QueryString.Get("IDBodega") <> "0" And request.QueryString.Get("IDCompania") <> "0" And request.QueryString.Get("IDProducto") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.Modulo.Catalogos, Common_Class.Menu.Productos, _
                                    Common_Class.SubMenu.Proceso_de_Ingreso, Common_Class.Opcion.Modificacion)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.Modulo.Catalogos, Common_Class.Menu.Productos, _
                                    Common_Class.SubMenu.Proceso_de_Ingreso, Common_Class.Opcion.Alta)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.Modulo.Catalogos, Common_Class.Menu.Productos, _
                    Common_Class.SubMenu.Proceso_de_Ingreso, Common_Class.Opcion.Baja)

            End If

        _Seguridad = Nothing

    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. Lists, record data and the user label are loaded
    ''' only on the first request, and postbacks rely on view state for them. In edit mode the lists
    ''' are filled before refreshCampos runs, because AsignaControles selects entries inside those
    ''' lists.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            LlenaCombos()

            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDProducto") <> "0" Then
                ' The button caption changes to show that saving will modify an existing record.
                ' InhabilitaModifica runs before the data is loaded and may switch the page to
                ' view-only.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' In add mode the company comes from the session values, which Actualiza then uses
                ' as the company key for Agrega.
                txtIDCompania.Text = CType(Session("Cia"), String)
                txtNombreCompania.Text = CType(Session("CiaDesc"), String)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Saving goes through Actualiza, which decides between add and modify from the query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Actualiza()

    End Sub

    ''' <summary>
    ''' Deleting goes through Elimina, which uses only the query-string keys.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick

        Elimina()

    End Sub

End Class
