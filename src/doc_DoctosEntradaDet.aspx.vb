' Displays the header of one entry document, identified by its key in the query string. Every load
' first checks the user's access and redirects away on failure. Only on the first request does it
' show the user name, build a return URL from the incoming filter parameters and load the document
' by key. A load error goes to the shared error display; otherwise each field is copied into its
' text box, and unset dates are left blank.
Imports System.Data.SqlClient

Partial Public Class doc_DoctosEntradaDet
    Inherits System.Web.UI.Page

    'Declaración de marcador de posición requerida por el Diseñador de WebForms.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'EL Diseñador de WebForms requiere esta llamada.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills the page controls from a document that has already been loaded successfully.
    ''' </summary>
    Private Sub AsignaControles(ByVal _DocumentoIngreso As DocumentoIngreso_Class)
        Dim Fecha As DateTime

        txtDocto.Text = _DocumentoIngreso.IDDocumentoIngreso
        txtBodegaID.Text = _DocumentoIngreso.IDBodega
        txtBodegaDesc.Text = _DocumentoIngreso.NombreBodega
        txtCompaniaID.Text = _DocumentoIngreso.IDCompania
        txtCompaniaDesc.Text = _DocumentoIngreso.NombreCompania
        txtTipoIngresoID.Text = _DocumentoIngreso.IDTipoIngreso
        txtTipoIngresoDesc.Text = _DocumentoIngreso.NombreTipoIngreso
        txtIDEstadoIngreso.Text = _DocumentoIngreso.IDEstadoIngreso
        txtNombreEstadoIngreso.Text = _DocumentoIngreso.NombreEstadoIngreso
        txtProcedenciaID.Text = _DocumentoIngreso.IDProcedencia
        txtProcedenciaDesc.Text = _DocumentoIngreso.NombreProcedencia
        txtOrigenID.Text = _DocumentoIngreso.IDOrigen
        txtOrigenDesc.Text = _DocumentoIngreso.NombreOrigen
        txtIDCondicionIngreso.Text = _DocumentoIngreso.IDCondicionIngreso
        txtNombreCondicionIngreso.Text = _DocumentoIngreso.NombreCondicionIngreso
        txtDestinoID.Text = _DocumentoIngreso.IDDestino
        txtDestinoDesc.Text = _DocumentoIngreso.NombreDestino
        txtDoctoReferencia.Text = _DocumentoIngreso.DocumentoReferencia
        ' Fecha is never assigned, so it holds the default DateTime; a document date equal to it
        ' is treated as unset and shown as an empty box.
        txtFechaDocto.Text = IIf(_DocumentoIngreso.FechaDocumento = Fecha, Nothing, LORSANIX.General_Module.ConvierteFecha(_DocumentoIngreso.FechaDocumento))
        txtFechaInicio.Text = IIf(_DocumentoIngreso.FechaInicio = Fecha, Nothing, LORSANIX.General_Module.ConvierteFecha(_DocumentoIngreso.FechaInicio))
        txtFechaFin.Text = IIf(_DocumentoIngreso.FechaFin = Fecha, Nothing, LORSANIX.General_Module.ConvierteFecha(_DocumentoIngreso.FechaFin))
        txtObs.Text = _DocumentoIngreso.Observacion
        txtNota1.Text = _DocumentoIngreso.Nota1
        txtNota2.Text = _DocumentoIngreso.Nota2

    End Sub

    Private Sub refreshCampos()
        Dim _DocumentoIngreso As New DocumentoIngreso_Class

        ' Requires IDDocumento in the query string; if it is absent, Get returns Nothing and Trim
        ' throws.
        _DocumentoIngreso.IDDocumentoIngreso = Page.Request.QueryString.Get("IDDocumento").Trim()
        _DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        ' The loader reports failure through its Err flag and ErrorStr rather than by throwing, so
        ' the controls are filled only when Err is false.
        If _DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, _DocumentoIngreso.ErrorStr, False)
        Else
            'Llena los controles con informacion de _DocumentoIngreso
            AsignaControles(_DocumentoIngreso)
        End If

        _DocumentoIngreso = Nothing
    End Sub

    Private Sub ValidaPermisos()
        'Validación de acceso concedido
        Dim _Seguridad As New Seguridad_Class

        ' On postbacks the cookie is removed before access is checked again.
        If Page.IsPostBack Then _Seguridad.EliminaCookie(Page)

        ' Access depends on the user name together with the role kept in session.
        If Not _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Postbacks skip this block, so the text boxes keep their values and the document is not
        ' reloaded.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' Passes the caller's filters back to it. For example, Url=a.aspx and BodegaID=3 give
            ' "a.aspx?BodegaID=3&AndenID=&…"; a missing parameter concatenates as an empty value.
            txtUrl.Text = Page.Request.QueryString.Get("Url") & "?BodegaID=" & Page.Request.QueryString.Get("BodegaID") & _
            "&AndenID=" & Page.Request.QueryString.Get("AndenID") & _
            "&FechaInicio=" & Page.Request.QueryString.Get("FechaInicio") & _
            "&FechaFin=" & Page.Request.QueryString.Get("FechaFin") & _
            "&Opcion=" & Page.Request.QueryString.Get("Opcion")
            refreshCampos()
        End If
    End Sub
End Class
