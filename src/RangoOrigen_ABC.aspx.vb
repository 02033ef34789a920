' Maintains one origin range record through a RangoOrigen_Class object that this page fills, runs
' and discards on each operation. Page_Load always runs ValidaPermisos first. On the first request
' it either loads the stored record into the text boxes and locks its key fields, or prefills the
' company from the session. Accept calls Actualiza, which adds or modifies, and Delete calls
' Elimina; each one sets the keys, calls one method and then reads Err and ErrorStr instead of
' catching exceptions. The same thirteen-key "all zero" test is repeated in four methods, so they
' must be changed together.
Imports System.Web.UI.WebControls

''' <summary>
''' Page for adding, editing, viewing and deleting one origin range rule. The query string decides
''' the mode: every key equal to "0" means add, any other combination means edit, and
''' Detalle=SI on an edit link means view only.
''' </summary>
Public Class RangoOrigen_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Each ID box holds one part of the record key and is paired with a Nombre box that only shows
    ''' the matching description loaded by AsignaControles; txtIDLado and the four position boxes
    ''' have no Nombre partner.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosXi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosXf As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYf As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Lookup buttons next to the key fields; InhabilitaModifica hides them in edit mode so a key
    ''' cannot be picked again.
    ''' </summary>
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdOrigen As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstadoCalidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdArea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSector As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPasillo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Elimina"

    ''' <summary>
    ''' Deletes the record named by the query string keys, not by the text boxes, so it removes the
    ''' record the page was opened for. Query string lookups ignore case, so "PosXI" here finds the
    ''' same value as the "PosXi" key used in Actualiza.
    ''' </summary>
    Private Sub Elimina()
        Dim _RangoOrigen As New RangoOrigen_Class

        ' Define propiedades
        _RangoOrigen.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        _RangoOrigen.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        _RangoOrigen.IDOrigen = Trim(Request.QueryString.Get("IDOrigen"))
        _RangoOrigen.IDEstadoCalidad = Trim(Request.QueryString.Get("IDEstadoCalidad"))

        _RangoOrigen.IDNave = CLng(Request.QueryString.Get("IDNave"))
        _RangoOrigen.IDArea = CLng(Request.QueryString.Get("IDArea"))
        _RangoOrigen.IDSector = CLng(Request.QueryString.Get("IDSector"))
        _RangoOrigen.IDPasillo = Trim(Request.QueryString.Get("IDPasillo"))
        _RangoOrigen.IDLado = Request.QueryString.Get("IDLado")

        _RangoOrigen.PosXI = Request.QueryString.Get("PosXI")
        _RangoOrigen.PosXF = Request.QueryString.Get("PosXF")
        _RangoOrigen.PosYI = Request.QueryString.Get("PosYI")
        _RangoOrigen.PosYF = Request.QueryString.Get("PosYF")

        ' Failure is reported only through the Err flag and ErrorStr, which are checked next; on
        ' success the user is sent back to the list page.
        _RangoOrigen.Elimina()

        If _RangoOrigen.Err Then
            Common_Class.DisplayError(Me, _RangoOrigen.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/RangoOrigen.aspx")
        End If

        _RangoOrigen = Nothing
    End Sub

#End Region

#Region "Inicializa"

    ''' <summary>
    ''' Clears the form after a successful add so another rule can be typed in. txtIDCompania and
    ''' txtNombreCompania are not cleared, so the session company set in Page_Load stays for the
    ''' next entry.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDOrigen.Text = Nothing
        txtNombreOrigen.Text = Nothing
        txtIDEstadoCalidad.Text = Nothing
        txtNombreEstadoCalidad.Text = Nothing
        txtIDNave.Text = Nothing
        txtNombreNave.Text = Nothing
        txtIDArea.Text = Nothing
        txtNombreArea.Text = Nothing
        txtIDSector.Text = Nothing
        txtNombreSector.Text = Nothing
        txtIDPasillo.Text = Nothing
        txtNombrePasillo.Text = Nothing
        txtIDLado.Text = Nothing
        txtPosXi.Text = Nothing
        txtPosXf.Text = Nothing
        txtPosYi.Text = Nothing
        txtPosYf.Text = Nothing
        txtPrioridad.Text = Nothing
    End Sub

#End Region

#Region "Actualiza"

    ''' <summary>
    ''' Saves the form. Add mode builds the whole record from the text boxes and calls Agrega. Edit
    ''' mode takes every key from the query string and only Prioridad from the form, then calls
    ''' Modifica.
    ''' </summary>
    Private Sub Actualiza()
        Dim _RangoOrigen As New RangoOrigen_Class

        ' Prioridad is parsed before the mode is chosen, so an empty or non-numeric entry throws
        ' before anything is saved. A value of "2.5" is rounded by CInt to 2.
        _RangoOrigen.Prioridad = CInt(txtPrioridad.Text)

        ' Add mode is true only when all thirteen query keys equal "0". A missing key compares as
        ' not equal, so a link without keys opens in edit mode.
        If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDOrigen") = "0" And Request.QueryString.Get("IDEstadoCalidad") = "0" And Request.QueryString.Get("IDNave") = "0" And Request.QueryString.Get("IDArea") = "0" And Request.QueryString.Get("IDSector") = "0" And Request.QueryString.Get("IDPasillo") = "0" And Request.QueryString.Get("IDLado") = "0" And Request.QueryString.Get("PosXi") = "0" And Request.QueryString.Get("PosXf") = "0" And Request.QueryString.Get("PosYi") = "0" And Request.QueryString.Get("PosYf") = "0" Then

            _RangoOrigen.IDBodega = CLng(txtIDBodega.Text)
            _RangoOrigen.IDCompania = CLng(txtIDCompania.Text)
            _RangoOrigen.IDOrigen = Trim(txtIDOrigen.Text)
            ' The quality state key is trimmed and upper-cased before it is stored, so " ab " is
            ' saved as "AB". The other string keys are only trimmed.
            _RangoOrigen.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper

            _RangoOrigen.IDNave = CLng(txtIDNave.Text)
            _RangoOrigen.IDArea = CLng(txtIDArea.Text)
            _RangoOrigen.IDSector = CLng(txtIDSector.Text)
            _RangoOrigen.IDPasillo = Trim(txtIDPasillo.Text)
            _RangoOrigen.IDLado = txtIDLado.Text

            _RangoOrigen.PosXI = txtPosXi.Text
            _RangoOrigen.PosXF = txtPosXf.Text
            _RangoOrigen.PosYI = txtPosYi.Text
            _RangoOrigen.PosYF = txtPosYf.Text

            _RangoOrigen.Agrega()

        Else
            ' Edit mode ignores the ID boxes, which are read-only here anyway, so an edit can
            ' never move the record to another key.
            _RangoOrigen.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
            _RangoOrigen.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
            _RangoOrigen.IDOrigen = Trim(Request.QueryString.Get("IDOrigen"))
            _RangoOrigen.IDEstadoCalidad = Trim(Request.QueryString.Get("IDEstadoCalidad"))

            _RangoOrigen.IDNave = CLng(Request.QueryString.Get("IDNave"))
            _RangoOrigen.IDArea = CLng(Request.QueryString.Get("IDArea"))
            _RangoOrigen.IDSector = CLng(Request.QueryString.Get("IDSector"))
            _RangoOrigen.IDPasillo = Trim(Request.QueryString.Get("IDPasillo"))
            _RangoOrigen.IDLado = Request.QueryString.Get("IDLado")

            _RangoOrigen.PosXI = Request.QueryString.Get("PosXi")
            _RangoOrigen.PosXF = Request.QueryString.Get("PosXf")
            _RangoOrigen.PosYI = Request.QueryString.Get("PosYi")
            _RangoOrigen.PosYF = Request.QueryString.Get("PosYf")

            _RangoOrigen.Modifica()

        End If


        If _RangoOrigen.Err Then
            Common_Class.DisplayError(Me, _RangoOrigen.ErrorStr)
        Else
            ' Same test again, to choose what follows a successful save: after an add the form is
            ' cleared and the page stays open, after an edit the user returns to the list page.
            If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDOrigen") = "0" And Request.QueryString.Get("IDEstadoCalidad") = "0" And Request.QueryString.Get("IDNave") = "0" And Request.QueryString.Get("IDArea") = "0" And Request.QueryString.Get("IDSector") = "0" And Request.QueryString.Get("IDPasillo") = "0" And Request.QueryString.Get("IDLado") = "0" And Request.QueryString.Get("PosXi") = "0" And Request.QueryString.Get("PosXf") = "0" And Request.QueryString.Get("PosYi") = "0" And Request.QueryString.Get("PosYf") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/RangoOrigen.aspx")
            End If
        End If

        _RangoOrigen = Nothing
    End Sub

#End Region

#Region "AsignaControles"

    ''' <summary>
    ''' Copies a loaded record into the form, including the Nombre descriptions. Numeric properties
    ''' are converted to text when they are assigned to Text.
    ''' </summary>
    Private Sub AsignaControles(ByVal _RangoOrigen As RangoOrigen_Class)
        txtIDBodega.Text = _RangoOrigen.IDBodega
        txtNombreBodega.Text = _RangoOrigen.NombreBodega
        txtIDCompania.Text = _RangoOrigen.IDCompania
        txtNombreCompania.Text = _RangoOrigen.NombreCompania
        txtIDOrigen.Text = _RangoOrigen.IDOrigen
        txtNombreOrigen.Text = _RangoOrigen.NombreOrigen
        txtIDEstadoCalidad.Text = _RangoOrigen.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _RangoOrigen.NombreEstadoCalidad

        txtIDNave.Text = _RangoOrigen.IDNave
        txtNombreNave.Text = _RangoOrigen.NombreNave
        txtIDArea.Text = _RangoOrigen.IDArea
        txtNombreArea.Text = _RangoOrigen.NombreArea
        txtIDSector.Text = _RangoOrigen.IDSector
        txtNombreSector.Text = _RangoOrigen.NombreSector
        txtIDPasillo.Text = _RangoOrigen.IDPasillo
        txtNombrePasillo.Text = _RangoOrigen.NombrePasillo
        txtIDLado.Text = _RangoOrigen.IDLado

        txtPosXi.Text = _RangoOrigen.PosXI
        txtPosXf.Text = _RangoOrigen.PosXF
        txtPosYi.Text = _RangoOrigen.PosYI
        txtPosYf.Text = _RangoOrigen.PosYF
        txtPrioridad.Text = _RangoOrigen.Prioridad

    End Sub

#End Region

#Region "refreshCampos"

    ''' <summary>
    ''' Loads the record named by the query string keys through SeleccionaProceso and shows it. On
    ''' error the boxes keep their empty markup values.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _RangoOrigen As New RangoOrigen_Class

        _RangoOrigen.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        _RangoOrigen.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        _RangoOrigen.IDOrigen = Trim(Request.QueryString.Get("IDOrigen"))
        _RangoOrigen.IDEstadoCalidad = Trim(Request.QueryString.Get("IDEstadoCalidad"))

        _RangoOrigen.IDNave = CLng(Request.QueryString.Get("IDNave"))
        _RangoOrigen.IDArea = CLng(Request.QueryString.Get("IDArea"))
        _RangoOrigen.IDSector = CLng(Request.QueryString.Get("IDSector"))
        _RangoOrigen.IDPasillo = Trim(Request.QueryString.Get("IDPasillo"))
        _RangoOrigen.IDLado = Request.QueryString.Get("IDLado")

        _RangoOrigen.PosXI = Request.QueryString.Get("PosXI")
        _RangoOrigen.PosXF = Request.QueryString.Get("PosXF")
        _RangoOrigen.PosYI = Request.QueryString.Get("PosYI")
        _RangoOrigen.PosYF = Request.QueryString.Get("PosYF")

        _RangoOrigen.SeleccionaProceso()

        If _RangoOrigen.Err Then
            Common_Class.DisplayError(Me, _RangoOrigen.ErrorStr)
        Else
            AsignaControles(_RangoOrigen)
        End If

        _RangoOrigen = Nothing
    End Sub

#End Region

#Region "InhabilitaDetalle"

    ''' <summary>
    ''' View-only mode: removes both action buttons and locks Prioridad, the one field edit mode
    ''' still leaves editable.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtPrioridad)
    End Sub

#End Region

#Region "InhabilitaModifica"

    ''' <summary>
    ''' Edit mode: every key box is made read-only and its lookup button hidden, because the record
    ''' is identified by these keys. Delete is enabled, but its visibility still comes from the
    ''' permission check.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDCompania)
        Common_Class.NoEditable(txtIDOrigen)
        cmdOrigen.Visible = False
        Common_Class.NoEditable(txtIDEstadoCalidad)
        cmdEstadoCalidad.Visible = False
        Common_Class.NoEditable(txtIDNave)
        cmdNave.Visible = False
        Common_Class.NoEditable(txtIDArea)
        cmdArea.Visible = False
        Common_Class.NoEditable(txtIDSector)
        cmdSector.Visible = False
        Common_Class.NoEditable(txtIDPasillo)
        cmdPasillo.Visible = False
        Common_Class.NoEditable(txtIDLado)
        cmdLado.Visible = False
        Common_Class.NoEditable(txtPosXi)
        Common_Class.NoEditable(txtPosXf)
        Common_Class.NoEditable(txtPosYi)
        Common_Class.NoEditable(txtPosYf)

        ' Detalle is read only here, so view-only applies only to edit links. Because Page_Load
        ' calls this after ValidaPermisos, it hides the buttons even when the user has the rights.
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

#End Region

#Region "ValidaPermisos"

    ''' <summary>
    ''' Runs on every request, postbacks included. The base check on 1, 5, 97 sends users without
    ''' access to the invalid-access page. Each extra number then sets one button's visibility: 4 or
    ''' 2 for Accept depending on mode, and 3 for Delete.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim _Seguridad As New Seguridad_Class


        If Page.IsPostBack Then
            ' On postbacks the security cookie is removed before validating again.
            _Seguridad.EliminaCookie(Page)
        End If

        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 97) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Edit mode, where not every key is "0", checks permission 4. Add mode, where every
            ' key is "0", checks permission 2.
            If Not (Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDOrigen") = "0" And Request.QueryString.Get("IDEstadoCalidad") = "0" And Request.QueryString.Get("IDNave") = "0" And Request.QueryString.Get("IDArea") = "0" And Request.QueryString.Get("IDSector") = "0" And Request.QueryString.Get("IDPasillo") = "0" And Request.QueryString.Get("IDLado") = "0" And Request.QueryString.Get("PosXi") = "0" And Request.QueryString.Get("PosXf") = "0" And Request.QueryString.Get("PosYi") = "0" And Request.QueryString.Get("PosYf") = "0") Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 97, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 97, 2)
            End If

            ' Delete visibility does not depend on the mode, so in add mode it can show even
            ' though there is no record to delete yet.
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 97, 3)
        End If

        _Seguridad = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' The permission check comes first so an unauthorised user is redirected before any data is
    ''' loaded. On postbacks nothing is reloaded, and the boxes keep their posted values for
    ''' Actualiza to read.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Page.IsPostBack = False Then

            lblUsuario.Text = User.Identity.Name

            If Not (Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDOrigen") = "0" And Request.QueryString.Get("IDEstadoCalidad") = "0" And Request.QueryString.Get("IDNave") = "0" And Request.QueryString.Get("IDArea") = "0" And Request.QueryString.Get("IDSector") = "0" And Request.QueryString.Get("IDPasillo") = "0" And Request.QueryString.Get("IDLado") = "0" And Request.QueryString.Get("PosXi") = "0" And Request.QueryString.Get("PosXf") = "0" And Request.QueryString.Get("PosYi") = "0" And Request.QueryString.Get("PosYf") = "0") Then

                ' In edit mode the Accept caption becomes "Modificar". InhabilitaModifica runs
                ' before refreshCampos, so the fields are locked before they are filled.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()

            Else
                ' Add mode prefills the company from the session, but the company box stays
                ' editable and Actualiza reads it from the form.
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
            End If
        End If
    End Sub

#Region " Eventos "

    ''' <summary>
    ''' Its visibility was set by ValidaPermisos for the current mode, and Actualiza decides between
    ''' add and modify again from the query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Elimina deletes by the query string keys, whatever the boxes currently show.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

#End Region

End Class
