''' <summary>
''' Shows the stored details of one transport reception, identified by the IDRecepcionTransporte
''' query-string value. On the first request Page_Load shows the current user, saves the key and the
''' Url parameter in text boxes, and calls refreshCampos. refreshCampos loads the record by key
''' through RecepcionTransporte_Class and either reports its error through Common_Class.DisplayError
''' or passes the loaded object to AsignaControles, which fills the text boxes. On postbacks nothing
''' is reloaded, so the boxes keep whatever values view state restores.
''' </summary>
Public Class rec_RecepcionDet
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Holds the Url query-string value captured on first load; no code in this class reads it
    ''' back.
    ''' </summary>
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDRecepcionTransporteFiltro As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Carries the record key through the load: Page_Load fills it from the query string,
    ''' refreshCampos reads it to select the record, and AsignaControles then overwrites it with the
    ''' key the record itself returns.
    ''' </summary>
    Protected WithEvents txtIDRecepcionTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoRecepcionTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAreaCajonCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasilloCajonCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLadoCajonCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSubtipoRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSubtipoRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoOperacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoOperacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUnidadTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUnidadTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAreaCajonCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasilloCajonCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPlacaTractor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPlacaRemolque1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPlacaRemolque2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNoEcoTractor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNoEcoRemolque1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNoEcoRemolque2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAreaCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAreaCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasilloCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasilloCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLadoCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCitaTransporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOperador As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPeso As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Common Routines"

    ''' <summary>
    ''' Copies the loaded record's properties into the matching text boxes. Several numeric IDs and
    ''' the weight go through IIf so that a zero shows as a blank box instead of "0". Every other
    ''' field is assigned as is.
    ''' </summary>
    Private Sub AsignaControles(ByVal _RecepcionTransporte As RecepcionTransporte_Class)
        '	Set interface
        txtIDRecepcionTransporte.Text = _RecepcionTransporte.IDRecepcionTransporte
        txtIDBodega.Text = _RecepcionTransporte.IDBodega
        txtNombreBodega.Text = _RecepcionTransporte.NombreBodega
        txtIDCompania.Text = _RecepcionTransporte.IDCompania
        txtNombreCompania.Text = _RecepcionTransporte.NombreCompania
        txtIDTipoRecepcion.Text = _RecepcionTransporte.IDTipoRecepcion
        txtNombreTipoRecepcion.Text = _RecepcionTransporte.NombreTipoRecepcion
        txtIDSubtipoRecepcion.Text = _RecepcionTransporte.IDSubTipoRecepcion
        txtNombreSubtipoRecepcion.Text = _RecepcionTransporte.NombreSubtipoRecepcion
        txtIDEstadoRecepcion.Text = _RecepcionTransporte.IDEstadoRecepcion
        txtNombreEstadoRecepcion.Text = _RecepcionTransporte.NombreEstadoRecepcion
        txtIDEstadoOperacion.Text = _RecepcionTransporte.IDEstadoOperacion
        txtNombreEstadoOperacion.Text = _RecepcionTransporte.NombreEstadoOperacion
        ' IIf returns Object and evaluates both branches before choosing one. A zero yields
        ' Nothing, which the TextBox reads back as an empty string, so IDTipoTransporte = 0 shows
        ' blank, while 7 shows "7".
        txtIDTipoTransporte.Text = IIf(_RecepcionTransporte.IDTipoTransporte = 0, Nothing, _RecepcionTransporte.IDTipoTransporte)
        txtNombreTipoTransporte.Text = _RecepcionTransporte.NombreTipoTransporte
        txtIDUnidadTransporte.Text = IIf(_RecepcionTransporte.IDUnidadTransporte = 0, Nothing, _RecepcionTransporte.IDUnidadTransporte)
        txtNombreUnidadTransporte.Text = _RecepcionTransporte.NombreUnidadTransporte


        ' IDCitaTransporte and, further down, IDPasilloCajon skip the zero check, so a zero in
        ' either one appears literally as "0".
        txtIDCitaTransporte.Text = _RecepcionTransporte.IDCitaTransporte
        txtIDAnden.Text = IIf(_RecepcionTransporte.IDAnden = 0, Nothing, _RecepcionTransporte.IDAnden)
        txtNombreAnden.Text = _RecepcionTransporte.NombreAnden
        txtIDAreaCajon.Text = IIf(_RecepcionTransporte.IDAreaCajon = 0, Nothing, _RecepcionTransporte.IDAreaCajon)
        txtNombreAreaCajon.Text = _RecepcionTransporte.NombreAreaCajon
        txtIDPasilloCajon.Text = _RecepcionTransporte.IDPasilloCajon
        txtNombrePasilloCajon.Text = _RecepcionTransporte.NombrePasilloCajon
        txtIDLadoCajon.Text = IIf(_RecepcionTransporte.IDLadoCajon = 0, Nothing, _RecepcionTransporte.IDLadoCajon)
        txtIDCajon.Text = IIf(_RecepcionTransporte.IDCajon = 0, Nothing, _RecepcionTransporte.IDCajon)
        txtNombreOperador.Text = _RecepcionTransporte.NombreOperador
        ' A weight of exactly zero is blanked like the IDs, so the box cannot distinguish a
        ' recorded zero weight from no weight at all.
        txtPeso.Text = IIf(_RecepcionTransporte.Peso = 0, Nothing, _RecepcionTransporte.Peso)
        txtPlacaTractor.Text = _RecepcionTransporte.PlacaTractor
        txtPlacaRemolque1.Text = _RecepcionTransporte.PlacaRemolque1
        txtPlacaRemolque2.Text = _RecepcionTransporte.PlacaRemolque2
        txtNoEcoTractor.Text = _RecepcionTransporte.NoEcoTractor
        txtNoEcoRemolque1.Text = _RecepcionTransporte.NoEcoRemolque1
        txtNoEcoRemolque2.Text = _RecepcionTransporte.NoEcoRemolque2
        txtObservacion.Text = _RecepcionTransporte.Observacion
        txtNota1.Text = _RecepcionTransporte.Nota1
        txtNota2.Text = _RecepcionTransporte.Nota2
    End Sub

    ''' <summary>
    ''' Creates a fresh RecepcionTransporte_Class for each call, sets only its key, and asks it to
    ''' select by that key. Afterwards it checks the object's Err flag rather than catching
    ''' exceptions, and fills the controls only when no error was flagged.
    ''' </summary>
    Private Sub refreshCampos()
        '	Get Record
        Dim _RecepcionTransporte As New RecepcionTransporte_Class
        ' Trim drops stray spaces from the query-string value. A missing parameter leaves the box
        ' empty, so the key passed on is an empty string, not Nothing.
        _RecepcionTransporte.IDRecepcionTransporte = txtIDRecepcionTransporte.Text.Trim
        _RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If _RecepcionTransporte.Err Then
            ' On a failed lookup the controls are left untouched. On a first load that means only
            ' the key, user name and Url boxes hold values.
            Common_Class.DisplayError(Me, _RecepcionTransporte.ErrorStr, False)
        Else
            '	Set interface
            AsignaControles(_RecepcionTransporte)
        End If
        ' Only releases this method's reference; the object was never stored anywhere else in this
        ' class.
        _RecepcionTransporte = Nothing
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' All loading is guarded by IsPostBack, so the record is read from the data layer once per
    ''' first request. Any later refresh would need refreshCampos to be called again explicitly.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            ' Shows the authenticated user's name; under anonymous access this is empty.
            lblUsuario.Text = User.Identity.Name
            ' QueryString.Get returns Nothing for an absent parameter, which the TextBox stores
            ' and reads back as an empty string. The key must be set here before refreshCampos
            ' runs, because that method reads it from this box.
            txtIDRecepcionTransporte.Text = Page.Request.QueryString.Get("IDRecepcionTransporte")
            txtUrl.Text = Page.Request.QueryString.Get("Url")
            refreshCampos()
        End If
    End Sub

#End Region

End Class
