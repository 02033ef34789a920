' A Web Forms page that counts transport appointments for one warehouse and company, split into
' five appointment states, and shows each count with its share of the total. Every request first
' passes an access check. The first load fills the type list, restores the user's last warehouse,
' company and type, and then either runs the filter or takes the company from the session. Running
' the filter fills the count text boxes from either the current or the historical appointment
' class. Porcentaje then reads those same text boxes back as numbers, so the boxes are the state
' shared between counting and percentage steps.
Option Explicit On
Imports System.Web.UI

Public Class mon_MonitoreoCitaTransporte
    Inherits System.Web.UI.Page

    '******* Cita transporte *******

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the total count for the filter and serves as the divisor for every percentage box; the
    ''' state boxes below pair each count with its percentage box.
    ''' </summary>
    Protected WithEvents txtGeneral As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeGeneral As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGeneral As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtProgramadas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeProgramadas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCumplidasATiempo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCumplidasATiempo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCumplidasTarde As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCumplidasTarde As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIncumplidas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeIncumplidas As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProgramada As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCumplidaATiempo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCumplidaTarde As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdIncumplida As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlTipo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtCanceladas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeCanceladas As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdCancelada As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente método
    'Se debe modificar mediante el Diseñador de Web Forms.
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Propiedades"
    ''' <summary>
    ''' These numeric values are what both counting methods assign to IDEstadoCita, one state at a
    ''' time, in this order.
    ''' </summary>
    Private Enum EstadoCita
        Programada = 1
        CumplidaATiempo = 2
        CumplidaTarde = 3
        Incumplida = 4
        Cancelada = 5
    End Enum
