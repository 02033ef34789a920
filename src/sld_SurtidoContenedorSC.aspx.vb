Option Strict Off
Option Explicit On

Public Class sld_SurtidoContenedorSC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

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
    ''' These values are compared against the IDTipoEmbarque query-string value. With Option Strict
    ''' Off that text is converted to a number for the comparison.
    ''' </summary>
    Private Enum TipoEmbarque
        ConUnidad = 1
        SinUnidad = 2
    End Enum

    ''' <summary>
    ''' Returns True when no dock was entered, or when the dock exists and has a location. In that
    ''' case IDAnden and IDUbicacionDestino are written into the object passed in, so the caller must
    ''' send that same instance.
    ''' </summary>
    Private Function ValidaDatos(ByVal _SurteContenedor As SurteContenedor_Class) As Boolean
        Dim Band As Boolean = False
        Dim Cuenta As Long
        Dim Anden As New Anden_Class
        Dim Ubicacion As New UbicacionAnden_Class
        Dim Tab As DataSet

        ' In Visual Basic a String compared with Nothing is compared with "", so a blank or
        ' all-space dock skips every check below.
        If Trim(txtIDAnden.Text) <> Nothing Then
            'Datos para verificar que exista
            Anden.IDBodega = txtIDBodega.Text
            Anden.IDAnden = txtIDAnden.Text

            'Verifica que exista
            Cuenta = Anden.CuentaPorCondicion(Anden_Class.OpcionCuenta.PorLlave)
            ' A lookup error leaves Band False, so the dispatch is not attempted.
            If Anden.Err Then
                Common_Class.DisplayError(Me, Anden.ErrorStr, False)
            ElseIf Cuenta > 0 Then
                'Datos para obtener IDUbicacion
                Ubicacion.IDBodega = txtIDBodega.Text
                Ubicacion.IDAnden = txtIDAnden.Text
                Tab = Ubicacion.Selecciona(UbicacionAnden_Class.OpcionConsulta.SeleccionaXAnden)
                If Ubicacion.Err Then
                    Common_Class.DisplayError(Me, Ubicacion.ErrorStr, False)
                Else
                    'Asigna valores al objeto _SurteContenedor
                    _SurteContenedor.IDAnden = txtIDAnden.Text
                    If Tab.Tables(0).Rows.Count > 0 Then
                        ' Only the first location row is used when the dock has several.
                        _SurteContenedor.IDUbicacionDestino = Tab.Tables(0).Rows(0)("IDUbicacion")
                        Band = True
                    Else
                        Common_Class.DisplayError(Me, "No existe ubicacion definida para el anden", False)
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, "No existe el anden", False)
            End If

        Else
            Band = True
        End If

        ' Tab is still Nothing when no dock was entered or the dock was not found, hence the
        ' guard.
        If Not Tab Is Nothing Then Tab.Dispose() : Tab = Nothing

        Return Band

    End Function

    Private Sub InicializaForma()
        Dim Conjunto As New Conjunto_Class

        ' These values are read only on the first load; postbacks keep them through the text
        ' boxes' view state.
        txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjunto")
        txtIDTipoEmbarque.Text = Page.Request.QueryString.Get("IDTipoEmbarque")

        'Datos para obtener el contenedor
        Conjunto.IDConjunto = txtIDConjunto.Text.Trim
        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Conjunto.Err Then
            Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)

        Else
            'Asigna valores
            txtIDContenedor.Text = Conjunto.IDContenedor
            txtIDBodega.Text = Conjunto.IDBodega
            txtNombreBodega.Text = Conjunto.NombreBodega
            txtIDCompania.Text = Conjunto.IDCompania
            txtNombreCompania.Text = Conjunto.NombreCompania
            txtIDProducto.Text = Conjunto.IDProducto
            txtNombreProducto.Text = Conjunto.NombreProducto
            txtCantidad.Text = Conjunto.Cantidad

            'Dependiendo del tipo de Embarque
            If txtIDTipoEmbarque.Text = TipoEmbarque.ConUnidad Then 'Con Unidad
                ' Any type other than ConUnidad hides plates and dock and locks the quantity.
                lblPlacas.Visible = True
                txtPlacas.Visible = True

                lblAnden.Visible = True
                Common_Class.CambioTamano(txtIDAnden, 22, 50)
                txtNombreAnden.Visible = True
                cmdAnden.Visible = True

                'Habilita cantidad a cargar
                Common_Class.Editable(txtCantidad)

            Else
                lblPlacas.Visible = False
                txtPlacas.Visible = False

                lblAnden.Visible = False
                ' The dock box is resized rather than hidden with Visible.
                Common_Class.CambioTamano(txtIDAnden, 1, 1)
                txtNombreAnden.Visible = False
                cmdAnden.Visible = False

                'Bloquea cantidad a cargar
                Common_Class.NoEditable(txtCantidad)
            End If
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then Seguridad.EliminaCookie(Me.Page)
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 50, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Seguridad = Nothing
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()

        ' Loading only on the first request keeps user edits, such as the quantity, from being
        ' overwritten on postback.
        If Not Page.IsPostBack Then
            InicializaForma()

            'Validaciones IU
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim SurteContenedor As New SurteContenedor_Class

        If ValidaDatos(SurteContenedor) Then
            'Datos para efectuar el surtido
            SurteContenedor.IDBodega = txtIDBodega.Text
            SurteContenedor.IDCompania = txtIDCompania.Text
            SurteContenedor.IDProducto = txtIDProducto.Text
            SurteContenedor.IDTipoSalida = txtIDTipoSalida.Text
            SurteContenedor.IDDestino = txtIDDestino.Text
            SurteContenedor.IDConjunto = txtIDConjunto.Text
            SurteContenedor.IDContenedor = txtIDContenedor.Text
            SurteContenedor.CantidadSurtir = txtCantidad.Text
            ' Placas is left unset when the box is empty.
            If txtPlacas.Text <> Nothing Then SurteContenedor.Placas = txtPlacas.Text
            SurteContenedor.DocumentoReferencia = txtDoctoReferencia.Text
            SurteContenedor.IDUsuario = User.Identity.Name
            SurteContenedor.IDRol = Session("Rol")
            SurteContenedor.IDTipoEmbarque = txtIDTipoEmbarque.Text

            'Efectua el surtido
            SurteContenedor.SurteContenedor()
            If SurteContenedor.Err Then
                Common_Class.DisplayError(Me, SurteContenedor.ErrorStr, False)
            Else
                Common_Class.DisplayMsg(Me, "Surtido contenedor", "Surtido contenedor completado con exito", False)
                ' Response.Redirect ends the response by default, so the code after it does not
                ' run on success.
                Response.Redirect("/LORSANIX/Salidas/sld_SurtidoContenedor.aspx")
            End If
        End If

        SurteContenedor = Nothing
    End Sub
End Class
