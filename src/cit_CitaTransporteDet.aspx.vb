''' <summary>
''' Shows the details of one transport appointment. On the first request, Page_Load copies the
''' appointment ID and a URL from the query string into text boxes. refreshCampos then loads the
''' record by that ID through CitaTransporte_Class, and AsignaControles copies every field into its
''' text box. If the lookup fails, Common_Class.DisplayError reports it and the boxes are not
''' filled. Postbacks skip the reload.
''' </summary>
Public Class cit_CitaTransporteDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Expects an object that is already loaded. Numeric and date properties are converted
    ''' implicitly to text when assigned to each box.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CitaTransporte As CitaTransporte_Class)
        txtIDCitaTransporte.Text = _CitaTransporte.IDCitaTransporte
        txtIDBodega.Text = _CitaTransporte.IDBodega
        txtNombreBodega.Text = _CitaTransporte.NombreBodega
        txtIDCompania.Text = _CitaTransporte.IDCompania
        txtNombreCompania.Text = _CitaTransporte.NombreCompania
        txtIDTipoRecepcion.Text = _CitaTransporte.IDTipoRecepcion
        txtNombreTipoRecepcion.Text = _CitaTransporte.NombreTipoRecepcion
        txtIDEstadoCita.Text = _CitaTransporte.IDEstadoCita
        txtNombreEstadoCita.Text = _CitaTransporte.NombreEstadoCita
        ' An ID of 0 shows as an empty box instead of "0". The same rule applies to the unit,
        ' dock and period IDs below.
        txtIDTipoTransporte.Text = IIf(_CitaTransporte.IDTipoTransporte = 0, Nothing, _CitaTransporte.IDTipoTransporte)
        txtNombreTipoTransporte.Text = _CitaTransporte.NombreTipoTransporte
        txtIDUnidadTransporte.Text = IIf(_CitaTransporte.IDUnidadTransporte = 0, Nothing, _CitaTransporte.IDUnidadTransporte)
        txtNombreUnidadTransporte.Text = _CitaTransporte.NombreUnidadTransporte
        txtIDAnden.Text = IIf(_CitaTransporte.IDAnden = 0, Nothing, _CitaTransporte.IDAnden)
        txtNombreAnden.Text = _CitaTransporte.NombreAnden
        txtIDOrigen.Text = _CitaTransporte.IDOrigen
        txtNombreOrigen.Text = _CitaTransporte.NombreOrigen
        txtIDDestino.Text = _CitaTransporte.IDDestino
        txtNombreDestino.Text = _CitaTransporte.NombreDestino
        txtIDPeriodoCita.Text = IIf(_CitaTransporte.IDPeriodoCita = 0, Nothing, _CitaTransporte.IDPeriodoCita)
        txtNombrePeriodoCita.Text = _CitaTransporte.NombrePeriodoCita
        ' Unlike the end and entry times below, the start time has no default-value check, so an
        ' unset value is shown as it is.
        txtFechaHoraInicio.Text = _CitaTransporte.FechaHoraInicio
        ' Comparing with Nothing tests for the type's default value. An unset end time therefore
        ' leaves the box empty instead of showing that default.
        If _CitaTransporte.FechaHoraFin <> Nothing Then
            txtFechaHoraFin.Text = _CitaTransporte.FechaHoraFin
        Else
            txtFechaHoraFin.Text = Nothing
        End If
        If _CitaTransporte.FechaHoraEntrada <> Nothing Then
            txtFechaHoraEntrada.Text = _CitaTransporte.FechaHoraEntrada
        Else
            txtFechaHoraEntrada.Text = Nothing
        End If
        txtNombreOperador.Text = _CitaTransporte.NombreOperador
        txtPlacaTractor.Text = _CitaTransporte.PlacaTractor
        txtPlacaRemolque1.Text = _CitaTransporte.PlacaRemolque1
        txtPlacaRemolque2.Text = _CitaTransporte.PlacaRemolque2
        txtNoEcoTractor.Text = _CitaTransporte.NoEcoTractor
        txtNoEcoRemolque1.Text = _CitaTransporte.NoEcoRemolque1
        txtNoEcoRemolque2.Text = _CitaTransporte.NoEcoRemolque2
        txtObservacion.Text = _CitaTransporte.Observacion
        txtNota1.Text = _CitaTransporte.Nota1
        txtNota2.Text = _CitaTransporte.Nota2
    End Sub

    ''' <summary>
    ''' The record is keyed only by the trimmed text in txtIDCitaTransporte, so that box must be
    ''' filled before this runs. On error, the other boxes keep whatever they held before.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _CitaTransporte As New CitaTransporte_Class
        _CitaTransporte.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        _CitaTransporte.SeleccionaProceso(CitaTransporte_Class.OpcionConsulta.SeleccionaLlave)
        ' SeleccionaProceso reports failure through Err and ErrorStr rather than by throwing.
        If _CitaTransporte.Err Then
            Common_Class.DisplayError(Me, _CitaTransporte.ErrorStr, False)
        Else
            AsignaControles(_CitaTransporte)
        End If
        _CitaTransporte = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Postbacks keep the boxes' values from view state and skip the database lookup.
        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            ' If the parameter is missing, Get returns Nothing, so the lookup runs with an empty
            ' ID.
            txtIDCitaTransporte.Text = Me.Page.Request.QueryString.Get("IDCitaTransporte")
            txtUrl.Text = Me.Page.Request.QueryString.Get("Url")
            ' This must come after the ID is copied into txtIDCitaTransporte, because
            ' refreshCampos reads it from there.
            refreshCampos()
        End If
    End Sub

End Class
