Option Strict On
Option Explicit On

Partial Class bit_BitacoraWebService
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs before the IsPostBack check, so every postback is authorised again before any event
        ' handler fires.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            _usuarioBodega()
            refreshGrid()
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If
        ' If Session("Rol") is missing, CInt turns Nothing into 0 and that role is passed on.
        If Not _Seguridad.Valida(User.Identity.Name, _
                                 CInt(Me.Session("Rol")), _
                                 1, _
                                 4, _
                                 44) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Any date filter comes in through _BitacoraInterfaz; without it a new instance is built and
    ''' the whole log is listed.
    ''' </summary>
    Private Sub refreshGrid(Optional ByRef _RangoFechas As Boolean = Nothing, _
                            Optional ByRef _BitacoraInterfaz As BitacoraWebService_Class = Nothing)
        Dim _Datos As DataSet

        If _BitacoraInterfaz Is Nothing Then _BitacoraInterfaz = New BitacoraWebService_Class

        ' These are set after the caller's values, so interface type and sort order always
        ' override whatever was passed in.
        _BitacoraInterfaz.IDTipoInterfaz = 4 'Ordenes a Entradas
        _BitacoraInterfaz.CampoOrdena = "FechaHora"
        _BitacoraInterfaz.TipoOrdena = "Desc"

        _Datos = _BitacoraInterfaz.Selecciona
        ' DataBind uses the grid's current CurrentPageIndex and AllowPaging, so handlers must
        ' change those before calling here.
        DGDatos.DataSource = _Datos : DGDatos.DataBind()
        _Datos = Nothing
    End Sub

    Private Sub VerificaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        ' In VB, comparing a string with Nothing also matches "", so two empty boxes mean no date
        ' filter.
        If txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
            'Verifica si no se quiere filtrar por fecha
            refreshGrid()
        Else
            ' With only one box filled, ValidaFechas reports which date is missing.
            ValidaFechas()
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and only the first failure is shown. The grid is not rebound on
    ''' failure, so it keeps its previous rows.
    ''' </summary>
    Private Sub ValidaFechas()

        '    ------------------------------------------------------------------------------------------------------
        ' DESC - OBJETIVO: Verificar que las fechas introducidas sean válidas y agregar en el caso de que la fecha inicial
        '                  sea menor a la fecha final, la hora 00:00:00 para la fecha inicial y 23:59:59 para la fecha final
        '    ------------------------------------------------------------------------------------------------------

        Dim _fechaInicial As DateTime
        Dim _fechaFinal As DateTime
        Dim _BitacoraInterfaz As BitacoraWebService_Class

        Dim _ValidaInicio As Boolean = True
        Dim _ValidaFin As Boolean = True

        _BitacoraInterfaz = New BitacoraWebService_Class

        If txtFechaInicial.Text <> Nothing Then
            'Verifica si se esta filtrando por fecha
            If txtFechaFinal.Text <> Nothing Then
                'Verifica si la fecha final esta en Nulo o en Vacio
                If txtFechaInicial.Text <> Nothing Then
                    'Verifica si la fecha de inicio está en Nulo o en Vacio
                    _ValidaInicio = ValidaFecha(txtFechaInicial.Text.Trim)
                End If

                If txtFechaFinal.Text <> Nothing Then
                    'Verifica si la fecha de fin está en Nulo o en Vacio
                    _ValidaFin = ValidaFecha(txtFechaFinal.Text.Trim)
                End If

                If _ValidaInicio Then
                    If _ValidaFin Then
                        ' The same day in both boxes gives 00:00:00 to 23:59:59 of that day, so
                        ' the whole day is included.
                        _fechaInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
                        _fechaFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)

                        ' Equal dates are accepted.
                        If _fechaInicial <= _fechaFinal Then
                            'Define los filtros de fecha de inicio y fecha de fin
                            _BitacoraInterfaz.FechaFinal = _fechaFinal
                            _BitacoraInterfaz.FechaInicial = _fechaInicial
                            refreshGrid(True, _BitacoraInterfaz)
                        Else
                            Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                        End If
                    Else
                        Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
                End If
            Else
                Common_Class.DisplayError(Me, "No se ha especificado la fecha final", False)
            End If
        Else
            Common_Class.DisplayError(Me, "No se ha especificado la fecha inicial", False)
        End If

        _BitacoraInterfaz = Nothing
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        '    ------------------------------------------------------------------------------------------------------
        ' DESC -  OBJETIVO: Atiende el evento de cambio de página del DataGrid.
        '    -----------------------------------------------------------------------------------------------------

        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' The filter is applied again so the new page comes from the same filtered rows. Keep this
        ' in step with VerificaFiltro.
        If txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
            'Verifica si no se quiere filtrar por fecha
            refreshGrid()
        Else
            ValidaFechas()
        End If
    End Sub

    Private Function _usuarioBodega() As Boolean

        '    -----------------------------------------------------------------------------------------------------
        ' DESC -  OBJETIVO: Obtiene al usuario registrado a la bodega correspondiente.
        '    ----------------------------------------------------------------------------------------------------
        Dim _Data As System.Data.DataSet
        Dim _IDUsuario As String

        _IDUsuario = User.Identity.Name
        Dim _UsuarioBodegaCls As New UsuarioBodegaCompania_Class
        _UsuarioBodegaCls.IDUsuario = _IDUsuario
        _Data = _UsuarioBodegaCls.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not _UsuarioBodegaCls.Err Then
            ' With no row the boxes stay empty. With several rows only the first is shown.
            If _Data.Tables(0).Rows.Count > 0 Then
                txtIDBodega.Text = CStr(_Data.Tables(0).Rows(0).Item("IDBodega"))
                txtNombreBodega.Text = CStr(_Data.Tables(0).Rows(0).Item("Nombre"))
            End If
        End If
        If _Data IsNot Nothing Then
            _Data.Dispose()
            _Data = Nothing
        End If
    End Function

    Protected Sub BtnAplicaFiltro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAplicaFiltro.Click
        DGDatos.CurrentPageIndex = 0
        VerificaFiltro()
    End Sub

    Protected Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' Rebinding is needed here because an AllowPaging change only shows on the next DataBind.
        If txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
            'Verifica si no se quiere filtrar por fecha
            refreshGrid()
        Else
            ValidaFechas()
        End If
    End Sub
End Class
