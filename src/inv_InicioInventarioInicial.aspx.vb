''' <summary>
''' Lets a user enter a bodega ID, see its name and how many locations it has in selected uses, and
''' start the initial inventory for it. Page_Load runs ValidaPermisos on every request, and that
''' check also sets whether cmdAceptar is visible. cmdAplicaFiltro fills in the bodega name and
''' location count. cmdAceptar rechecks that visibility before calling Inicializacion, which starts
''' the inventory. Errors from the business classes appear through Common_Class.DisplayError.
''' </summary>
Public Class inv_InicioInventarioInicial
    Inherits System.Web.UI.Page
    Private Enum UsoUbicacion
        AlmacenGeneral = 1
        SurtidoFijo = 2
        Anden = 3
        Presurtido = 4
    End Enum

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        '
        ' CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        '
        InitializeComponent()
    End Sub
    Private Sub Ubicaciones()
        Dim wobjClass As Ubicacion_Class
        Dim llngRetorno As Long

        wobjClass = New Ubicacion_Class

        wobjClass.IDBodega = CLng(txtIDBodega.Text)
        ' The & operator turns each enum value into text, so the list becomes "1,2,4". Anden (3)
        ' is left out of the count.
        wobjClass.ListaUsoUbicacion = UsoUbicacion.AlmacenGeneral & "," & UsoUbicacion.SurtidoFijo & "," & UsoUbicacion.Presurtido

        llngRetorno = wobjClass.CuentaPorCondicion(Ubicacion_Class.OpcionCuenta.CuentaPorUsoUbicacion)

        ' The count is shown only when the class reports no error. Otherwise the text box keeps
        ' its old value.
        If wobjClass.Err Then
            Common_Class.DisplayError(Me, wobjClass.ErrorStr)
        Else
            txtTotalUbicaciones.Text = CStr(llngRetorno)
        End If

        wobjClass = Nothing
    End Sub
    Private Sub IniciaInventarioInicial()
        Dim wobjClass As Inventario_Class

        wobjClass = New Inventario_Class

        Dim llngIDBodega As Long
        ' TryParse rejects empty or non-numeric input before any inventory work starts.
        If Not Long.TryParse(txtIDBodega.Text, llngIDBodega) Then
            Common_Class.DisplayError(Me, "Capture un número de bodega válido")
            wobjClass = Nothing
            Exit Sub
        End If
        wobjClass.IniciaInventarioInicial(llngIDBodega)

        If Not wobjClass.Err Then
            Common_Class.DisplayMsg(Me, "Inicio de inventario inicial", "Inicialización de inventario inicial completado con exito")
        Else
            Common_Class.DisplayError(Me, wobjClass.ErrorStr)
        End If

        wobjClass = Nothing
    End Sub
    Private Sub Inicializacion()
        Call IniciaInventarioInicial()
    End Sub
    Private Sub ValidaPermisos()
        Dim wobjSecurity As Seguridad_Class

        wobjSecurity = New Seguridad_Class

        If Me.Page.IsPostBack Then
            wobjSecurity.EliminaCookie(Me.Page)
        End If

        ' Validating against the three page values decides access to the whole page. Adding
        ' CancelaIzaje on the next line decides whether cmdAceptar is shown.
        If Not wobjSecurity.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.ePaginas.imp_Izaje, Seguridad_Class.ePaginas.imp_DetalleIzaje, Seguridad_Class.ePaginas.ProdDeTransito) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAceptar.Visible = wobjSecurity.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.ePaginas.imp_Izaje, Seguridad_Class.ePaginas.imp_DetalleIzaje, Seguridad_Class.ePaginas.ProdDeTransito, Seguridad_Class.ePaginas.CancelaIzaje)

        End If

        wobjSecurity = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()

        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            Me.txtIDCompania.Text = CStr(Session("Cia"))
            Me.txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(sender As Object, e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        Call Ubicaciones()
    End Sub

    Private Sub cmdAceptar_ServerClick(sender As Object, e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Page_Load runs before this handler, so Visible already reflects the permission check
        ' made on this same request.
        If Not cmdAceptar.Visible Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        Call Inicializacion()
    End Sub
End Class
