' Builds a status dashboard of shipment counts for one warehouse and company, with each count
' shown as a share of the total. On the first request Page_Load checks access, then Inicializa
' takes the warehouse and company IDs from the query string or from defaults and calls
' refreshGrid. refreshGrid reuses one DetalleEmbarque_Class object: before each CuentaPorCondicion
' call it sets the status filter properties, writes the returned count into a text box, and stops
' at the first error. Only when every count succeeds does Porcentaje turn the counts into
' percentages. The filter button reruns refreshGrid with the IDs already held in the text boxes.
Imports System.Data.SqlClient
Imports System.Web.UI

Public Class mon_MonitoreoEmbarque
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The count boxes from here on also serve as storage: Porcentaje reads their Text back with
    ''' CDbl, so each must hold a number written by refreshGrid before the percentages are computed.
    ''' </summary>
    Protected WithEvents txtGeneral As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCreados As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProgramados As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSurtiendo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEmpacando As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdGeneral As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtPorcentajeGeneral As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCreado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeProgramado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeSurtiendo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeEmpacando As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeLiberado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCerrado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCerrado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeEnTransito As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEnTransito As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeEntregaConfirmado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEntregaConfirmada As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCanceladoPorDevolucion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCanceladoPorDevolucion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLiberados As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProgramado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCreado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLiberado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSurtiendo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEmpacando As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTransito As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEntregaConfirmada As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCanceladoPorDevolucion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtSurtiendoPorCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeSurtiendoPorCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSurtiendoEnProcesoCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeSurtiendoEnProcesoCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSurtidoPorCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeSurtidoPorCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSurtidoEnProcesoCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeSurtidoEnProcesoCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSurtidoCargadoListoCierre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeSurtidoCargadoListoCierre As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdSurtiendoPorCarga As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSurtiendoEnProcesoCarga As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSurtidoPorCarga As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPorcentajeSurtidoEnProcesoCarga As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSurtidoCargadoListoCierre As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Holds the warehouse ID across postbacks; refreshGrid does nothing unless this text is
    ''' numeric.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' These values are assigned to DetalleEmbarque.IDEstadoEmbarque, so each number is the status
    ''' ID that a count filters on.
    ''' </summary>
    Private Enum EstadoEmbarque
        Creado = 1
        Programado = 2
        Liberado = 3
        Surtiendo = 4
        Empacando = 5
        ''' <summary>
        ''' Stage 6 is the parent status for the three "Surtido" load counts; the two "Surtiendo"
        ''' load counts use stage 4 instead.
        ''' </summary>
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
        EnTransito = 8
        EntregaConfirmada = 9
        CanceladoPorDevolucion = 10
    End Enum

    ''' <summary>
    ''' Of these values, refreshGrid uses only SurtidoIncompleto and Surtido, as the second filter
    ''' in the load-stage counts.
    ''' </summary>
    Private Enum EstadoSurtido
        PorSurtir = 1
        SurtidoParcial = 2
        SurtidoCompleto = 3
        SurtidoIncompleto = 4
        Surtiendo = 5
        Surtido = 6
    End Enum

    ''' <summary>
    ''' Third filter in the load-stage counts; all three values are used, and Cargado appears only
    ''' in the ready-for-closing count.
    ''' </summary>
    Private Enum EstadoCarga
        PorCargar = 1
        EnProceso = 2
        Cargado = 3
    End Enum

    ''' <summary>
    ''' Converts each count box into a percentage of txtGeneral and writes it to the matching
    ''' percent box, rounded to two decimals with a "%" suffix. For example, a total of 40 and 3
    ''' created shipments gives 3 / 40 * 100 = 7.5, shown as "7.5%".
    ''' </summary>
    Private Sub Porcentaje()
        ' The total must be above zero before it is used as a divisor. With Doubles, 0 / 0 gives
        ' NaN instead of raising an error, so without this guard the boxes would show "NaN%". CDbl
        ' still raises an error if any box holds text that is not a number.
        If CDbl(txtGeneral.Text) > 0 Then
            ' 100 is both the scale factor for every ratio and the total's own percentage, so
            ' txtPorcentajeGeneral always shows "100%" when the total is positive.
            Dim intGeneral As Double = 100.0
            Dim intCreados As Double = ((CDbl(txtCreados.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intProgramados As Double = ((CDbl(txtProgramados.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intLiberados As Double = ((CDbl(txtLiberados.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intSurtiendo As Double = ((CDbl(txtSurtiendo.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intEmpacando As Double = ((CDbl(txtEmpacando.Text) / CDbl(txtGeneral.Text)) * intGeneral)

            ' The load-stage percentages are also taken against the overall total, not against the
            ' Surtiendo or stage-6 count they break down.
            Dim intSurtiendoPorCarga As Double = ((CDbl(txtSurtiendoPorCarga.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intSurtiendoEnProcesoCarga As Double = ((CDbl(txtSurtiendoEnProcesoCarga.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intSurtidoPorCarga As Double = ((CDbl(txtSurtidoPorCarga.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intSurtidoEnProcesoCarga As Double = ((CDbl(txtSurtidoEnProcesoCarga.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intSurtidoCargadoListoCierre As Double = ((CDbl(txtSurtidoCargadoListoCierre.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intCerrado As Double = ((CDbl(txtCerrado.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intEnTransito As Double = ((CDbl(txtEnTransito.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intEntregaConfirmada As Double = ((CDbl(txtEntregaConfirmada.Text) / CDbl(txtGeneral.Text)) * intGeneral)
            Dim intCanceladoPorDevolucion As Double = ((CDbl(txtCanceladoPorDevolucion.Text) / CDbl(txtGeneral.Text)) * intGeneral)

            ' Math.Round with a digit count rounds midpoints to even by default, and the
            ' concatenation formats the number in the current culture, so the decimal separator
            ' follows the server's culture settings.
            txtPorcentajeGeneral.Text = Math.Round(intGeneral, 2) & "%"
            txtPorcentajeCreado.Text = Math.Round(intCreados, 2) & "%"
            txtPorcentajeProgramado.Text = Math.Round(intProgramados, 2) & "%"
            txtPorcentajeLiberado.Text = Math.Round(intLiberados, 2) & "%"
            txtPorcentajeSurtiendo.Text = Math.Round(intSurtiendo, 2) & "%"
            txtPorcentajeEmpacando.Text = Math.Round(intEmpacando, 2) & "%"
            txtPorcentajeSurtiendoPorCarga.Text = Math.Round(intSurtiendoPorCarga, 2) & "%"
            txtPorcentajeSurtiendoEnProcesoCarga.Text = Math.Round(intSurtiendoEnProcesoCarga, 2) & "%"
            txtPorcentajeSurtidoPorCarga.Text = Math.Round(intSurtidoPorCarga, 2) & "%"
            txtPorcentajeSurtidoEnProcesoCarga.Text = Math.Round(intSurtidoEnProcesoCarga, 2) & "%"
            txtPorcentajeSurtidoCargadoListoCierre.Text = Math.Round(intSurtidoCargadoListoCierre, 2) & "%"
            txtPorcentajeCerrado.Text = Math.Round(intCerrado, 2) & "%"
            txtPorcentajeEnTransito.Text = Math.Round(intEnTransito, 2) & "%"
            txtPorcentajeEntregaConfirmado.Text = Math.Round(intEntregaConfirmada, 2) & "%"
            txtPorcentajeCanceladoPorDevolucion.Text = Math.Round(intCanceladoPorDevolucion, 2) & "%"
        Else
            ' With a zero or negative total, all fifteen percent boxes are blanked and the count
            ' boxes are left as they are. A new percent box must be added both here and to the
            ' branch above.
            For Each txtCaja As System.Web.UI.WebControls.TextBox In New System.Web.UI.WebControls.TextBox() {txtPorcentajeGeneral, txtPorcentajeCreado, txtPorcentajeProgramado, txtPorcentajeLiberado, txtPorcentajeSurtiendo, txtPorcentajeEmpacando, txtPorcentajeSurtiendoPorCarga, txtPorcentajeSurtiendoEnProcesoCarga, txtPorcentajeSurtidoPorCarga, txtPorcentajeSurtidoEnProcesoCarga, txtPorcentajeSurtidoCargadoListoCierre, txtPorcentajeCerrado, txtPorcentajeEnTransito, txtPorcentajeEntregaConfirmado, txtPorcentajeCanceladoPorDevolucion}
                txtCaja.Text = ""
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills every count box by querying the shared DetalleEmbarque_Class instance once per status
    ''' combination, then calls Porcentaje. It runs in a fixed order, and the first failure ends the
    ''' refresh.
    ''' </summary>
    Private Sub refreshGrid()
        ' When the warehouse ID is not numeric the method leaves silently, and all counts and
        ' percentages keep their previous values.
        If Not IsNumeric(txtIDBodega.Text) Then Exit Sub
        ' One instance serves all fifteen queries. Filter properties set for one query stay on the
        ' object, so each block sets every property that its count option reads.
        Dim DetalleEmbarque As New DetalleEmbarque_Class

        'Asignamos los valores
        DetalleEmbarque.IDBodega = CLng(txtIDBodega.Text)
        ' Only the warehouse ID is checked for being numeric above, so the company ID must already
        ' be numeric here or CLng raises an error.
        DetalleEmbarque.IDCompania = CLng(txtIDCompania.Text)

        'Hacemos las consultas

        'Consultamos todos General
        txtGeneral.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaTodos)
        ' Each query repeats this check. On error the message is shown and control jumps to Salir,
        ' which skips the remaining counts and Porcentaje. Boxes filled before the failure show
        ' new counts, and later boxes keep the values from the previous refresh.
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Creados
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Creado
        ' CuentaEstadoEmbarque filters by IDEstadoEmbarque only, so each single-status block
        ' changes just that property.
        txtCreados.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarque)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Programados 
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Programado
        txtProgramados.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarque)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Liberados 
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Liberado
        txtLiberados.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarque)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Surtiendo 
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Surtiendo
        txtSurtiendo.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarque)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Empacando
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Empacando
        txtEmpacando.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarque)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'SURTIENDO POR CARGA
        'Consultamos Surtiendo por Carga
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Surtiendo
        ' The surtido and carga filters set here stay on the object after the load-stage blocks.
        ' The single-status counts further down change only IDEstadoEmbarque.
        DetalleEmbarque.IDEstadoSurtido = EstadoSurtido.SurtidoIncompleto
        DetalleEmbarque.IDEstadoCarga = EstadoCarga.PorCargar
        txtSurtiendoPorCarga.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarqueEstadoSurtidoEstadoCargaSICC)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Surtiendo en Proceso Carga
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Surtiendo
        ' Same status and surtido filter as the block above; only the load state changes, from
        ' PorCargar to EnProceso.
        DetalleEmbarque.IDEstadoSurtido = EstadoSurtido.SurtidoIncompleto
        DetalleEmbarque.IDEstadoCarga = EstadoCarga.EnProceso
        txtSurtiendoEnProcesoCarga.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarqueEstadoSurtidoEstadoCargaSICC)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Surtido por Carga
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre
        ' The three "Surtido" counts pair stage 6 with EstadoSurtido.Surtido and differ only in
        ' their load state.
        DetalleEmbarque.IDEstadoSurtido = EstadoSurtido.Surtido
        DetalleEmbarque.IDEstadoCarga = EstadoCarga.PorCargar
        txtSurtidoPorCarga.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarqueEstadoSurtidoEstadoCargaSICC)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Surtido en Proceso Carga
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre
        DetalleEmbarque.IDEstadoSurtido = EstadoSurtido.Surtido
        DetalleEmbarque.IDEstadoCarga = EstadoCarga.EnProceso
        txtSurtidoEnProcesoCarga.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarqueEstadoSurtidoEstadoCargaSICC)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Surtido Cargado Listo para Cierre
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre
        DetalleEmbarque.IDEstadoSurtido = EstadoSurtido.Surtido
        DetalleEmbarque.IDEstadoCarga = EstadoCarga.Cargado
        ' This count sets the same three properties as its neighbours but uses its own option,
        ' CuentaSurtidoCargadoListoCierre, instead of the combined one.
        txtSurtidoCargadoListoCierre.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaSurtidoCargadoListoCierre)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Cerrado
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Cerrado
        ' The surtido and carga values from the Cargado block above are still set on the object
        ' here, while IDEstadoEmbarque switches back to a plain status count.
        txtCerrado.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarque)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos En Transito
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.EnTransito
        txtEnTransito.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarque)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Entrega Confirmada
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.EntregaConfirmada
        txtEntregaConfirmada.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarque)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        'Consultamos Cancelado por Devolución
        DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.CanceladoPorDevolucion
        txtCanceladoPorDevolucion.Text = DetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaEstadoEmbarque)
        If DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
            GoTo Salir
        End If

        ' Reached only when all fifteen counts succeeded. After an error the percent boxes keep
        ' the figures from the last successful refresh.
        Porcentaje()

' Shared exit for both the normal path and every error jump, so the object reference is released
' either way.
Salir:
        DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Runs once per first request. It resolves the warehouse and company IDs and their display
    ''' names, then loads the counts.
    ''' </summary>
    Private Sub Inicializa()
        ' QueryString.Get returns Nothing when the parameter is absent, which leaves the box
        ' empty.
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        ' VB treats Nothing as an empty string in this comparison, so both a missing and an empty
        ' parameter skip the name lookup. A non-numeric value makes CLng raise an error.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        End If
        txtIDCompania.Text = Page.Request.QueryString.Get("IDCompania")
        ' The default warehouse 1 is assigned after the lookup above, so a name is looked up only
        ' for an ID that came from the query string. The integer is converted implicitly to the
        ' text "1".
        If txtIDBodega.Text = Nothing Then txtIDBodega.Text = 1
        If txtIDCompania.Text <> Nothing Then
            txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        Else
            ' Without a company in the query string, both the ID and the display name come from
            ' the session values "Cia" and "CiaDesc".
            txtIDCompania.Text = CType(Session("Cia"), String)
            txtNombreCompania.Text = CType(Session("CiaDesc"), String)
        End If
        ' The counts load right after the IDs are resolved, so the first page shown already holds
        ' data.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Checks access on every request and redirects when the check fails.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seg As Seguridad_Class
        seg = New Seguridad_Class

        'Validamos que tenga derechos de acceso a esta funcionalidad
        If Page.IsPostBack = True Then
            ' Runs on every postback, before the access check below.
            seg.EliminaCookie(Page)
        End If

        'Validamos acceso al programa
        If seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 48) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        seg = Nothing
    End Sub

    ''' <summary>
    ''' Access is checked on every request, but initialization runs only on the first. Postbacks
    ''' depend on the text boxes' view state to keep the IDs and counts.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        ' On postback the query string is not read again, so the IDs already in the text boxes
        ' stay in effect.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes all counts with whatever IDs the text boxes currently hold, without going back to
    ''' the query string or the session.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub
End Class
