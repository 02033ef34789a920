' Web Forms page that adds, edits or deletes one quality-state change record, keyed by warehouse,
' company, origin state and destination state. On first load, Page_Load reads the three keys from
' the query string. When none of them is "0", it loads the record through MuestraCalidad and locks
' the key fields. Otherwise it prefills the warehouse from the current user's first assigned
' warehouse. The Accept button runs Actualiza, which checks for a duplicate key before adding or
' before changing the destination, and the Delete button runs Elimina; both redirect to the
' catalog list on success.
Imports System.Data.SqlClient
Imports System.Security.Principal
Imports Lc = LORSANIX.Common_Class

Public Class CambioCalidad_ABC
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set to -1 only when Actualiza finds a duplicate key; a value of 0 is what lets Actualiza
    ''' show the success message and redirect.
    ''' </summary>
    Public _Err As Double = 0

    Dim _ErrorStr As String


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Elimina()
        Dim danCambioCalidad As New CambioCalidad_Class
        ' The warehouse comes from the query string here, not from the text box, and CLng throws
        ' if the parameter is missing or not numeric.
        danCambioCalidad.IDBodega = CLng(Me.Page.Request.QueryString.Get("IDBodega"))
        danCambioCalidad.IDCompania = CInt(Me.lblCompania.Text)
        danCambioCalidad.IDEstadoCalidadOrigen = CStr(Me.txtIDEstadoCalidadOrigen.Text)
        danCambioCalidad.IDEstadoCalidadDestino = CStr(Me.txtIDEstadoCalidadDestino.Text)

        danCambioCalidad.Elimina()
        If danCambioCalidad.Err Then
            Common_Class.DisplayError(Me, danCambioCalidad.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/CambioCalidad.aspx")
        End If
        danCambioCalidad = Nothing
    End Sub

    ''' <summary>
    ''' Clears the key and movement fields after a duplicate is found; the state name boxes are left
    ''' as they are.
    ''' </summary>
    Private Sub Inicializa()
        Me.txtIDBodega.Text = Nothing
        Me.txtNombreBodega.Text = Nothing
        Me.txtIDEstadoCalidadOrigen.Text = Nothing
        Me.txtIDEstadoCalidadDestino.Text = Nothing
        Me.txtTipoMovimiento.Text = Nothing

    End Sub

    ''' <summary>
    ''' In edit mode the warehouse and origin cannot be changed, because they stay part of the key
    ''' that Modifica locates; the destination stays editable.
    ''' </summary>
    Private Sub InhabilitaModifica()
        Me.cmdBorrar.Disabled = False
        Me.txtIDBodega.ReadOnly = True
        Me.cmdBodega.Visible = False

        Me.txtIDEstadoCalidadOrigen.Enabled = False
        Me.txtNombreEstadoCalidadO.Enabled = False

    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.Page.IsPostBack Then

            Me.lblUsuario.Text = User.Identity.Name
            Me.lblCompania.Text = Session("Cia")
            ' A missing parameter compares as an empty string, so it also counts as not "0" and
            ' leads into edit mode.
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDEstadoCalidadOrigen") <> "0" And Me.Page.Request.QueryString.Get("IDEstadoCalidadDestino") <> "0" Then
                Me.txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
                ' Double quotes are stripped from the state codes before they are shown and used
                ' for the lookup.
                Me.txtIDEstadoCalidadOrigen.Text = Replace(Me.Page.Request.QueryString.Get("IDEstadoCalidadOrigen"), """", "")
                Me.txtIDEstadoCalidadDestino.Text = Replace(Me.Page.Request.QueryString.Get("IDEstadoCalidadDestino"), """", "")
                MuestraCalidad()
                Me.cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
            Else
                _usuarioBodega()
            End If
        End If
    End Sub

    Private Sub MuestraCalidad()
        Dim danCambioCalidad As New CambioCalidad_Class

        danCambioCalidad.IDBodega = CInt(Me.txtIDBodega.Text)
        danCambioCalidad.IDCompania = CLng(Session("Cia"))
        danCambioCalidad.IDEstadoCalidadOrigen = CStr(Me.txtIDEstadoCalidadOrigen.Text)
        danCambioCalidad.IDEstadoCalidadDestino = CStr(Me.txtIDEstadoCalidadDestino.Text)
        ' Origen and Destino keep the loaded origin and destination HTML-encoded, so Actualiza can
        ' decode them later and find the stored row even after the user edits the destination box.
        Me.Origen.Text = Server.HtmlEncode(Me.txtIDEstadoCalidadOrigen.Text)
        Me.Destino.Text = Server.HtmlEncode(Me.txtIDEstadoCalidadDestino.Text)

        danCambioCalidad.SeleccionaProceso()
        Me.txtTipoMovimiento.Text = CStr(danCambioCalidad.TipoMovimiento)
        Me.txtNombreEstadoCalidadO.Text = danCambioCalidad._NombreEdoCalOrigen
        Me.txtNombreEstadoCalidadD.Text = danCambioCalidad._NombreEdoCalDestino
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    Private Sub Actualiza()
        Dim danCambioCalidad As New CambioCalidad_Class
        ' Add mode needs all three values to be exactly "0". A mix such as IDBodega=0 with
        ' non-zero states loads nothing in Page_Load, yet it still goes to the modify branch here.
        If Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDEstadoCalidadOrigen") = "0" And Me.Page.Request.QueryString.Get("IDEstadoCalidadDestino") = "0" Then
            danCambioCalidad.IDBodega = CLng(Me.txtIDBodega.Text)
            danCambioCalidad.IDCompania = CLng(Session("Cia"))
            danCambioCalidad.IDEstadoCalidadOrigen = CStr(Me.txtIDEstadoCalidadOrigen.Text)
            danCambioCalidad.IDEstadoCalidadDestino = CStr(Me.txtIDEstadoCalidadDestino.Text)
            danCambioCalidad.TipoMovimiento = CStr(Me.txtTipoMovimiento.Text)
            ' A count above zero means a row with this full key already exists, so nothing is
            ' added.
            If danCambioCalidad._CuentaPorLlave() > 0 Then
                _Err = -1
                _ErrorStr = "El registro ya existe"
                Common_Class.DisplayMsg(Me, "Información Existente", _ErrorStr)
                Inicializa()
            Else
                danCambioCalidad.Agrega()
            End If

        Else
            danCambioCalidad.IDBodega = CLng(Me.txtIDBodega.Text)
            danCambioCalidad.IDCompania = CLng(Session("Cia"))
            danCambioCalidad.IDEstadoCalidadOrigen = Server.HtmlDecode(Me.Origen.Text)
            danCambioCalidad.IDEstadoCalidadDestino = CStr(Me.txtIDEstadoCalidadDestino.Text)

            ' The duplicate check runs only when the destination changed. For example, if the
            ' loaded destination was B and the box now says C, the key (origin, C) is counted. If
            ' the box still says B, the check is skipped so the record is not rejected against
            ' itself.
            If Me.txtIDEstadoCalidadDestino.Text <> Server.HtmlDecode(Me.Destino.Text) AndAlso danCambioCalidad._CuentaPorLlave() > 0 Then
                _Err = -1
                _ErrorStr = "El registro ya existe"
                Common_Class.DisplayMsg(Me, "Información Existente", _ErrorStr)
                Inicializa()
            Else
                ' Resets the key to the loaded origin and destination so Modifica targets the
                ' stored row; the new destination and movement type travel as arguments instead.
                danCambioCalidad.IDEstadoCalidadOrigen = Server.HtmlDecode(Me.Origen.Text)
                danCambioCalidad.IDEstadoCalidadDestino = Server.HtmlDecode(Me.Destino.Text)
                danCambioCalidad.Modifica(Me.txtIDEstadoCalidadDestino.Text, CStr(Me.txtTipoMovimiento.Text))
            End If
        End If

        ' An error reported by the data class takes precedence over the duplicate flag; when
        ' neither is set, the same query-string test chooses the add or modify message.
        If danCambioCalidad.Err Then
            Common_Class.DisplayError(Me, danCambioCalidad.ErrorStr)
        ElseIf _Err = 0 Then
            If Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDEstadoCalidadOrigen") = "0" And Me.Page.Request.QueryString.Get("IDEstadoCalidadDestino") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Response.Redirect("/LORSANIX/Catalogos/CambioCalidad.aspx")
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/CambioCalidad.aspx")
            End If
        End If
        danCambioCalidad = Nothing
    End Sub

    ''' <summary>
    ''' Fills the warehouse boxes from the first row returned for the current user and leaves them
    ''' unchanged on an error or an empty result. It always returns False, and Page_Load ignores the
    ''' result.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim usuarioActual As String = User.Identity.Name
        Dim dtsBodegas As DataSet

        Dim danBodegaUsuario As New UsuarioBodegaCompania_Class
        danBodegaUsuario.IDUsuario = usuarioActual

        dtsBodegas = danBodegaUsuario.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not danBodegaUsuario.Err Then
            If dtsBodegas.Tables(0).Rows.Count > 0 Then
                Me.txtIDBodega.Text = dtsBodegas.Tables(0).Rows(0)("IDBodega")
                Me.txtNombreBodega.Text = dtsBodegas.Tables(0).Rows(0)("Nombre")
            End If
        End If


        If Not dtsBodegas Is Nothing Then
            dtsBodegas.Dispose()
            dtsBodegas = Nothing
        End If

        Return (False)

    End Function

End Class
