' Drives an add, edit and delete form for one PDF record chosen by the IDPDF query-string value,
' where "0" means a new record and any other value means an existing one. Page_Load checks
' permissions on every request, then on the first request either fills the controls from the
' stored record or proposes the next identifier. The accept and delete buttons route to Actualiza
' and Elimina, each of which works through a fresh PDF1_Class and checks its Err and ErrorStr
' afterward. Successful edits and deletions redirect to the list page, while a successful add
' clears the form for another entry.
Imports System.Web.UI.WebControls

Partial Public Class PDF_ABC
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

#Region " Funciones "
    ''' <summary>
    ''' Deletes the record whose key comes from the query string, not from the text box; on failure
    ''' the error is shown and the page stays, on success it shows a message and redirects to the
    ''' list.
    ''' </summary>
    Private Sub Elimina()
        Dim _PDF As New PDF1_Class

        _PDF.IDPDF = Page.Request.QueryString.Get("IDPDF")

        _PDF.Elimina()

        If _PDF.Err Then
            Common_Class.DisplayError(Me, _PDF.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/PDFCab.aspx")
        End If

        _PDF = Nothing
    End Sub

    Private Sub Inicializa()
        txtIDPDF.Text = Nothing
        txtNombre.Text = Nothing
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDCompania.Text = Nothing
        txtNombreCompania.Text = Nothing
        txtConsulta.Text = Nothing
        txtCopiasX.Text = Nothing
        txtCopiasY.Text = Nothing
        txtLineasDetalle.Text = Nothing
        txtIDTipoPDF.Text = Nothing
        txtNombreTipoPDF.Text = Nothing
    End Sub

    ''' <summary>
    ''' Copies only the editable fields into the object; IDPDF is left for the caller to set, and
    ''' the warehouse and company values are never written back. The name is trimmed and passed
    ''' through BuscaEliminaCadena with a single quote.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _PDF As PDF1_Class)
        _PDF.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _PDF.IDTipoPDF = txtIDTipoPDF.Text
        _PDF.CopiasCartaX = SSi(txtCopiasX.Text, Nothing, txtCopiasX.Text)
        _PDF.CopiasCartaY = SSi(txtCopiasY.Text, Nothing, txtCopiasY.Text)
        _PDF.Consulta = txtConsulta.Text
        _PDF.LineasDetalle = txtLineasDetalle.Text
    End Sub

    ''' <summary>
    ''' Chooses add or modify by whether the query-string IDPDF is "0". For an add, the key comes
    ''' from the text box that Maximo filled; for a modify, it comes from the query string, so the
    ''' read-only box cannot change which record is updated. The same test is repeated after the
    ''' call to pick the follow-up.
    ''' </summary>
    Private Sub Actualiza()
        Dim _PDF As New PDF1_Class

        AsignaPropiedades(_PDF)

        If Page.Request.QueryString.Get("IDPDF") = "0" Then
            '-- Agrega
            _PDF.IDPDF = txtIDPDF.Text
            _PDF.Agrega()
        Else
            '-- Modifica
            _PDF.IDPDF = Page.Request.QueryString.Get("IDPDF")
            _PDF.Modifica()
        End If

        If _PDF.Err Then
            Common_Class.DisplayError(Me, _PDF.ErrorStr)
        Else
            ' After an add, the form is cleared and a fresh key is proposed so another record can
            ' be entered straight away.
            If Page.Request.QueryString.Get("IDPDF") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/PDFCab.aspx")
                cmdDetalles.Disabled = False
            End If
        End If

        _PDF = Nothing
    End Sub

    ''' <summary>
    ''' Proposes a key one above the largest stored identifier; for example, if Maximo returns 41,
    ''' the box shows 42. On error, the box keeps its previous value.
    ''' </summary>
    Private Sub Maximo()
        Dim _PDF As New PDF1_Class
        Dim lM As Long

        lM = _PDF.Maximo

        If _PDF.Err Then
            Common_Class.DisplayError(Me, _PDF.ErrorStr)
        Else
            txtIDPDF.Text = lM + 1
        End If

        _PDF = Nothing
    End Sub

    ''' <summary>
    ''' Fills every control, including the warehouse, company and type-name lookups that
    ''' AsignaPropiedades never reads back.
    ''' </summary>
    Private Sub AsignaControles(ByVal _PDF As PDF1_Class)
        txtIDPDF.Text = _PDF.IDPDF
        txtNombre.Text = _PDF.Nombre
        txtIDTipoPDF.Text = _PDF.IDTipoPDF
        txtNombreTipoPDF.Text = _PDF.NombreTipoPDF
        txtConsulta.Text = IIf(_PDF.Consulta = Nothing, Nothing, _PDF.Consulta)
        txtCopiasX.Text = IIf(_PDF.CopiasCartaX = Nothing, Nothing, _PDF.CopiasCartaX)
        txtCopiasY.Text = IIf(_PDF.CopiasCartaY = Nothing, Nothing, _PDF.CopiasCartaY)
        txtLineasDetalle.Text = _PDF.LineasDetalle
        txtIDBodega.Text = _PDF.IDBodega
        txtNombreBodega.Text = _PDF.NombreBodega
        txtIDCompania.Text = _PDF.IDCompania
        txtNombreCompania.Text = _PDF.NombreCompania
    End Sub

    ''' <summary>
    ''' Loads the existing record with SeleccionaProceso and locks the key box, so the displayed key
    ''' matches the one later used by Modifica.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _PDF As New PDF1_Class

        _PDF.IDPDF = Page.Request.QueryString.Get("IDPDF")
        _PDF.SeleccionaProceso()

        If _PDF.Err Then
            Common_Class.DisplayError(Me, _PDF.ErrorStr)
        Else
            AsignaControles(_PDF)

            txtIDPDF.ReadOnly = True

            cmdDetalles.Disabled = False
        End If

        _PDF = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request. Users without base access to the submodule are redirected to the
    ''' invalid-access page. Otherwise the accept button is shown according to the Modificar or
    ''' Agregar permission for the current mode, and the delete button according to Borrar.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' On postbacks the cookie is removed through EliminaCookie before validation.
        If Page.IsPostBack Then _Seguridad.EliminaCookie(Page)

        '-- Si el usuario no tiene asignado el rol que se asigna
        '-- no se permite el acceso a la pantalla
        If Not (_Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, Modulo.Catalogos, SubModulo.PDFs)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            '-- Si tiene permisos para el submódulo en cuestión, revisar qué permisos 
            '-- específicos (agregar, modificar o borrar) se le asignaron para habilitar 
            '-- los controles correspondientes
            If Page.Request.QueryString.Get("IDPDF") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, Modulo.Catalogos, SubModulo.PDFs, TipoPermiso.Modificar)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, Modulo.Catalogos, SubModulo.PDFs, TipoPermiso.Agregar)
            End If

            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, Modulo.Catalogos, SubModulo.PDFs, TipoPermiso.Borrar)
            cmdDetalles.Visible = True
        End If

        _Seguridad = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Permissions are checked before any data is loaded. The initial fill happens only on the
    ''' first request, so values posted back by the user are not overwritten by stored data.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '-- Validar si el usuario tiene acceso a la pantalla
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            If Page.Request.QueryString.Get("IDPDF") <> "0" Then
                cmdAceptar.Value = "Modificar"
                ' Deletion is enabled only for an existing record; a new one has nothing to
                ' delete.
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    Private Sub LlenaCombos()

    End Sub
End Class
