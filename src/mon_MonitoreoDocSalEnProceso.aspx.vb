''' <summary>
''' Shows how many outgoing documents fall into each condition for a chosen warehouse, company,
''' origin and destination. On the first request it checks access, restores the user's last filter
''' values, takes the company from the session if none was saved, and applies the filter when a
''' warehouse is present. Applying the filter resolves display names and then fills six count boxes.
''' Only when all six counts succeed are the filter values saved, under keys built from the user
''' name in lblUsuario and the page path. The filter button runs the same path with whatever the
''' text boxes hold.
''' </summary>
Public Class mon_MonitoreoDocSalEnProceso
    Inherits System.Web.UI.Page

#Region "Estandar"
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Saves the four filter values so ObtieneValores can restore them on a later visit; Err is
    ''' checked once after all four writes, and a failure only shows a message.
    ''' </summary>
    Private Sub EscribeValores()
        Dim q As New VariablesPC_Class

        ' Keys are the page path plus a suffix, so "/app/mon_MonitoreoDocSalEnProceso.aspx" gives
        ' "/app/mon_MonitoreoDocSalEnProceso.aspx.IDBodega".
        q.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        q.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        q.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDOrigen", txtIDOrigen.Text)
        q.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDestino", txtIDDestino.Text)

        If q.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    '/===================================================================================*
    ' Descripción	: Actualiza los totales de documentos por condición
    '/===================================================================================*
    Private Sub refreshGrid()
        ' All six counts come from separate CuentaPorCondicion calls on this one order object, and
        ' Err is checked after each call.
        Dim orden As New DocumentoSalida_Class

        ' Warehouse and company are passed as typed, while origin and destination are trimmed.
        orden.IDBodega = txtIDBodega.Text
        orden.IDCompania = txtIDCompania.Text
        ' In VB an empty string equals Nothing, so a blank origin or destination leaves IDOrigen or
        ' IDDestino unset on the order.
        If Not txtIDOrigen.Text = Nothing Then orden.IDOrigen = txtIDOrigen.Text.Trim
        If Not txtIDDestino.Text = Nothing Then orden.IDDestino = txtIDDestino.Text.Trim

        '---Número de documentos totales---
        txtTotal.Text = orden.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.TotalDoctos)
        ' The first failing count shows ErrorStr and exits, so later boxes keep their old values
        ' and the filters are not saved.
        If orden.Err Then
            Common_Class.DisplayError(Me, orden.ErrorStr, False)
            Exit Sub
        End If

        '---Número de documentos asignados---
        txtAsignados.Text = orden.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosAsignados)
        If orden.Err Then
            Common_Class.DisplayError(Me, orden.ErrorStr, False)
            Exit Sub
        End If

        '---Número de documentos con faltante de asignación----
        txtFaltanteAsignados.Text = orden.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosFalAsignacion)
        If orden.Err Then
            Common_Class.DisplayError(Me, orden.ErrorStr, False)
            Exit Sub
        End If

        '---Número de documentos en proceso no embarque----
        txtProcesoNoEmbarque.Text = orden.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosProcesoNoEmb)
        If orden.Err Then
            Common_Class.DisplayError(Me, orden.ErrorStr, False)
            Exit Sub
        End If

        '---Número de documentos en proceso embarque----
        txtProcesoEmbarque.Text = orden.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosProcesoEmb)
        If orden.Err Then
            Common_Class.DisplayError(Me, orden.ErrorStr, False)
            Exit Sub
        End If

        '---Número de documentos facturados----
        txtFacturados.Text = orden.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosFacturados)
        If orden.Err Then
            Common_Class.DisplayError(Me, orden.ErrorStr, False)
            Exit Sub
        End If

        ' Runs only after every count succeeded, so a filter whose counts fail is never
        ' remembered.
        EscribeValores()
        orden = Nothing
    End Sub

    '/===================================================================================*
    ' Descripción	: Aplica los filtros de selección
    '/===================================================================================*   

    Private Sub AplicaFiltro()
        ' With no warehouse, only the warehouse name is cleared; the destination name and the
        ' count boxes stay as they were.
        If Not txtIDBodega.Text = Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            ' A blank destination clears its name, so no stale name is left next to an empty ID.
            If Not txtIDDestino.Text = Nothing Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            Else
                txtNombreDestino.Text = Nothing
            End If

            Call refreshGrid()
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reads back the same four keys EscribeValores writes, so the key suffixes in both methods
    ''' must match.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim q As New VariablesPC_Class

        txtIDBodega.Text = q.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtIDCompania.Text = q.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania")
        txtIDOrigen.Text = q.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDOrigen")
        txtIDDestino.Text = q.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDestino")
        q = Nothing
    End Sub

    Private Sub Inicializa()
        Call ObtieneValores()

        ' A saved company wins over the session's Cia, and the company name is filled only in this
        ' branch.
        If txtIDCompania.Text = Nothing Then
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
        End If

        ' AplicaFiltro repeats this warehouse test, so this guard only skips a call that would do
        ' nothing more than clear the warehouse name.
        If Not txtIDBodega.Text = Nothing Then
            Call AplicaFiltro()
        End If
    End Sub

    '/===================================================================================*
    ' Descripción	: Valida permisos de accesso a la interface
    '/===================================================================================*   
    Private Sub ValidaPermisos()
        Dim p As New Seguridad_Class

        ' On postbacks a cookie is removed through EliminaCookie before access is checked again.
        If Page.IsPostBack Then p.EliminaCookie(Page)
        If Not p.Valida(User.Identity.Name, Session("Rol"), Common_Class.Modulos.Monitoreo, Common_Class.SubMod.MontOrdenSalida, Common_Class.Paginas.MonitoreoDocSalEnProceso) Then
            ' Response.Redirect with only a URL ends the current response, so no later page code
            ' runs for a denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        p = Nothing
    End Sub
    '/===================================================================================*
    ' Descripción	: Carga inicial de la página
    '/===================================================================================*       
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Access is checked on every request, postbacks included, before any filter work.
        Call ValidaPermisos()

        ' On postbacks the boxes keep their posted values, and the button handler runs after
        ' Page_Load.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call Inicializa()
        End If
    End Sub
#Region "Web Form Designer Generated Code"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Applies the filter to whatever the user has typed, with no restore from saved values.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call AplicaFiltro()
    End Sub

End Class
