' An ASP.NET page that adds, edits, views or deletes one product conversion record, identified by
' four keys: warehouse, company, origin product and destination product. When all four
' query-string keys are "0", the page is in add mode and takes the keys from its text boxes;
' otherwise the keys come from the query string and the stored record is loaded into the controls.
' Page_Load runs the permission check on every request before doing anything else. The Accept and
' Delete buttons post back to Actualiza and Elimina. Each builds a fresh ProductoConversion_Class,
' calls one persistence method on it, and then checks Err and ErrorStr.
Option Strict On
Option Explicit On
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Public Class ProductoConversion_ABC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Deletes the record named by the query string. If IDProductoOrigen or IDProductoDestino is
    ''' absent, Get returns Nothing and the Trim call throws. A missing or non-numeric IDBodega or
    ''' IDCompania makes the Long conversion throw.
    ''' </summary>
    Private Sub Elimina()
        Dim _ProductoConversion As ProductoConversion_Class

        _ProductoConversion = New ProductoConversion_Class

        _ProductoConversion.IDBodega = CType(Page.Request.QueryString.Get("IDBodega").Trim(), Long)
        _ProductoConversion.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)

        _ProductoConversion.IDProductoOrigen = Page.Request.QueryString.Get("IDProductoOrigen").Trim()
        _ProductoConversion.IDProductoDestino = Page.Request.QueryString.Get("IDProductoDestino").Trim()
        _ProductoConversion.Elimina()

        If _ProductoConversion.Err Then
            Common_Class.DisplayError(Me, _ProductoConversion.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' Response.Redirect with no second argument ends the request, so the cleanup line
            ' after the If is not reached on success.
            Response.Redirect("/LORSANIX/Catalogos/ProductoConversion.aspx")
        End If

        _ProductoConversion = Nothing
    End Sub
    ''' <summary>
    ''' Clears the fields for the next entry after a successful add. The company text boxes and the
    ''' conversion-factor list keep their values.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDProductoOrigen.Text = Nothing
        txtNombreProductoOrigen.Text = Nothing
        txtIDProductoDestino.Text = Nothing
        txtNombreProductoDestino.Text = Nothing
        txtPrioridad.Text = Nothing
        txtCantidad.Text = Nothing

    End Sub
    ''' <summary>
    ''' Copies the editable fields into the record. An empty or non-numeric Prioridad or Cantidad
    ''' makes the Integer conversion throw before any save is attempted.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ProductoConversion As ProductoConversion_Class)
        _ProductoConversion.Prioridad = CType(txtPrioridad.Text, Integer)
        _ProductoConversion.FactorConversion = ddlFactorConversion.SelectedValue
        _ProductoConversion.Cantidad = CType(txtCantidad.Text, Integer)
    End Sub
    ''' <summary>
    ''' Saves the form. It chooses Agrega or Modifica with the same all-keys-"0" test that Page_Load
    ''' uses to pick add mode.
    ''' </summary>
    Private Sub Actualiza()
        Dim _ProductoConversion As ProductoConversion_Class

        _ProductoConversion = New ProductoConversion_Class
        AsignaPropiedades(_ProductoConversion)

        If Page.Request.QueryString.Get("IDBodega") = "0" And _
                Page.Request.QueryString.Get("IDCompania") = "0" And _
                Page.Request.QueryString.Get("IDProductoOrigen") = "0" And _
                Page.Request.QueryString.Get("IDProductoDestino") = "0" Then
            ' In add mode the keys are typed by the user. In edit mode they are locked and re-read
            ' from the query string, so the row being modified cannot change.
            _ProductoConversion.IDBodega = CType(txtIDBodega.Text.Trim(), Long)
            _ProductoConversion.IDCompania = CType(txtIDCompania.Text, Long)

            _ProductoConversion.IDProductoOrigen = txtIDProductoOrigen.Text.Trim()
            _ProductoConversion.IDProductoDestino = txtIDProductoDestino.Text.Trim()
            _ProductoConversion.Agrega()

        Else
            _ProductoConversion.IDBodega = CType(Page.Request.QueryString.Get("IDBodega").Trim(), Long)
            _ProductoConversion.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)

            _ProductoConversion.IDProductoOrigen = Page.Request.QueryString.Get("IDProductoOrigen").Trim()
            _ProductoConversion.IDProductoDestino = Page.Request.QueryString.Get("IDProductoDestino").Trim()
            _ProductoConversion.Modifica()

        End If

        If _ProductoConversion.Err Then
            Common_Class.DisplayError(Me, _ProductoConversion.ErrorStr, False)
        Else
            ' The add/edit test is repeated here because the message and the next step differ by
            ' mode. After an add the page stays open with cleared fields; after an edit it returns
            ' to the list page.
            If Page.Request.QueryString.Get("IDBodega") = "0" And _
                    Page.Request.QueryString.Get("IDCompania") = "0" And _
                    Page.Request.QueryString.Get("IDProductoOrigen") = "0" And _
                    Page.Request.QueryString.Get("IDProductoDestino") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ProductoConversion.aspx")

            End If

        End If

        _ProductoConversion = Nothing
    End Sub

    ''' <summary>
    ''' Fills every control from a loaded record. The FactorConversion value is put into the
    ''' drop-down as SelectedValue, so it has to match one of the list's item values.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ProductoConversion As ProductoConversion_Class)
        txtIDBodega.Text = CType(_ProductoConversion.IDBodega, String)
        txtNombreBodega.Text = CType(_ProductoConversion.NombreBodega, String)
        txtIDCompania.Text = CType(_ProductoConversion.IDCompania, String)
        txtNombreCompania.Text = CType(_ProductoConversion.NombreCompania, String)

        txtIDProductoOrigen.Text = CType(_ProductoConversion.IDProductoOrigen, String)
        txtNombreProductoOrigen.Text = CType(_ProductoConversion.NombreProductoOrigen, String)

        txtIDProductoDestino.Text = CType(_ProductoConversion.IDProductoDestino, String)
        txtNombreProductoDestino.Text = CType(_ProductoConversion.NombreProductoDestino, String)

        txtPrioridad.Text = CType(_ProductoConversion.Prioridad, String)
        ddlFactorConversion.SelectedValue = CType(_ProductoConversion.FactorConversion, String)
        txtCantidad.Text = CType(_ProductoConversion.Cantidad, String)

    End Sub
    ''' <summary>
    ''' Loads the existing record through SeleccionaProceso. The controls are filled only when Err
    ''' is false; otherwise the error is shown and the fields stay as they were.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ProductoConversion As ProductoConversion_Class

        _ProductoConversion = New ProductoConversion_Class

        _ProductoConversion.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
        _ProductoConversion.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)

        _ProductoConversion.IDProductoOrigen = Page.Request.QueryString.Get("IDProductoOrigen").Trim()
        _ProductoConversion.IDProductoDestino = Page.Request.QueryString.Get("IDProductoDestino").Trim()
        _ProductoConversion.SeleccionaProceso()

        If _ProductoConversion.Err Then
            Common_Class.DisplayError(Me, _ProductoConversion.ErrorStr, False)
        Else
            AsignaControles(_ProductoConversion)

        End If
        _ProductoConversion = Nothing
    End Sub
    ''' <summary>
    ''' Read-only view, used when Detalle=SI. It removes both buttons and locks the editable fields.
    ''' Because it runs after ValidaPermisos, it hides buttons even when the user has permission for
    ''' them.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtPrioridad)
        Common_Class.NoEditable(ddlFactorConversion)
        Common_Class.NoEditable(txtCantidad)
        cmdFechaFin.Visible = False
    End Sub
    ''' <summary>
    ''' Edit mode: the four keys identify the row, so their text boxes are locked and the lookup
    ''' buttons that would change them are hidden.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False

        Common_Class.NoEditable(txtIDProductoOrigen)
        cmdProductoOrigen.Visible = False

        Common_Class.NoEditable(txtIDProductoDestino)

        cmdProductoDestino.Visible = False

        If Page.Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub


    ''' <summary>
    ''' Runs first on every request. A failed base check redirects and ends the request. Otherwise
    ''' Accept is checked with 4 when all four keys are non-"0" and with 2 in any other case, and
    ''' Delete is always checked with 3. A mix of zero and non-zero keys therefore gets the 2 check
    ''' here but is treated as an edit by Actualiza.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As Seguridad_Class

        _Seguridad = New Seguridad_Class
        If Page.IsPostBack Then
            ' On postback a cookie is removed through EliminaCookie before validation.
            _Seguridad.EliminaCookie(Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 82) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Not Page.Request.QueryString.Get("IDBodega") = "0" And _
               Not Page.Request.QueryString.Get("IDCompania") = "0" And _
                    Not Page.Request.QueryString.Get("IDProductoOrigen") = "0" And _
                    Not Page.Request.QueryString.Get("IDProductoDestino") = "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 82, 4)

            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 82, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 82, 3)

        End If
        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Setup happens only on the first request. On postbacks the controls keep the values posted
    ''' back from the form.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            If Not Page.Request.QueryString.Get("IDBodega") = "0" And _
                  Not Page.Request.QueryString.Get("IDCompania") = "0" And _
                  Not Page.Request.QueryString.Get("IDProductoOrigen") = "0" And _
                  Not Page.Request.QueryString.Get("IDProductoDestino") = "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
                ' Exit Sub skips the session company defaults, because in edit mode the company
                ' comes from the loaded record.
                Exit Sub
            End If
            ' In add mode the company is taken from the session values Cia and CiaDesc rather than
            ' entered by the user.
            txtIDCompania.Text = CType(Session("Cia"), String)
            txtNombreCompania.Text = CType(Session("CiaDesc"), String)
        End If

    End Sub

    ''' <summary>
    ''' Add or modify, depending on the query-string keys; see Actualiza.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record whose keys are in the query string.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
