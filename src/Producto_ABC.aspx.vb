''' <summary>
''' Adds, modifies, deletes and displays one product record through Producto_Class, choosing the
''' mode from the IDCompania and IDProducto query-string values. Page_Load checks permissions on
''' every request. On the first request it fills the combos and then either loads the existing
''' record into the controls through AsignaControles or prepares an empty add form with the session
''' company. On Aceptar, Actualiza copies the controls into a new Producto_Class with
''' AsignaPropiedades and calls Agrega or Modifica; on Borrar, Elimina removes the record named by
''' the query string. After a successful add the page either clears itself for another entry or,
''' depending on a checkbox and a configuration value, redirects to CriterioAlmacenaje_ABC with the
''' new product ID.
''' </summary>
Public Class Producto_ABC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Holds the signed-in user name, which is set only on the first request; as a Label its text
    ''' is kept across postbacks in ViewState, which is what lets EscribeValores and the checkbox
    ''' handler use it as a key on later requests.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' In add mode this is filled from Session("Cia") and Actualiza reads it back with CLng as the
    ''' new record's company; in modify mode the company comes from the query string instead.
    ''' </summary>
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDivisionProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDivision As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDGrupoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreGrupo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDFamiliaProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreFamilia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUnidadProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUnidadMedidaIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUnidadMedidaSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDefinicionAlmacenaje As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDefinicionAlmacenaje As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCaducidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDiasReanalisis As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDiasCaducidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdUnidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCaducidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDRotacionABC As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreRotacionABC As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUnidadCubicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUnidadCubicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdUnidadCubicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtPeso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLargo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAncho As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAlto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVolumen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCostoAlmacen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCostoUnitario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEAN13 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDUN14 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUPC128 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPesoPieza As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLargoPieza As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAnchoPieza As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAltoPieza As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVolumenPieza As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLeyenda As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlEtiqueta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGrupo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLinea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDefinicion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRotacionABC As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDivision As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFamilia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlSeEmpaca As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Its checked state is stored per user and page through Common_Class.EscribeIrURL, and after a
    ''' successful add it decides whether the page clears itself or may redirect to
    ''' CriterioAlmacenaje_ABC.
    ''' </summary>
    Protected WithEvents chkCriterioAlmacenaje As System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEspecie As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVariedad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCalibre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCategoria As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlProductoActivo As System.Web.UI.WebControls.DropDownList

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

