' Shows one shipment detail record in a web form. Page_Load checks the user's access and, on the
' first request only, reads the shipment keys from the query string into text boxes and fills the
' yes/no dropdowns. It then calls refreshCampos, which loads the record from those text boxes
' through DetalleEmbarque_Class and hands it to AsignaControles to copy into the controls. The
' dropdowns must be filled before AsignaControles runs, because it selects items in them by value.
Imports System
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class sld_DetalleEmbarqueDet
    Inherits System.Web.UI.Page

#Region "Controles"

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on the Init event and calls InitializeComponent, which here has an empty body.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#End Region

#Region "Subs y Funciones"
    ''' <summary>
    ''' Copies each property of a loaded record into its control. For the IIf lines, both branches
    ''' are evaluated, and a value equal to Nothing puts Nothing into Text, which a TextBox shows as
    ''' empty. For a numeric property, 0 compares equal to Nothing, so IDAnden 0 shows a blank box
    ''' while 7 shows "7".
    ''' </summary>
    Private Sub AsignaControles(ByVal _DetalleEmbarque As DetalleEmbarque_Class)

        txtDetalleEmbarque.Text = _DetalleEmbarque.IDDetalleEmbarque
        txtEstadoEmbarqueID.Text = _DetalleEmbarque.IDEstadoEmbarque
        txtNombreEstadoEmbarque.Text = _DetalleEmbarque.NombreEstadoEmbarque

        txtTipoAgrupacionID.Text = _DetalleEmbarque.IDTipoAgrupacion
        txtNombreTipoAgrupacion.Text = _DetalleEmbarque.NombreTipoAgrupacion

        txtTipoTransporteID.Text = IIf(_DetalleEmbarque.IDTipoTransporte = Nothing, Nothing, _DetalleEmbarque.IDTipoTransporte)
        txtNombreTipoTransporte.Text = _DetalleEmbarque.NombreTipoTransporte

        txtUnidadTransporteID.Text = IIf(_DetalleEmbarque.IDUnidadTransporte = Nothing, Nothing, _DetalleEmbarque.IDUnidadTransporte)
        txtNombreUnidadTransporte.Text = _DetalleEmbarque.NombreUnidadTransporte

        txtIDRecepcion.Text = IIf(_DetalleEmbarque.IDRecepcionTransporte = Nothing, Nothing, _DetalleEmbarque.IDRecepcionTransporte)

        ' Replaces the BodegaID taken from the query string in Page_Load with the value stored on
        ' the record.
        txtBodegaID.Text = IIf(_DetalleEmbarque.IDBodega = Nothing, Nothing, _DetalleEmbarque.IDBodega)
        txtNombreBodega.Text = _DetalleEmbarque.NombreBodega

        txtIDAnden.Text = IIf(_DetalleEmbarque.IDAnden = Nothing, Nothing, _DetalleEmbarque.IDAnden)
        txtNombreAnden.Text = _DetalleEmbarque.NombreAnden

        txtIDTipoSecuenciaCarga.Text = IIf(_DetalleEmbarque.IDTipoSecuenciaCarga = Nothing, Nothing, _DetalleEmbarque.IDTipoSecuenciaCarga)
        txtNombreTipoSecuenciaCarga.Text = _DetalleEmbarque.NombreTipoSecuenciaCarga

        txtIDUbicacion.Text = IIf(_DetalleEmbarque.IDUbicacion = Nothing, Nothing, _DetalleEmbarque.IDUbicacion)

        txtIDEstadoSurtido.Text = IIf(_DetalleEmbarque.IDEstadoSurtido = Nothing, Nothing, _DetalleEmbarque.IDEstadoSurtido)
        txtNombreEstadoSurtido.Text = _DetalleEmbarque.NombreEstadoSurtido

        txtIDEstadoCarga.Text = IIf(_DetalleEmbarque.IDEstadoCarga = Nothing, Nothing, _DetalleEmbarque.IDEstadoCarga)
        txtNombreEstadoCarga.Text = _DetalleEmbarque.NombreEstadoCarga

        txtIDEstadoPresurtido.Text = IIf(_DetalleEmbarque.IDEstadoPresurtido = Nothing, Nothing, _DetalleEmbarque.IDEstadoPresurtido)
        txtNombreEstadoPresurtido.Text = _DetalleEmbarque.NombreEstadoPresurtido

        txtIDEstadoEmpaque.Text = IIf(_DetalleEmbarque.IDEstadoEmpaque = Nothing, Nothing, _DetalleEmbarque.IDEstadoEmpaque)
        txtNombreEstadoEmpaque.Text = _DetalleEmbarque.NombreEstadoEmpaque

        txtPlacas.Text = _DetalleEmbarque.Placas()
        txtNumeroEconomico.Text = _DetalleEmbarque.NumeroEconomico

        txtPeso.Text = IIf(_DetalleEmbarque.Peso = Nothing, Nothing, _DetalleEmbarque.Peso)
        txtVolumen.Text = IIf(_DetalleEmbarque.Volumen = Nothing, Nothing, _DetalleEmbarque.Volumen)

        ' SelectedIndex takes whatever index BuscaEnCombo returns for the record's value, so the
        ' list must already hold its items from LlenacomboSN.
        ddlCargaPiso.SelectedIndex = Common_Class.BuscaEnCombo(ddlCargaPiso, _DetalleEmbarque.CargaPiso)
        ddlCargaCamion.SelectedIndex = Common_Class.BuscaEnCombo(ddlCargaCamion, _DetalleEmbarque.CargaCamion)

        txtIDTipoCargaCamion.Text = IIf(_DetalleEmbarque.IDTipoCargaCamion = Nothing, Nothing, _DetalleEmbarque.IDTipoCargaCamion)
        txtNombreTipoCargaCamion.Text = IIf(_DetalleEmbarque.NombreTipoCargaCamion = Nothing, Nothing, _DetalleEmbarque.NombreTipoCargaCamion)

        ddlAplicaSurtidoConsolidado.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaSurtidoConsolidado, _DetalleEmbarque.AplicaSurtidoConsolidado)
        ddlCierraEmbarqueAutomatico.SelectedIndex = Common_Class.BuscaEnCombo(ddlCierraEmbarqueAutomatico, _DetalleEmbarque.CierraEmbarqueAutomatico)

        txtFactorPeso.Text = IIf(_DetalleEmbarque.FactorPeso = Nothing, Nothing, _DetalleEmbarque.FactorPeso)
        txtFactorVolumen.Text = IIf(_DetalleEmbarque.FactorVolumen = Nothing, Nothing, _DetalleEmbarque.FactorVolumen)
        ddlMultipleAnden.SelectedIndex = Common_Class.BuscaEnCombo(ddlMultipleAnden, _DetalleEmbarque.MultipleAnden)
        txtObs.Text = _DetalleEmbarque.Observacion
        txtNota1.Text = _DetalleEmbarque.Nota1
        txtNota2.Text = _DetalleEmbarque.Nota2

    End Sub

    ''' <summary>
    ''' Builds the lookup key from txtDocto and txtDetalleEmbarque, so it only works after Page_Load
    ''' has filled both boxes.
    ''' </summary>
    Private Sub refreshCampos()

        'Proceso para seleccionar un DetalleEmbarque
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        _DetalleEmbarque.IDEmbarque = txtDocto.Text.Trim
        _DetalleEmbarque.IDDetalleEmbarque = txtDetalleEmbarque.Text
        _DetalleEmbarque.SeleccionaProceso()

        ' On a failed lookup, shows ErrorStr and leaves the controls with their earlier values.
        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            'Asigna los valores obtenidos en los controles
            AsignaControles(_DetalleEmbarque)
        End If
        'Libera variable
        _DetalleEmbarque = Nothing

    End Sub