#End Region
    ''' <summary>
    ''' Keys are the page's absolute path plus a suffix and are stored per user name from
    ''' lblUsuario; ObtieneValores reads back the same three keys, so the suffixes must stay
    ''' identical in both methods.
    ''' </summary>
    Private Sub EscribeValores()
        Dim insVal As New LORSANIX.VariablesPC_Class
        'Escribe los valores de las variables de página
        insVal.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega", txtIDBodega.Text)
        insVal.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDCompania", txtIDCompania.Text)
        ' Stores the list position, not its text; ObtieneValores restores it with CInt, so index 0
        ' means "Vigente" and 1 "Histórico" only while Inicializa adds the items in that order.
        insVal.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".Tipo", ddlTipo.SelectedIndex)
        If insVal.Err Then Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
    End Sub
    Private Sub Porcentaje()
        Dim PorcentajeTotal As Double
        Dim dblPorcentajeProgramadas, dblPorcentajeCumplidasATiempo, dblPorcentajeCumplidasTarde, dblPorcentajeIncumplidas, dblPorcentajeCanceladas As Double
        ' Percentages are computed only when the total is above zero. Otherwise the percentage
        ' boxes are set to "0%" and no division by zero happens. CDbl throws if any
        ' count box is empty or not numeric.
        If CDbl(txtGeneral.Text) > 0 Then
            PorcentajeTotal = 100
            ' Each share is count divided by total times 100, e.g. 10 of 40 gives 25 and 3 of 7
            ' gives 42.857..., shown as 42.86%; after rounding, the shares need not add up to
            ' exactly 100.
            dblPorcentajeProgramadas = (CDbl(txtProgramadas.Text) / CDbl(txtGeneral.Text)) * PorcentajeTotal
            dblPorcentajeCumplidasATiempo = (CDbl(txtCumplidasATiempo.Text) / CDbl(txtGeneral.Text)) * PorcentajeTotal
            dblPorcentajeCumplidasTarde = (CDbl(txtCumplidasTarde.Text) / CDbl(txtGeneral.Text)) * PorcentajeTotal
            dblPorcentajeIncumplidas = (CDbl(txtIncumplidas.Text) / CDbl(txtGeneral.Text)) * PorcentajeTotal
            dblPorcentajeCanceladas = (CDbl(txtCanceladas.Text) / CDbl(txtGeneral.Text)) * PorcentajeTotal

            ' The total row is always 100%; CStr formats with the current culture, so the decimal
            ' separator in these boxes follows the server's culture settings.
            txtPorcentajeGeneral.Text = CStr(Math.Round(PorcentajeTotal, 2)) & "%"
            txtPorcentajeProgramadas.Text = CStr(Math.Round(dblPorcentajeProgramadas, 2)) & "%"
            txtPorcentajeCumplidasATiempo.Text = CStr(Math.Round(dblPorcentajeCumplidasATiempo, 2)) & "%"
            txtPorcentajeCumplidasTarde.Text = CStr(Math.Round(dblPorcentajeCumplidasTarde, 2)) & "%"
            txtPorcentajeIncumplidas.Text = CStr(Math.Round(dblPorcentajeIncumplidas, 2)) & "%"
            txtPorcentajeCanceladas.Text = CStr(Math.Round(dblPorcentajeCanceladas, 2)) & "%"
            ' The filter values are saved only here, so a search whose total is zero, or one that
            ' stops on an error, is not remembered for the next visit.
            Me.EscribeValores()
        Else
            ' With a zero total the count boxes keep the numbers just returned; only the
            ' percentages are forced to zero.
            txtPorcentajeGeneral.Text = "0%"
            txtPorcentajeProgramadas.Text = "0%"
            txtPorcentajeCumplidasATiempo.Text = "0%"
            txtPorcentajeCumplidasTarde.Text = "0%"
            txtPorcentajeIncumplidas.Text = "0%"
            txtPorcentajeCanceladas.Text = "0%"
        End If
    End Sub
    ''' <summary>
    ''' Counts history records for the chosen warehouse and company. Both ID boxes must hold whole
    ''' numbers, or CLng throws before any count is made. The instance is reused: the overall count
    ''' runs first with no state set, then IDEstadoCita is changed before each state count. The
    ''' first Err shows its message and stops the chain, so later boxes keep their previous values
    ''' and Porcentaje is skipped.
    ''' </summary>
    Private Sub HistTransCitaTransporte()
        Dim HistTranPorCondicion As New HistTransCitaTransporte_Class

        HistTranPorCondicion.IDBodega = CLng(txtIDBodega.Text)
        HistTranPorCondicion.IDCompania = CLng(txtIDCompania.Text)

        ' The returned count is assigned straight into the text box, which is why Porcentaje later
        ' converts the text back with CDbl.
        txtGeneral.Text = HistTranPorCondicion.CuentaPorCondicion(HistTransCitaTransporte_Class.OpcionCuenta.CuentaTodos)
        If HistTranPorCondicion.Err Then
            Common_Class.DisplayError(Me, HistTranPorCondicion.ErrorStr)
        Else
            'Cuenta cantidad programadas
            HistTranPorCondicion.IDEstadoCita = EstadoCita.Programada
            ' From here on each count depends on IDEstadoCita set just above it; reordering these
            ' assignments would place a count in the wrong box.
            txtProgramadas.Text = HistTranPorCondicion.CuentaPorCondicion(HistTransCitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
            If HistTranPorCondicion.Err Then
                Common_Class.DisplayError(Me, HistTranPorCondicion.ErrorStr)
            Else
                'Cuenta cantidad cumplidas a tiempo
                HistTranPorCondicion.IDEstadoCita = EstadoCita.CumplidaATiempo
                txtCumplidasATiempo.Text = HistTranPorCondicion.CuentaPorCondicion(HistTransCitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
                If HistTranPorCondicion.Err Then
                    Common_Class.DisplayError(Me, HistTranPorCondicion.ErrorStr)
                Else
                    'Cuenta cantidad cumplidas tarde
                    HistTranPorCondicion.IDEstadoCita = EstadoCita.CumplidaTarde
                    txtCumplidasTarde.Text = HistTranPorCondicion.CuentaPorCondicion(HistTransCitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
                    If HistTranPorCondicion.Err Then
                        Common_Class.DisplayError(Me, HistTranPorCondicion.ErrorStr)
                    Else
                        'Cuenta cantidad incumplidas
                        HistTranPorCondicion.IDEstadoCita = EstadoCita.Incumplida
                        txtIncumplidas.Text = HistTranPorCondicion.CuentaPorCondicion(HistTransCitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
                        If HistTranPorCondicion.Err Then
                            Common_Class.DisplayError(Me, HistTranPorCondicion.ErrorStr)
                        Else
                            'Cuenta cantidad canceladas
                            HistTranPorCondicion.IDEstadoCita = EstadoCita.Cancelada
                            txtCanceladas.Text = HistTranPorCondicion.CuentaPorCondicion(HistTransCitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
                            If HistTranPorCondicion.Err Then
                                Common_Class.DisplayError(Me, HistTranPorCondicion.ErrorStr)
                            Else
                                'Cálculo de los porcentajes
                                Me.Porcentaje()
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Releases the reference; nothing else in the page holds this instance.
        HistTranPorCondicion = Nothing

    End Sub
    ''' <summary>
    ''' Same sequence and error handling as HistTransCitaTransporte but against current
    ''' appointments; a change to the order or the box targets in one method should be mirrored in
    ''' the other.
    ''' </summary>
    Private Sub CitaTransporte()
        Dim CitaPorCondicion As New CitaTransporte_Class

        CitaPorCondicion.IDBodega = CLng(txtIDBodega.Text)
        CitaPorCondicion.IDCompania = CLng(txtIDCompania.Text)

        txtGeneral.Text = CitaPorCondicion.CuentaPorCondicion(CitaTransporte_Class.OpcionCuenta.CuentaTodos)
        If CitaPorCondicion.Err Then
            Common_Class.DisplayError(Me, CitaPorCondicion.ErrorStr)
        Else
            'Cuenta cantidad programadas
            CitaPorCondicion.IDEstadoCita = EstadoCita.Programada
            txtProgramadas.Text = CitaPorCondicion.CuentaPorCondicion(CitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
            If CitaPorCondicion.Err Then
                Common_Class.DisplayError(Me, CitaPorCondicion.ErrorStr)
            Else
                'Cuenta cantidad cumplidas a tiempo
                CitaPorCondicion.IDEstadoCita = EstadoCita.CumplidaATiempo
                txtCumplidasATiempo.Text = CitaPorCondicion.CuentaPorCondicion(CitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
                If CitaPorCondicion.Err Then
                    Common_Class.DisplayError(Me, CitaPorCondicion.ErrorStr)
                Else
                    'Cuenta cantidad cumplidas tarde
                    CitaPorCondicion.IDEstadoCita = EstadoCita.CumplidaTarde
                    txtCumplidasTarde.Text = CitaPorCondicion.CuentaPorCondicion(CitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
                    If CitaPorCondicion.Err Then
                        Common_Class.DisplayError(Me, CitaPorCondicion.ErrorStr)
                    Else
                        'Cuenta cantidad incumplidas
                        CitaPorCondicion.IDEstadoCita = EstadoCita.Incumplida
                        txtIncumplidas.Text = CitaPorCondicion.CuentaPorCondicion(CitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
                        If CitaPorCondicion.Err Then
                            Common_Class.DisplayError(Me, CitaPorCondicion.ErrorStr)
                        Else
                            'Cuenta cantidad canceladas
                            CitaPorCondicion.IDEstadoCita = EstadoCita.Cancelada
                            txtCanceladas.Text = CitaPorCondicion.CuentaPorCondicion(CitaTransporte_Class.OpcionCuenta.CuentaEstadoCita)
                            If CitaPorCondicion.Err Then
                                Common_Class.DisplayError(Me, CitaPorCondicion.ErrorStr)
                            Else
                                'Cálculo de los porcentajes
                                Me.Porcentaje()
                            End If
                        End If
                    End If
                End If
            End If
        End If

        CitaPorCondicion = Nothing
    End Sub
    ''' <summary>
    ''' In VB, comparing a string with Nothing treats Nothing as an empty string, so these checks
    ''' skip the name lookup for both an empty and a missing ID.
    ''' </summary>
    Private Sub AplicaFiltro()
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        End If
        If txtIDCompania.Text <> Nothing Then
            txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        End If
        ' Only the exact text "Vigente" picks current appointments; any other selection, including
        ' "Histórico", goes to the history counts.
        If ddlTipo.SelectedValue = "Vigente" Then
            Me.CitaTransporte()
        Else
            Me.HistTransCitaTransporte()
        End If
    End Sub
    ''' <summary>
    ''' Restores the last filter of this user on this page. CInt throws if the stored type is not
    ''' numeric, and setting SelectedIndex outside the two list items throws, so the items must
    ''' already exist when this runs.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim insVal As New LORSANIX.VariablesPC_Class
        'Obtiene el último valor de las variables de página de la última consulta que hizo el usuario 
        txtIDBodega.Text = insVal.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDBodega")
        txtIDCompania.Text = insVal.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".IDCompania")
        ddlTipo.SelectedIndex = CInt(insVal.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".Tipo"))
        insVal = Nothing
    End Sub
    Private Sub Inicializa()
        'Llena DropDownList
        ddlTipo.Items.Add("Vigente")
        ' The items have to be added before ObtieneValores, which sets SelectedIndex by position.
        ddlTipo.Items.Add("Histórico")

        'Obtiene valores de las variables de la página
        Me.ObtieneValores()
        ' A saved warehouse triggers an immediate count. Without one, only the session's company
        ' is shown and no counts run until the user applies the filter.
        If txtIDBodega.Text <> Nothing Then
            Me.AplicaFiltro()
        Else
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End If

    End Sub
    ''' <summary>
    ''' Runs on every request, postbacks included. On a postback it first removes a cookie through
    ''' the security class, then checks the user's role against this page's menu entry.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim insSeguridad As New Seguridad_Class
        'Elimina cookie
        If Me.Page.IsPostBack Then insSeguridad.EliminaCookie(Me.Page)
        'Verifica que el usuario tenga acceso a la página
        If Not insSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), _
            Seguridad_Class.TipoSistema.Web, _
            Seguridad_Class.Modulo.Citas, Seguridad_Class.Menu.Citas.MoniMonitoreoCitaTransporte) Then
            ' The one-argument Response.Redirect ends the response, so the rest of Page_Load does
            ' not run for a user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        insSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ValidaPermisos()
        If Not Page.IsPostBack Then
            ' Set only on the first load; on postbacks the label text comes back through view
            ' state, and the saved page variables are keyed on it.
            lblUsuario.Text = User.Identity.Name
            Me.Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the lookup and counts with whatever IDs and type are currently in the form.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Me.AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Switching between current and historical data recomputes all counts and percentages for the
    ''' same warehouse and company.
    ''' </summary>
    Private Sub ddlTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlTipo.SelectedIndexChanged
        Me.AplicaFiltro()
    End Sub
End Class
