' Serves a web page that adds, edits, views or deletes one purchase-calendar entry, keyed by
' warehouse, company, product division and day. Four query-string values choose the mode: all "0"
' means a new entry, otherwise the page loads that entry with its key fields locked. Page_Load
' checks permissions, fills the combos and then either loads the record through refreshCampos or
' presets the company from the session. The two buttons post back to Actualiza (add or modify) and
' Elimina (delete). Each of these builds a fresh CalendarioCompra_Class, sets its keys, calls one
' operation and then checks its Err flag.
Option Explicit On 
Option Strict On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail

Public Class CalendarioCompra_ABC
    Inherits System.Web.UI.Page

#Region "Windows Form Designer generated code"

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
    ''' Deletes the entry whose keys come only from the query string, so it works only in edit mode.
    ''' A missing or non-numeric ID throws in the conversion before the record is touched.
    ''' </summary>
    Private Sub Elimina()
        Dim _CalendarioCompra As New CalendarioCompra_Class
        _CalendarioCompra.IDBodega = CInt(CLng(Page.Request.QueryString.Get("IDBodega")))
        _CalendarioCompra.IDCompania = CInt(CLng(Page.Request.QueryString.Get("IDCompania")))
        _CalendarioCompra.IDDivisionProducto = CInt(Page.Request.QueryString.Get("IDDivisionProducto"))
        _CalendarioCompra.Dia = Trim(Page.Request.QueryString.Get("Dia"))

        _CalendarioCompra.Elimina()
        ' The record object reports failure through Err and ErrorStr rather than throwing, so
        ' every operation is followed by this check.
        If _CalendarioCompra.Err = True Then
            Common_Class.DisplayError(Me, _CalendarioCompra.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/CalendarioCompra.aspx")
        End If
        _CalendarioCompra = Nothing
    End Sub

    ''' <summary>
    ''' Clears the entry fields after a successful add so another entry can be typed. The company
    ''' boxes are left as they are, so the session company preset in Page_Load carries over.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDDivisionProducto.Text = Nothing
        txtNombreDivisionProducto.Text = Nothing
        ddlDia.SelectedIndex = 0
        txtDiasCalculo.Text = Nothing
        txtFechaInicio.Text = Nothing
        txtFechaFin.Text = CStr(DateTime.Now)
        ddlTipoPromedio.SelectedIndex = 0
        
        ddlTipoCalculo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Copies the calculation settings shared by add and modify. The date range is not read from
    ''' the user: it is rebuilt from DiasCalculo, and the text boxes are overwritten to match.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _CalendarioCompra As CalendarioCompra_Class)

        ' An empty or non-numeric DiasCalculo throws here, before any save is attempted.
        _CalendarioCompra.DiasCalculo = CInt(txtDiasCalculo.Text)
        ' Start date is now minus DiasCalculo days. For example, 30 on the 31st gives the 1st of
        ' the same month, with the current time of day kept.
        txtFechaInicio.Text = CStr(DateAdd(DateInterval.Day, -1 * CInt(txtDiasCalculo.Text), System.DateTime.Now()))
        txtFechaFin.Text = CStr(DateTime.Now)
        _CalendarioCompra.FechaInicio = ConvierteFecha(txtFechaInicio.Text)
        _CalendarioCompra.FechaFin = ConvierteFecha(txtFechaFin.Text)
        _CalendarioCompra.TipoPromedio = ddlTipoPromedio.SelectedValue
        _CalendarioCompra.TipoCalculo = ddlTipoCalculo.SelectedValue
    End Sub

    Private Sub Actualiza()
        Dim _CalendarioCompra As New CalendarioCompra_Class
        AsignaPropiedades(_CalendarioCompra)
        ' Add mode applies only when all four keys are "0". Any other combination takes the
        ' Modifica branch with the query-string keys.
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDDivisionProducto") = "0" And Page.Request.QueryString.Get("Dia") = "0" Then
            ' In add mode the keys come from the form, because the query string holds only zeros.
            _CalendarioCompra.IDBodega = CInt(CLng(txtIDBodega.Text))
            _CalendarioCompra.IDCompania = CInt(CLng(txtIDCompania.Text))
            _CalendarioCompra.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
            _CalendarioCompra.Dia = CStr(ddlDia.SelectedValue).Trim
            _CalendarioCompra.Agrega()
        Else
            _CalendarioCompra.IDBodega = CInt(CLng(Page.Request.QueryString.Get("IDBodega")))
            _CalendarioCompra.IDCompania = CInt(CLng(Page.Request.QueryString.Get("IDCompania")))
            _CalendarioCompra.IDDivisionProducto = CInt(Page.Request.QueryString.Get("IDDivisionProducto"))
            _CalendarioCompra.Dia = Trim(Page.Request.QueryString.Get("Dia"))
            _CalendarioCompra.Modifica()
        End If

        If _CalendarioCompra.Err = True Then
            Common_Class.DisplayError(Me, _CalendarioCompra.ErrorStr)
        ElseIf Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDDivisionProducto") = "0" And Page.Request.QueryString.Get("Dia") = "0" Then
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
            Inicializa()
        Else
            Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
            Response.Redirect("/LORSANIX/Catalogos/CalendarioCompra.aspx")
        End If
        _CalendarioCompra = Nothing
    End Sub


    ''' <summary>
    ''' Fills the form from a loaded record. The combos must already be filled, because BuscaEnCombo
    ''' looks for the stored value among their items.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CalendarioCompra As CalendarioCompra_Class)
        txtIDBodega.Text = CStr(_CalendarioCompra.IDBodega)
        txtNombreBodega.Text = _CalendarioCompra.NombreBodega
        txtIDCompania.Text = CStr(_CalendarioCompra.IDCompania)
        txtNombreCompania.Text = _CalendarioCompra.NombreCompania
        txtIDDivisionProducto.Text = CStr(_CalendarioCompra.IDDivisionProducto)
        txtNombreDivisionProducto.Text = _CalendarioCompra.NombreDivisionProducto
        ddlDia.SelectedIndex = Common_Class.BuscaEnCombo(ddlDia, _CalendarioCompra.Dia)
        txtDiasCalculo.Text = CStr(_CalendarioCompra.DiasCalculo)
        ' Shows dates computed from DiasCalculo and the current time, not stored dates, the same
        ' way AsignaPropiedades builds them on save.
        txtFechaInicio.Text = CStr(DateAdd(DateInterval.Day, -1 * _CalendarioCompra.DiasCalculo, System.DateTime.Now()))
        txtFechaFin.Text = CStr(DateTime.Now)
        ddlTipoPromedio.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoPromedio, _CalendarioCompra.TipoPromedio)
        ddlTipoCalculo.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoCalculo, _CalendarioCompra.TipoCalculo)
       
    End Sub

    Private Sub refreshCampos()
        Dim _CalendarioCompra As New CalendarioCompra_Class
        _CalendarioCompra.IDBodega = CInt(CLng(Page.Request.QueryString.Get("IDBodega")))
        _CalendarioCompra.IDCompania = CInt(CLng(Page.Request.QueryString.Get("IDCompania")))
        _CalendarioCompra.IDDivisionProducto = CInt(Page.Request.QueryString.Get("IDDivisionProducto"))
        _CalendarioCompra.Dia = Trim(Page.Request.QueryString.Get("Dia"))

        ' Loads the record into the same object's properties, which AsignaControles then reads.
        _CalendarioCompra.SeleccionaProceso()
        If _CalendarioCompra.Err = True Then
            Common_Class.DisplayError(Me, _CalendarioCompra.ErrorStr)
        Else
            AsignaControles(_CalendarioCompra)
        End If
        _CalendarioCompra = Nothing
    End Sub
    
    ''' <summary>
    ''' Turns the page into a read-only view by hiding both buttons and locking the calculation
    ''' settings.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtFechaInicio)
        Common_Class.NoEditable(txtFechaFin)
        ddlTipoPromedio.Enabled = False
        ddlTipoCalculo.Enabled = False

    End Sub

    ''' <summary>
    ''' Locks the key fields and hides their lookup buttons in edit mode, because the keys identify
    ''' the record being changed.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDDivisionProducto)
        cmdDivisionProducto.Visible = False
        ddlDia.Enabled = False
        If Page.Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request before anything else. If the base check fails, the user is sent to the
    ''' access-denied page. Otherwise the extra last argument decides whether each button is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        If Me.Page.IsPostBack = True Then
            ' On postbacks the security cookie is removed before validating again.
            _Seguridad.EliminaCookie(Page)
        End If
        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 217) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' This test uses only three of the four keys to choose between the edit and add
            ' permissions for the accept button.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDDivisionProducto") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 217, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 217, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 217, 3)
        End If
        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Combos and defaults are set only on the first request. On postbacks, view state keeps
        ' the user's values, and filling again would reset them.
        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            Common_Class.LlenacomboDia(ddlDia)
            txtFechaFin.Text = CStr(DateTime.Now)
            Common_Class.LlenacomboPeriodo(ddlTipoPromedio)
            Common_Class.LlenacomboTipoConsumo(ddlTipoCalculo)


            ' Edit mode here requires all four keys to be non-zero. The combos are filled before
            ' refreshCampos so its values can be selected.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDDivisionProducto") <> "0" And Page.Request.QueryString.Get("Dia") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()

            Else
                ' For a new entry, the company comes from the session and cannot be chosen on the
                ' page.
                txtIDCompania.Text = CStr(Session("Cia"))
                txtNombreCompania.Text = CStr(Session("CiaDesc"))
                txtFechaFin.Text = CStr(DateTime.Now)
            End If

        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
