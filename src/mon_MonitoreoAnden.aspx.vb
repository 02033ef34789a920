''' <summary>
''' Shows, for the warehouse given by the IDBodega query-string value, how many docks there are for
''' each use (Salida, Entrada, EntradaSalida), how many of each are Libre or Ocupado, and those
''' figures as percentages of each use's total. Page_Load runs the permission check on every
''' request. On the first request it calls Inicializa, which fills the warehouse name and calls
''' refreshGrid; the filter button reruns refreshGrid on postback. refreshGrid reuses one
''' Anden_Class object and changes IDUsoAnden and IDEstadoAnden between calls, so the order of those
''' assignments matters. Porcentaje then reads back the count boxes that refreshGrid has just
''' written.
''' </summary>
Public Class mon_MonitoreoAnden
    Inherits System.Web.UI.Page

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDescarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeDescarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCargaDescarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCargaDescarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCargaLibre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCargaLibre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCargaOcupado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCargaOcupado As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdCarga As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCargaLibre As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDescarga As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCargaDescarga As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDescargaLibre As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCargaDescargaLibre As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCargaOcupado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDescargaOcupado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCargaDescargaOcupado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtDescargaLibre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeDescargaLibre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCargaDescargaLibre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCargaDescargaLibre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDescargaOcupado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeDescargaOcupado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCargaDescargaOcupado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCargaDescargaOcupado As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Values assigned to IDUsoAnden: Salida results go into the Carga boxes, Entrada into the
    ''' Descarga boxes and EntradaSalida into the CargaDescarga boxes.
    ''' </summary>
    Enum UsoAnden
        Entrada = 1
        Salida = 2
        EntradaSalida = 3
    End Enum

    ''' <summary>
    ''' Values assigned to IDEstadoAnden before each per-state count in refreshGrid.
    ''' </summary>
    Enum EstadoAnden
        Libre = 1
        Ocupado = 2
    End Enum

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles MyBase.Init
        '
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Works out the same three percentages for each of the three dock groups, using the count
    ''' boxes as input. It must run only after refreshGrid has filled all nine count boxes, because
    ''' CDbl throws on blank or non-numeric text. The total is always shown as 100%. The free and
    ''' occupied figures are each a share of that total, so they add up to 100 only when the two
    ''' counts cover every dock in the group.
    ''' </summary>
    Private Sub Porcentaje()
        Dim nTemp As Double
        Dim nPorcentaje As Double
        Dim nPorcentajeLibre As Double
        Dim nPorcentajeOcupado As Double

        ' A group with zero docks is skipped to avoid dividing by zero, and its percentage boxes
        ' are cleared. Example: 10 docks with 3 free gives 30% free and, with 7
        ' occupied, 70% occupied.
        nTemp = CDbl(txtCarga.Text)
        If nTemp > 0 Then
            nPorcentaje = CDbl(100)
            nPorcentajeLibre = CDbl(txtCargaLibre.Text) / CDbl(txtCarga.Text) * nPorcentaje
            nPorcentajeOcupado = CDbl(txtCargaOcupado.Text) / CDbl(txtCarga.Text) * nPorcentaje
            ' Each value is rounded to nDECIMALES places and has a "%" sign appended.
            txtPorcentajeCarga.Text = CStr(Math.Round(nPorcentaje, nDECIMALES)) & "%"
            txtPorcentajeCargaLibre.Text = CStr(Math.Round(nPorcentajeLibre, nDECIMALES)) & "%"
            txtPorcentajeCargaOcupado.Text = CStr(Math.Round(nPorcentajeOcupado, nDECIMALES)) & "%"
        Else
            txtPorcentajeCarga.Text = ""
            txtPorcentajeCargaLibre.Text = ""
            txtPorcentajeCargaOcupado.Text = ""
        End If

        ' Same calculation for the Entrada group, which the page labels Descarga.
        nTemp = CDbl(txtDescarga.Text)
        If nTemp > 0 Then
            nPorcentaje = CDbl(100)
            nPorcentajeLibre = CDbl(txtDescargaLibre.Text) / CDbl(txtDescarga.Text) * nPorcentaje
            nPorcentajeOcupado = CDbl(txtDescargaOcupado.Text) / CDbl(txtDescarga.Text) * nPorcentaje
            txtPorcentajeDescarga.Text = CStr(Math.Round(nPorcentaje, nDECIMALES)) & "%"
            txtPorcentajeDescargaLibre.Text = CStr(Math.Round(nPorcentajeLibre, nDECIMALES)) & "%"
            txtPorcentajeDescargaOcupado.Text = CStr(Math.Round(nPorcentajeOcupado, nDECIMALES)) & "%"
        Else
            txtPorcentajeDescarga.Text = ""
            txtPorcentajeDescargaLibre.Text = ""
            txtPorcentajeDescargaOcupado.Text = ""
        End If

        ' Same calculation for the EntradaSalida group, which the page labels CargaDescarga.
        nTemp = CDbl(txtCargaDescarga.Text)
        If nTemp > 0 Then
            nPorcentaje = CDbl(100)
            nPorcentajeLibre = CDbl(txtCargaDescargaLibre.Text) / CDbl(txtCargaDescarga.Text) * nPorcentaje
            nPorcentajeOcupado = CDbl(txtCargaDescargaOcupado.Text) / CDbl(txtCargaDescarga.Text) * nPorcentaje
            txtPorcentajeCargaDescarga.Text = CStr(Math.Round(nPorcentaje, nDECIMALES)) & "%"
            txtPorcentajeCargaDescargaLibre.Text = CStr(Math.Round(nPorcentajeLibre, nDECIMALES)) & "%"
            txtPorcentajeCargaDescargaOcupado.Text = CStr(Math.Round(nPorcentajeOcupado, nDECIMALES)) & "%"
        Else
            txtPorcentajeCargaDescarga.Text = ""
            txtPorcentajeCargaDescargaLibre.Text = ""
            txtPorcentajeCargaDescargaOcupado.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Fills nine count boxes: for each use, a total taken with the UsoAnden option and then the
    ''' Libre and Ocupado counts taken with the UsoAndenEstadoAnden option. A non-numeric ID exits
    ''' silently and leaves the previous values in place. On the first error it shows ErrorStr and
    ''' stops. The remaining boxes keep their old text and Porcentaje does not run.
    ''' </summary>
    Private Sub refreshGrid()

        If Not IsNumeric(txtIDBodega.Text) Then Exit Sub
        Dim oAnden As New Anden_Class
        oAnden.IDBodega = CLng(txtIDBodega.Text)

        ' IDUsoAnden has to be set before each group's three counts. IDEstadoAnden has to be set
        ' before each per-state count.
        oAnden.IDUsoAnden = UsoAnden.Salida

        txtCarga.Text = CStr(oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.UsoAnden))
        If oAnden.Err Then
            Call Common_Class.DisplayError(Me, oAnden.ErrorStr, False)
            Exit Sub
        End If

        oAnden.IDEstadoAnden = EstadoAnden.Libre
        txtCargaLibre.Text = CStr(oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.UsoAndenEstadoAnden))
        If oAnden.Err Then
            Call Common_Class.DisplayError(Me, oAnden.ErrorStr, False)
            Exit Sub
        End If

        oAnden.IDEstadoAnden = EstadoAnden.Ocupado
        txtCargaOcupado.Text = CStr(oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.UsoAndenEstadoAnden))
        If oAnden.Err Then
            Call Common_Class.DisplayError(Me, oAnden.ErrorStr, False)
            Exit Sub
        End If

        ' Moves to the Entrada group; its results fill the Descarga boxes.
        oAnden.IDUsoAnden = UsoAnden.Entrada
        txtDescarga.Text = CStr(oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.UsoAnden))
        If oAnden.Err Then
            Call Common_Class.DisplayError(Me, oAnden.ErrorStr, False)
            Exit Sub
        End If

        oAnden.IDEstadoAnden = EstadoAnden.Libre
        txtDescargaLibre.Text = CStr(oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.UsoAndenEstadoAnden))
        If oAnden.Err Then
            Call Common_Class.DisplayError(Me, oAnden.ErrorStr, False)
            Exit Sub
        End If

        oAnden.IDEstadoAnden = EstadoAnden.Ocupado
        txtDescargaOcupado.Text = CStr(oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.UsoAndenEstadoAnden))

        If oAnden.Err Then
            Call Common_Class.DisplayError(Me, oAnden.ErrorStr, False)
            Exit Sub
        End If

        ' Moves to the EntradaSalida group; its results fill the CargaDescarga boxes.
        oAnden.IDUsoAnden = UsoAnden.EntradaSalida
        txtCargaDescarga.Text = CStr(oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.UsoAnden))
        If oAnden.Err Then
            Call Common_Class.DisplayError(Me, oAnden.ErrorStr, False)
            Exit Sub
        End If

        oAnden.IDEstadoAnden = EstadoAnden.Libre
        txtCargaDescargaLibre.Text = CStr(oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.UsoAndenEstadoAnden))
        If oAnden.Err Then
            Call Common_Class.DisplayError(Me, oAnden.ErrorStr, False)
            Exit Sub
        End If

        oAnden.IDEstadoAnden = EstadoAnden.Ocupado
        txtCargaDescargaOcupado.Text = CStr(oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.UsoAndenEstadoAnden))
        If oAnden.Err Then
            Call Common_Class.DisplayError(Me, oAnden.ErrorStr, False)
            Exit Sub
        End If

        ' Reached only when all nine counts succeeded, so every input box that Porcentaje reads
        ' holds a count.
        Call Porcentaje()
        oAnden = Nothing
    End Sub

    Private Sub Inicializa()
        ' The IDBodega query-string value is copied into the text box so that later postbacks and
        ' refreshGrid read the ID from there.
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        ' In VB, comparing a string with Nothing treats an empty string as equal to Nothing. A
        ' missing or empty IDBodega therefore skips both the name lookup and the data load.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            Call refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, before any data is loaded. Valida receives the user name, the Rol
    ''' session value and three fixed numbers. When it returns False, Response.Redirect sends the
    ''' user to the invalid-access page and ends the response.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim Seguridad As New Seguridad_Class

        'Cada vez que se llama a esta pagina se busca si el usuario tiene acceso
        If Page.IsPostBack Then Seguridad.EliminaCookie(Page)

        If (Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 41)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' The permission check comes first, so nothing is shown to a rejected user. The user name and
    ''' the initial data are set only on the first request; on postbacks the controls keep their
    ''' values through view state.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Call ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' Reruns refreshGrid with whatever ID is currently in txtIDBodega. txtNombreBodega is set only
    ''' in Inicializa, so it keeps the name from the first load.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(sender As Object, e As EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call refreshGrid()
    End Sub

End Class
