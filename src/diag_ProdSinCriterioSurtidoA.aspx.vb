''' <summary>
''' Web Forms page that records a product's picking criteria, for a product named in the query
''' string. Every request first checks permissions. The first load fills the yes/no combos with
''' defaults and fills company and product fields from the session and the query string. Clicking
''' accept runs Actualiza. Actualiza validates the pieces-movement choice through ValidaAgrega,
''' copies every control into a CriterioSurtido_Class, calls Agrega, and redirects back to the
''' diagnostic list when Agrega sets no error.
''' </summary>
Public Class diag_ProdSinCriterioSurtidoA
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Values passed as IDTipoReposicion when counting aisle assignments; only Pieza is used on
    ''' this page.
    ''' </summary>
    Private Enum TipoReposicion
        Conjunto = 1
        Caja = 2
        Pieza = 3
    End Enum

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reads only control values, so it must run after ValidaAgrega if that method's change to
    ''' ddlGeneraMovPiezas is to be saved.
    ''' </summary>
    Private Sub AsignaPropiedades(_CriterioSurtido As CriterioSurtido_Class)
        With _CriterioSurtido
            .AplicaTipoContenedor = Trim(ddlAplicaTipoContenedor.SelectedValue)
            .TipoContenedorObligatorio = Trim(ddlTipoContenedorObligatorio.SelectedValue)
            .AplicaEstadoCalidad = Trim(ddlAplicaEstadoCalidad.SelectedValue)
            .EstadoCalidadObligatorio = Trim(ddlEstadoCalidadObligatorio.SelectedValue)
            .AplicaLote = Trim(ddlAplicaLote.SelectedValue)
            .LoteObligatorio = Trim(ddlLoteObligatorio.SelectedValue)
            ' The first combo entry maps to Nothing instead of its text.
            .IDTipoLote = IIf(ddlTipoLote.SelectedIndex = 0, Nothing, Trim(ddlTipoLote.SelectedValue))
            .AplicaArmado = Trim(ddlAplicaArmado.SelectedValue)
            .ArmadoObligatorio = Trim(ddlArmadoObligatorio.SelectedValue)
            .AplicaCaducidad = Trim(ddlAplicaCaducidad.SelectedValue)
            .CaducidadObligatoria = Trim(ddlCaducidadObligatoria.SelectedValue)
            .DiasCaducidad = General_Module.SSi(txtDiasCaducidad.Text, Nothing, txtDiasCaducidad.Text)
            .GeneraMovPiezas = Trim(ddlGeneraMovPiezas.SelectedValue)
            .VerificaProductoSurtido = Trim(ddlVerificaProductoSurtido.SelectedValue)
            .VerificaProductoCarga = Trim(ddlVerificaProductoCarga.SelectedValue)
            .Pesar = Trim(ddlPesar.SelectedValue)
            .PorcentajeCancelacion = General_Module.SSi(txtPorcentajeCancelacion.Text, Nothing, txtPorcentajeCancelacion.Text)
            .PorcentajeSurtidoAdicional = General_Module.SSi(txtPorcentajeSurtidoAdicional.Text, Nothing, txtPorcentajeSurtidoAdicional.Text)
        End With
    End Sub

    ''' <summary>
    ''' Returns True without any check when pieces movement is NO. It returns False only when the
    ''' count query itself reports an error.
    ''' </summary>
    Private Function ValidaAgrega() As Boolean
        ValidaAgrega = True
        Dim _pasillo As New PasilloSurtido_Class
        ' The comparison is case-sensitive against the combo value.
        If ddlGeneraMovPiezas.SelectedValue = "SI" Then
            With _pasillo
                .IDCompania = CLng(txtIDCompania.Text)
                .IDProducto = Trim(txtIDProducto.Text)
                .IDTipoReposicion = TipoReposicion.Pieza
                With _pasillo
                    ' Counts aisle records for this company and product with reposition type
                    ' Pieza.
                    Dim Existe As Long = .CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.CuentaPorProductoTipoReposicion)
                    If Not .Err Then
                        If Existe > 0 Then
                            ValidaAgrega = True
                        Else
                            ' With no Pieza aisle for the product, the page silently downgrades
                            ' the choice to NO and still lets the save go ahead.
                            ddlGeneraMovPiezas.SelectedValue = "NO"
                            ValidaAgrega = True
                        End If
                    Else
                        Common_Class.DisplayError(Me, .ErrorStr, False)
                        ValidaAgrega = False
                    End If
                End With
            End With
        End If
    End Function

    Private Sub Actualiza()
        Dim _CriterioSurtido As New CriterioSurtido_Class()
        ' Validation runs before AsignaPropiedades so that a value forced to NO reaches the saved
        ' criterion.
        Dim Valido As Boolean = ValidaAgrega()
        AsignaPropiedades(_CriterioSurtido)
        If Valido Then
            With _CriterioSurtido
                ' Company and product come from the page fields, not the combos. Page_Load filled
                ' them from the session and the query string.
                .IDCompania = txtIDCompania.Text
                .IDProducto = Trim(txtIDProducto.Text)
                .Agrega()
            End With
        End If

        ' When validation failed, the error has already been shown, so nothing else is displayed
        ' here.
        If Valido Then
            If Not _CriterioSurtido.Err Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                ' Leaves the page only after a successful Agrega. On error the user stays on the
                ' form with the values entered.
                Response.Redirect("/LORSANIX/Diagnostico/diag_ProdSinCriterioSurtido.aspx")
            Else
                Common_Class.DisplayError(Me, _CriterioSurtido.ErrorStr, False)
            End If
        End If
        _CriterioSurtido = Nothing
    End Sub

    Private Sub LlenaCombos()
        Common_Class.LlenacomboSN(ddlAplicaTipoContenedor, "NO")
        Common_Class.LlenacomboSN(ddlTipoContenedorObligatorio, "NO")

        Common_Class.LlenacomboSN(ddlAplicaEstadoCalidad, "SI")
        Common_Class.LlenacomboSN(ddlEstadoCalidadObligatorio, "SI")

        Common_Class.LlenacomboSN(ddlAplicaLote, "NO")
        Common_Class.LlenacomboSN(ddlLoteObligatorio, "NO")

        ' Lot type options are given as one comma-separated string; the first one is the entry
        ' that AsignaPropiedades treats as no lot type.
        Common_Class.LlenacomboGral(ddlTipoLote, "Ninguno,LoteFabricante,LoteProveedor,LoteInterno")

        Common_Class.LlenacomboSN(ddlAplicaArmado, "NO")
        Common_Class.LlenacomboSN(ddlArmadoObligatorio, "NO")

        Common_Class.LlenacomboSN(ddlAplicaCaducidad, "NO")
        Common_Class.LlenacomboSN(ddlCaducidadObligatoria, "NO")

        Common_Class.LlenacomboSN(ddlGeneraMovPiezas, "NO")
        Common_Class.LlenacomboSN(ddlVerificaProductoSurtido, "NO")
        Common_Class.LlenacomboSN(ddlVerificaProductoCarga, "NO")
        Common_Class.LlenacomboSN(ddlPesar, "NO")

    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        ' On postback the cookie is removed before permissions are checked again.
        If Page.IsPostBack Then _Seguridad.EliminaCookie(Page)
        ' Failing the base permission sends the user to the invalid-access page. The same call
        ' with an extra argument then decides whether the accept button is shown.
        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 85) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 85, 2)
        End If
        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' The defaults and the identity fields are set only on the first request, so a postback
        ' keeps the user's edits.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombos()
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
            txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
            ' The product name shown is looked up from the company and the trimmed product id.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(sender As Object, e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub
End Class