#End Region

#Region "Eventos"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Determina permisos de usuario en base al catálogo de seguridad
        Dim ControlSeguridad As New Seguridad_Class
        ' On postbacks, the cookie is removed before validation, so Valida runs without it.
        If Me.Page.IsPostBack Then
            ControlSeguridad.EliminaCookie(Me.Page)
        End If
        ' A failed check redirects to the invalid-access page; Response.Redirect with one argument
        ' also ends the current response.
        If Not ControlSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 1, 4, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ControlSeguridad = Nothing
        End If

        If Not Page.IsPostBack Then

            'Capturando variables de la URL
            lblUsuario.Text = User.Identity.Name
            ' IDEmbarque must be in the query string, since Trim is called on the value that Get
            ' returns.
            txtDocto.Text = Me.Page.Request.QueryString.Get("IDEmbarque").Trim
            ' DetalleID, BodegaID and TipoEmbarqueID must be numeric, or CInt and CLng throw.
            txtDetalleEmbarque.Text = CInt(Me.Page.Request.QueryString.Get("DetalleID"))
            txtBodegaID.Text = CLng(Me.Page.Request.QueryString.Get("BodegaID"))
            txtTipoEmbarqueID.Text = CInt(Me.Page.Request.QueryString.Get("TipoEmbarqueID"))
            ' Builds the return address from the given Url, which is read from the key
            ' "EmbarqueID" rather than "IDEmbarque". For example, Url "a.aspx", IDEmbarque "E1",
            ' BodegaID 3 and TipoEmbarqueID 2 give
            ' "a.aspx?EmbarqueID=E1&BodegaID=3&TipoEmbarqueID=2".
            txtUrl.Text = Me.Page.Request.QueryString.Get("Url") & "?EmbarqueID=" & Trim(txtDocto.Text) _
                          & "&BodegaID=" & CLng(txtBodegaID.Text) _
                          & "&TipoEmbarqueID=" & CInt(txtTipoEmbarqueID.Text)

            ' Fills the five yes/no lists before refreshCampos, so AsignaControles can find the
            ' record's values in them.
            Common_Class.LlenacomboSN(ddlCargaPiso)
            Common_Class.LlenacomboSN(ddlCargaCamion)
            Common_Class.LlenacomboSN(ddlMultipleAnden)
            Common_Class.LlenacomboSN(ddlAplicaSurtidoConsolidado)
            Common_Class.LlenacomboSN(ddlCierraEmbarqueAutomatico)

            ' Only runs on the first request, so on postbacks the controls keep the values they
            ' were posted with.
            refreshCampos()

        End If

    End Sub
#End Region

End Class