#Region "Variables"
#End Region
#Region "Subs y Funciones"


    ''' <summary>
    ''' Deletes the record identified by the query-string keys, not by the text boxes, so edits on
    ''' screen do not change which record is removed. CLng throws if IDCompania is missing or not
    ''' numeric, and Trim throws if IDProducto is absent because QueryString.Get then returns
    ''' Nothing. On success it shows a message and redirects to the product list; on failure the
    ''' page stays with the error displayed.
    ''' </summary>
    Private Sub Elimina()
        Dim oProducto As New Producto_Class()
        oProducto.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
        oProducto.IDProducto = Page.Request.QueryString.Get("IDProducto").Trim
        oProducto.Elimina()
        If oProducto.Err Then
            Common_Class.DisplayError(Me, oProducto.ErrorStr, False)
        Else
            'informa del registro eliminado
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            'regresa a la pagina madre 
            Response.Redirect("/LORSANIX/Catalogos/Producto.aspx")
        End If
        oProducto = Nothing
    End Sub

    ''' <summary>
    ''' Stores, for the user shown in lblUsuario, this page's add-mode URL under a variable named
    ''' after the CriterioAlmacenaje_ABC page URL. Actualiza calls it just before redirecting there,
    ''' and a failure here only shows a message and does not stop that redirect.
    ''' </summary>
    Private Sub EscribeValores()
        Dim vars As New VariablesPC_Class
        vars.Escribe(lblUsuario.Text, "/LORSANIX/Catalogos/CriterioAlmacenaje_ABC.aspx.Url", "/LORSANIX/Catalogos/Producto_ABC.aspx?IDCompania=0&IDProducto=0")
        If vars.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another product can be entered; the company boxes
    ''' are not touched, so the next record goes to the same company. The combos are reset by index
    ''' rather than by value, so the item order set by the Common_Class fill calls in Page_Load
    ''' decides what ends up selected.
    ''' </summary>
    Private Sub Inicializa()
        txtIDProducto.Text = Nothing
        txtIDTipoProducto.Text = Nothing
        txtNombreTipo.Text = Nothing
        txtIDDivisionProducto.Text = Nothing
        txtNombreDivision.Text = Nothing
        txtIDGrupoProducto.Text = Nothing
        txtNombreGrupo.Text = Nothing
        txtIDFamiliaProducto.Text = Nothing
        txtNombreFamilia.Text = Nothing
        txtIDLineaVenta.Text = Nothing
        txtNombreLineaVenta.Text = Nothing
        txtIDUnidadProducto.Text = Nothing
        txtIDUnidadMedidaIngreso.Text = Nothing
        txtIDUnidadMedidaSalida.Text = Nothing
        txtIDDefinicionAlmacenaje.Text = Nothing
        txtNombreDefinicionAlmacenaje.Text = Nothing
        txtIDCaducidad.Text = Nothing
        txtDiasReanalisis.Text = Nothing
        txtDiasCaducidad.Text = Nothing
        txtIDRotacionABC.Text = Nothing
        txtNombreRotacionABC.Text = Nothing
        txtNombre.Text = Nothing
        txtPeso.Text = Nothing
        txtLargo.Text = Nothing
        txtAncho.Text = Nothing
        txtAlto.Text = Nothing
        txtVolumen.Text = Nothing
        txtCostoUnitario.Text = Nothing
        txtCostoAlmacen.Text = Nothing
        txtPesoPieza.Text = Nothing
        txtLargoPieza.Text = Nothing
        txtAnchoPieza.Text = Nothing
        txtAltoPieza.Text = Nothing
        txtVolumenPieza.Text = Nothing
        txtEAN13.Text = Nothing
        txtUPC128.Text = Nothing
        txtDUN14.Text = Nothing
        ddlSeEmpaca.SelectedIndex = 1
        ddlEtiqueta.SelectedIndex = 1
        ddlProductoActivo.SelectedIndex = 0
        txtLeyenda.Text = Nothing
        txtObservacion.Text = Nothing
        txtNota1.Text = Nothing
        txtNota2.Text = Nothing
        txtEspecie.Text = Nothing
        txtVariedad.Text = Nothing
        txtCalibre.Text = Nothing
        txtCategoria.Text = Nothing
        txtOrigen.Text = Nothing
    End Sub

    ''' <summary>
    ''' Copies the controls into the business object. IDs converted directly with CInt must hold
    ''' numeric text, because CInt throws on an empty string and nothing here catches it. The other
    ''' numeric boxes are passed through SSi before CInt or CDbl.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Producto As Producto_Class)
        _Producto.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        ' Pairs with AsignaControles, which shows a stored 0 as an empty box, so a record loaded
        ' with IDDivisionProducto 0 comes back here with blank text.
        _Producto.IDDivisionProducto = CInt(SSi(txtIDDivisionProducto.Text, Nothing, txtIDDivisionProducto.Text))
        _Producto.IDGrupoProducto = CInt(SSi(txtIDGrupoProducto.Text, Nothing, txtIDGrupoProducto.Text))
        _Producto.IDFamiliaProducto = CInt(SSi(txtIDFamiliaProducto.Text, Nothing, txtIDFamiliaProducto.Text))
        _Producto.IDLineaVenta = CInt(txtIDLineaVenta.Text)
        _Producto.IDUnidadProducto = CInt(txtIDUnidadProducto.Text)
        _Producto.IDDefinicionAlmacenaje = CInt(txtIDDefinicionAlmacenaje.Text)
        _Producto.IDCaducidad = CInt(txtIDCaducidad.Text)
        _Producto.IDRotacionABC = CInt(SSi(txtIDRotacionABC.Text, Nothing, txtIDRotacionABC.Text))
        _Producto.IDUnidadCubicacion = CInt(txtIDUnidadCubicacion.Text)
        ' Only the name and the free-text fields below pass through BuscaEliminaCadena with a
        ' single-quote argument; the barcode fields and Leyenda do not.
        _Producto.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _Producto.Peso = CDbl(SSi(txtPeso.Text, Nothing, txtPeso.Text))
        _Producto.Largo = CDbl(SSi(txtLargo.Text, Nothing, txtLargo.Text))
        _Producto.Ancho = CDbl(SSi(txtAncho.Text, Nothing, txtAncho.Text))
        _Producto.Alto = CDbl(SSi(txtAlto.Text, Nothing, txtAlto.Text))
        _Producto.Volumen = CDbl(SSi(txtVolumen.Text, Nothing, txtVolumen.Text))
        _Producto.CostoUnitario = CDbl(SSi(txtCostoUnitario.Text, Nothing, txtCostoUnitario.Text))
        _Producto.CostoAlmacen = CDbl(SSi(txtCostoAlmacen.Text, Nothing, txtCostoAlmacen.Text))
        _Producto.PesoPieza = CDbl(SSi(txtPesoPieza.Text, Nothing, txtPesoPieza.Text))
        _Producto.LargoPieza = CDbl(SSi(txtLargoPieza.Text, Nothing, txtLargoPieza.Text))
        _Producto.AnchoPieza = CDbl(SSi(txtAnchoPieza.Text, Nothing, txtAnchoPieza.Text))
        _Producto.AltoPieza = CDbl(SSi(txtAltoPieza.Text, Nothing, txtAltoPieza.Text))
        _Producto.VolumenPieza = CDbl(SSi(txtVolumenPieza.Text, Nothing, txtVolumenPieza.Text))
        ' Barcodes are only trimmed; their length and digits are not checked here.
        _Producto.EAN13 = txtEAN13.Text.Trim
        _Producto.UPC128 = txtUPC128.Text.Trim
        _Producto.DUN14 = txtDUN14.Text.Trim
        ' Each combo contributes its selected item's value, so what is saved depends on the values
        ' the Common_Class fill calls put into each list.
        _Producto.SeEmpaca = ddlSeEmpaca.SelectedValue.Trim
        _Producto.Etiqueta = ddlEtiqueta.SelectedValue.Trim
        _Producto.ProductoActivo = ddlProductoActivo.SelectedValue.Trim
        ' In Visual Basic, comparing a String with Nothing treats Nothing as an empty string, so
        ' each field is assigned only when it has non-blank text; otherwise the property keeps
        ' whatever value the new Producto_Class starts with. Mid then cuts the text to the limit,
        ' e.g. a 2,500-character legend keeps its first 2,000 characters.
        If txtLeyenda.Text.Trim <> Nothing Then _Producto.Leyenda = Mid(txtLeyenda.Text.Trim, 1, 2000)
        ' BuscaEliminaCadena runs before Mid, so the 200-character limit applies to its result,
        ' not to the text as typed.
        If txtObservacion.Text.Trim <> Nothing Then _Producto.Observacion = Mid(BuscaEliminaCadena("'", txtObservacion.Text.Trim), 1, 200)
        If txtNota1.Text.Trim <> Nothing Then _Producto.Nota1 = Mid(BuscaEliminaCadena("'", txtNota1.Text.Trim), 1, 100)
        If txtNota2.Text.Trim <> Nothing Then _Producto.Nota2 = Mid(BuscaEliminaCadena("'", txtNota2.Text.Trim), 1, 100)
        If txtEspecie.Text.Trim <> Nothing Then _Producto.Especie = Mid(BuscaEliminaCadena("'", txtEspecie.Text.Trim), 1, 40)
        If txtVariedad.Text.Trim <> Nothing Then _Producto.Variedad = Mid(BuscaEliminaCadena("'", txtVariedad.Text.Trim), 1, 40)
        If txtCalibre.Text.Trim <> Nothing Then _Producto.Calibre = Mid(BuscaEliminaCadena("'", txtCalibre.Text.Trim), 1, 40)
        If txtCategoria.Text.Trim <> Nothing Then _Producto.Categoria = Mid(BuscaEliminaCadena("'", txtCategoria.Text.Trim), 1, 40)
        If txtOrigen.Text.Trim <> Nothing Then _Producto.Origen = Mid(BuscaEliminaCadena("'", txtOrigen.Text.Trim), 1, 40)
    End Sub

    ''' <summary>
    ''' Saves the form. Properties are assigned before the add/modify branch, so a conversion error
    ''' in AsignaPropiedades stops the request before Agrega or Modifica is called. The add branch
    ''' is taken only when both query-string keys are exactly "0"; every other combination modifies
    ''' the record named by the query string.
    ''' </summary>
    Private Sub Actualiza()
        Dim oProducto As New Producto_Class()
        ' Reads the first value of the InterfazConfig application setting on every save,
        ' modifications included; if the key is absent, GetValues returns Nothing and the GetValue
        ' call throws.
        Dim sInterfazConfig As String = CType(System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0), String)
        Dim vInterfaz As String
        AsignaPropiedades(oProducto)
        If Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDProducto") = "0" Then
            'agregar
            oProducto.IDCompania = CLng(txtIDCompania.Text)
            oProducto.IDProducto = txtIDProducto.Text.Trim
            oProducto.Agrega()
        Else
            'modificar
            oProducto.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
            oProducto.IDProducto = Page.Request.QueryString.Get("IDProducto").Trim
            oProducto.Modifica()
        End If

        ' The outcome of Agrega or Modifica is read from Err and ErrorStr; on failure nothing is
        ' cleared, so the form keeps what was typed.
        If oProducto.Err Then
            Common_Class.DisplayError(Me, oProducto.ErrorStr, False)
        Else
            If Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDProducto") = "0" Then
                'informa del registro agregado
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                ' The ProductoConfig value is read only after a successful add, and it is only
                ' compared with "NO" below.
                vInterfaz = Persistencia_Class._LeerConfiguracion(sInterfazConfig, "ProductoConfig")
                ' Outcomes after an add: with the checkbox unchecked, the form is cleared. With it
                ' checked and ProductoConfig equal to "NO", the URL variable is saved and the page
                ' redirects with the new ID in _IDProducto. With it checked and any other value,
                ' the form is also cleared.
                If chkCriterioAlmacenaje.Checked = False Then
                    Inicializa()
                Else
                    If vInterfaz = "NO" Then
                        EscribeValores()
                        ' The new product ID is taken from the box, which has not been cleared on
                        ' this path, and the other keys in the target URL are sent as 0.
                        Response.Redirect("/LORSANIX/Catalogos/CriterioAlmacenaje_ABC.aspx?IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoUbicacion=0&IDProducto=0&_IDProducto=" & txtIDProducto.Text)
                    Else
                        'nuevo registro                      
                        Inicializa()
                    End If
                End If
            Else
                'informa del reristro modificado
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                'regresa a la pagina madre 
                Response.Redirect("/LORSANIX/Catalogos/Producto.aspx")
            End If
        End If
        sInterfazConfig = Nothing
        oProducto = Nothing
    End Sub

    ''' <summary>
    ''' Fills the controls from a record read by refreshCampos, the reverse of AsignaPropiedades.
    ''' Optional IDs and all measures and costs are shown blank when zero: IIf returns Nothing and
    ''' CStr(Nothing) gives an empty string, so a stored Peso of 0 shows as "" while 2.5 shows as
    ''' "2.5" in the server's number format. IIf evaluates both branches, which here are plain
    ''' property reads.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Producto As Producto_Class)
        txtIDCompania.Text = CStr(_Producto.IDCompania)
        txtNombreCompania.Text = _Producto.NombreCompania
        txtIDProducto.Text = _Producto.IDProducto
        txtIDTipoProducto.Text = CStr(_Producto.IDTipoProducto)
        txtNombreTipo.Text = _Producto.NombreTipo
        txtIDDivisionProducto.Text = CStr(IIf(_Producto.IDDivisionProducto = 0, Nothing, _Producto.IDDivisionProducto))
        txtNombreDivision.Text = _Producto.NombreDivision
        txtIDGrupoProducto.Text = CStr(IIf(_Producto.IDGrupoProducto = 0, Nothing, _Producto.IDGrupoProducto))
        txtNombreGrupo.Text = _Producto.NombreGrupo
        txtIDFamiliaProducto.Text = CStr(IIf(_Producto.IDFamiliaProducto = 0, Nothing, _Producto.IDFamiliaProducto))
        txtNombreFamilia.Text = _Producto.NombreFamilia
        txtIDLineaVenta.Text = CStr(_Producto.IDLineaVenta)
        txtNombreLineaVenta.Text = _Producto.NombreLineaVenta
        txtIDUnidadProducto.Text = _Producto.IDUnidadProducto
        txtIDUnidadMedidaIngreso.Text = _Producto.IDUnidadMedidaIngreso
        txtIDUnidadMedidaSalida.Text = _Producto.IDUnidadMedidaSalida
        txtIDDefinicionAlmacenaje.Text = CStr(_Producto.IDDefinicionAlmacenaje)
        txtNombreDefinicionAlmacenaje.Text = _Producto.NombreDefinicionAlmacenaje
        txtIDCaducidad.Text = CStr(_Producto.IDCaducidad)
        txtDiasReanalisis.Text = _Producto.DiasReanalisis
        txtDiasCaducidad.Text = _Producto.DiasCaducidad
        txtIDRotacionABC.Text = CStr(IIf(_Producto.IDRotacionABC = 0, Nothing, _Producto.IDRotacionABC))
        txtNombreRotacionABC.Text = _Producto.NombreRotacionABC
        txtIDUnidadCubicacion.Text = CStr(_Producto.IDUnidadCubicacion)
        txtNombreUnidadCubicacion.Text = _Producto.NombreUnidadCubicacion
        txtNombre.Text = _Producto.Nombre
        txtPeso.Text = CStr(IIf(_Producto.Peso = 0, Nothing, _Producto.Peso))
        txtLargo.Text = CStr(IIf(_Producto.Largo = 0, Nothing, _Producto.Largo))
        txtAncho.Text = CStr(IIf(_Producto.Ancho = 0, Nothing, _Producto.Ancho))
        txtAlto.Text = CStr(IIf(_Producto.Alto = 0, Nothing, _Producto.Alto))
        txtVolumen.Text = CStr(IIf(_Producto.Volumen = 0, Nothing, _Producto.Volumen))
        txtCostoUnitario.Text = CStr(IIf(_Producto.CostoUnitario = 0, Nothing, _Producto.CostoUnitario))
        txtCostoAlmacen.Text = CStr(IIf(_Producto.CostoAlmacen = 0, Nothing, _Producto.CostoAlmacen))
        txtPesoPieza.Text = CStr(IIf(_Producto.PesoPieza = 0, Nothing, _Producto.PesoPieza))
        txtLargoPieza.Text = CStr(IIf(_Producto.LargoPieza = 0, Nothing, _Producto.LargoPieza))
        txtAnchoPieza.Text = CStr(IIf(_Producto.AnchoPieza = 0, Nothing, _Producto.AnchoPieza))
        txtAltoPieza.Text = CStr(IIf(_Producto.AltoPieza = 0, Nothing, _Producto.AltoPieza))
        txtVolumenPieza.Text = CStr(IIf(_Producto.VolumenPieza = 0, Nothing, _Producto.VolumenPieza))
        txtEAN13.Text = _Producto.EAN13
        txtUPC128.Text = _Producto.UPC128
        txtDUN14.Text = _Producto.DUN14
        ' BuscaEnCombo maps the stored value to an index, so the combos must already be filled;
        ' Page_Load fills them before calling refreshCampos.
        ddlSeEmpaca.SelectedIndex = Common_Class.BuscaEnCombo(ddlSeEmpaca, _Producto.SeEmpaca)
        ddlEtiqueta.SelectedIndex = Common_Class.BuscaEnCombo(ddlEtiqueta, _Producto.Etiqueta)
        ddlProductoActivo.SelectedIndex = Common_Class.BuscaEnCombo(ddlProductoActivo, _Producto.ProductoActivo)
        txtLeyenda.Text = _Producto.Leyenda
        txtObservacion.Text = _Producto.Observacion
        txtNota1.Text = _Producto.Nota1
        txtNota2.Text = _Producto.Nota2
        txtEspecie.Text = _Producto.Especie
        txtVariedad.Text = _Producto.Variedad
        txtCalibre.Text = _Producto.Calibre
        txtCategoria.Text = _Producto.Categoria
        txtOrigen.Text = _Producto.Origen
    End Sub

    ''' <summary>
    ''' Modify-mode load: reads the record named by the query string through SeleccionaProceso and
    ''' fills the controls only if no error was flagged, leaving them empty otherwise.
    ''' </summary>
    Private Sub refreshCampos()
        Dim oProducto As New Producto_Class()
        oProducto.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
        oProducto.IDProducto = Page.Request.QueryString.Get("IDProducto").Trim
        oProducto.SeleccionaProceso()
        If oProducto.Err Then
            Common_Class.DisplayError(Me, oProducto.ErrorStr, False)
        Else
            AsignaControles(oProducto)
        End If
        oProducto = Nothing
    End Sub

    ''' <summary>
    ''' Add-mode setup, reached by passing a Boolean to select this overload. It shows the session
    ''' company and hands the checkbox to Common_Class.IniciaIrURL, using the same user name and
    ''' page path that the CheckedChanged handler writes with.
    ''' </summary>
    Private Sub refreshCampos(ByVal bAlta As Boolean)
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        'Revisa si fue seleccionada la opcion de redireccion inmediata
        chkCriterioAlmacenaje.Enabled = True
        Common_Class.IniciaIrURL(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkCriterioAlmacenaje)
    End Sub

    ''' <summary>
    ''' Read-only view used when the query string has Detalle=SI. It hides Aceptar, Borrar and every
    ''' lookup button, makes each input box non-editable, and disables the three combos directly.
    ''' Because it runs after ValidaPermisos in Page_Load, it hides the buttons even for users whose
    ''' permissions showed them.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtNombre)
        Common_Class.NoEditable(txtIDTipoProducto)
        cmdTipo.Visible = False
        Common_Class.NoEditable(txtIDDivisionProducto)
        cmdDivision.Visible = False
        Common_Class.NoEditable(txtIDGrupoProducto)
        cmdGrupo.Visible = False
        Common_Class.NoEditable(txtIDFamiliaProducto)
        cmdFamilia.Visible = False
        Common_Class.NoEditable(txtIDLineaVenta)
        cmdLinea.Visible = False
        Common_Class.NoEditable(txtIDUnidadProducto)
        cmdUnidad.Visible = False
        Common_Class.NoEditable(txtIDDefinicionAlmacenaje)
        cmdDefinicion.Visible = False
        Common_Class.NoEditable(txtIDCaducidad)
        cmdCaducidad.Visible = False
        Common_Class.NoEditable(txtIDRotacionABC)
        cmdRotacionABC.Visible = False
        Common_Class.NoEditable(txtIDUnidadCubicacion)
        cmdUnidadCubicacion.Visible = False
        Common_Class.NoEditable(txtPeso)
        Common_Class.NoEditable(txtLargo)
        Common_Class.NoEditable(txtAncho)
        Common_Class.NoEditable(txtAlto)
        Common_Class.NoEditable(txtVolumen)
        Common_Class.NoEditable(txtCostoUnitario)
        Common_Class.NoEditable(txtCostoAlmacen)
        Common_Class.NoEditable(txtPesoPieza)
        Common_Class.NoEditable(txtLargoPieza)
        Common_Class.NoEditable(txtAnchoPieza)
        Common_Class.NoEditable(txtAltoPieza)
        Common_Class.NoEditable(txtVolumenPieza)
        Common_Class.NoEditable(txtEAN13)
        Common_Class.NoEditable(txtUPC128)
        Common_Class.NoEditable(txtDUN14)
        ddlSeEmpaca.Enabled = False
        ddlEtiqueta.Enabled = False
        ddlProductoActivo.Enabled = False
        Common_Class.NoEditable(txtLeyenda)
        Common_Class.NoEditable(txtObservacion)
        Common_Class.NoEditable(txtNota1)
        Common_Class.NoEditable(txtNota2)
        Common_Class.NoEditable(txtEspecie)
        Common_Class.NoEditable(txtVariedad)
        Common_Class.NoEditable(txtCalibre)
        Common_Class.NoEditable(txtCategoria)
        Common_Class.NoEditable(txtOrigen)
    End Sub

    ''' <summary>
    ''' Modify-mode setup: the product ID is part of the record key taken from the query string, so
    ''' it is locked against editing, and Detalle=SI additionally switches to the read-only view.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False 'siempre permite borrar
        'deshabilita los campos requeridos para modificar
        Common_Class.NoEditable(txtIDProducto)
        If Page.Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, before anything else in Page_Load. The first
    ''' Valida call gates access to the whole page and redirects on failure; the extra last argument
    ''' in the later calls selects the permission checked for each button. Aceptar uses the modify
    ''' or the add permission depending on whether both query-string keys differ from "0".
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class()
        If Page.IsPostBack = True Then
            oSeguridad.EliminaCookie(Me.Page)
        End If
        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 80) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDProducto") <> "0" Then
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 80, 4) 'boton modifica
            Else
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 80, 2) 'boton agrega
            End If
            cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 80, 3) 'boton borra
        End If
        oSeguridad = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Permissions come first, so a refused request is redirected before any data is loaded.
    ''' Controls are filled only on the first request; on postbacks their values come from ViewState
    ''' and the posted form, and reloading here would overwrite the user's edits before the click
    ''' handlers run. The combos are filled before refreshCampos because AsignaControles selects
    ''' items by value.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Common_Class.LlenacomboSN(ddlSeEmpaca, "NO")
            Common_Class.LlenacomboSN(ddlEtiqueta, "NO")
            Common_Class.LlenacomboSNDescontinuado(ddlProductoActivo, "SI")
            If Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDProducto") <> "0" Then
                'actualiza Valor de boton ACEPTAR
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                refreshCampos(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saving happens only through this server click, after Page_Load has re-run ValidaPermisos for
    ''' this postback.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Runs Elimina, which works from the query-string keys only.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    ''' <summary>
    ''' Saves the checkbox state for this user and page, using the same user name and page path that
    ''' refreshCampos(True) passes to IniciaIrURL, so the choice is tied to that pair.
    ''' </summary>
    Private Sub chkCriterioAlmacenaje_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCriterioAlmacenaje.CheckedChanged
        Common_Class.EscribeIrURL(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkCriterioAlmacenaje.Checked)
    End Sub
End Class
