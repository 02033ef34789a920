''' <summary>
''' Lets a user filter warehouse locations by warehouse, hierarchy levels and status codes, showing
''' the name of each entered code and the matching rows in a grid. Every request first passes a
''' permission check in Page_Load. The filter button runs AplicaFiltro, which fills in the names and
''' checks the warehouse rules, then calls refreshGrid only if no message was raised. refreshGrid
''' queries Ubicacion_Class, and when rows come back VisualizaBodega sets the visibility of the
''' first two columns. Conversion failures from the ID boxes surface in the button handler as a
''' single numeric-filter message.
''' </summary>
Public Class alm_Ubicacion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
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
    ''' Columns 0 and 1 are hidden while a warehouse filter is entered and shown otherwise; this is
    ''' only called when the search returned rows, so after an empty search the visibility stays as
    ''' the previous search left it.
    ''' </summary>
    Private Sub VisualizaBodega()
        If Me.txtIDBodega.Text <> Nothing Then
            DGDatos.Columns(0).Visible = False
            DGDatos.Columns(1).Visible = False
        Else
            DGDatos.Columns(0).Visible = True
            DGDatos.Columns(1).Visible = True
        End If
    End Sub

    Private Sub refreshGrid()
        Dim pLotificacion As New Ubicacion_Class

        ' The grid is cleared before any conversion or query, so a throw or a query error leaves
        ' it empty rather than showing the previous results.
        Me.DGDatos.DataSource = Nothing
        Me.DGDatos.DataBind()


        ' A blank field leaves that filter unset. Non-numeric text makes CLng or CInt throw, and
        ' cmdAplicaFiltro_ServerClick reports it.
        If Trim(Me.txtIDBodega.Text) <> Nothing Then pLotificacion.IDBodega = CLng(Me.txtIDBodega.Text)
        If Me.txtIDNave.Text <> Nothing Then pLotificacion.IDNave = CInt(Me.txtIDNave.Text)
        If Me.txtIDArea.Text <> Nothing Then pLotificacion.IDArea = CInt(Me.txtIDArea.Text)
        If Me.txtIDSector.Text <> Nothing Then pLotificacion.IDSector = CInt(Me.txtIDSector.Text)
        If Me.txtIDPasillo.Text <> Nothing Then pLotificacion.IDPasillo = Trim(Me.txtIDPasillo.Text)
        If Me.txtIDLado.Text <> Nothing Then pLotificacion.IDLado = CInt(Me.txtIDLado.Text)
        If Me.txtIDUbicacion.Text <> Nothing Then pLotificacion.IDUbicacion = CLng(Me.txtIDUbicacion.Text)
        If Me.txtIDBloqueo.Text <> Nothing Then pLotificacion.IDBloqueo = CInt(Me.txtIDBloqueo.Text)
        If Me.txtIDEstadoUbicacion.Text <> Nothing Then pLotificacion.IDEstadoUbicacion = CInt(Me.txtIDEstadoUbicacion.Text)
        If Me.txtIDUsoUbicacion.Text <> Nothing Then pLotificacion.IDUsoUbicacion = CInt(Me.txtIDUsoUbicacion.Text)
        If Me.txtIDTipoUbicacion.Text <> Nothing Then pLotificacion.IDTipoUbicacion = CInt(Me.txtIDTipoUbicacion.Text)

        ' Company and user are always sent, whatever filters are blank; the company comes from the
        ' session value set at login.
        pLotificacion.IDCompania = CInt(Session("Cia")) : pLotificacion.IDUsuario = User.Identity.Name
        Me.DGDatos.DataSource = pLotificacion.SeleccionaBuscaGeneral
        ' Err is read after SeleccionaBuscaGeneral; on error the grid stays unbound from the
        ' clearing above.
        If pLotificacion.Err Then
            Common_Class.DisplayError(Me, pLotificacion.ErrorStr)
        Else
            Me.DGDatos.DataBind()
            ' With zero rows the grid is rebound with no source, and VisualizaBodega is skipped.
            If Me.DGDatos.Items.Count > 0 Then
                VisualizaBodega()
            Else
                Me.DGDatos.DataSource = Nothing
                Me.DGDatos.DataBind()
            End If
        End If
        Me.lblTimeStamp.Text = Now.ToString
    End Sub

    Private Sub AplicaFiltro()
        Dim mensaje As String

        If Trim(Me.txtIDBodega.Text) <> Nothing Then
            ' A Nothing result from ValidaPermisoBodega means access is allowed; only then is the
            ' warehouse name looked up, and otherwise the message blocks the grid refresh further
            ' down.
            mensaje = ValidaPermisoBodega(CLng(Me.txtIDBodega.Text), CLng(Me.Session("Cia")), User.Identity.Name)
            If mensaje = Nothing Then
                Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))
            End If
        Else : mensaje = Nothing : Me.txtNombreBodega.Text = Nothing
        End If

        ' Any of nave, area, sector or pasillo needs a warehouse because their lookups are keyed
        ' by the whole chain above them; without one the message is set and every one of these
        ' lookups is skipped.
        If (Me.txtIDNave.Text <> Nothing Or Me.txtIDArea.Text <> Nothing) Or (Me.txtIDSector.Text <> Nothing Or Me.txtIDPasillo.Text <> Nothing) Then
            If Trim(Me.txtIDBodega.Text) <> Nothing Then

                'NAVE:
                If Me.txtIDNave.Text <> Nothing Then
                    Me.txtNombreNave.Text = Nave_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(Me.txtIDNave.Text))
                Else : Me.txtNombreNave.Text = Nothing
                End If

                'AREA:
                If Me.txtIDArea.Text <> Nothing Then
                    ' Each lower level is looked up by its parents' IDs, so the area name depends
                    ' on the warehouse, the nave box (passed through SSi) and the area ID
                    ' together.
                    Me.txtNombreArea.Text = Area_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(SSi(Me.txtIDNave.Text, Nothing, Me.txtIDNave.Text)), CLng(Me.txtIDArea.Text))
                Else : Me.txtNombreArea.Text = Nothing
                End If

                'SECTOR:
                If Me.txtIDSector.Text <> Nothing Then
                    Me.txtNombreSector.Text = Sector_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(SSi(Me.txtIDNave.Text, Nothing, Me.txtIDNave.Text)), CLng(SSi(Me.txtIDArea.Text, Nothing, Me.txtIDArea.Text)), CLng(Me.txtIDSector.Text))
                Else : Me.txtNombreSector.Text = Nothing
                End If

                'PASILLO:
                If Me.txtIDPasillo.Text <> Nothing Then
                    Me.txtNombrePasillo.Text = Pasillo_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(SSi(Me.txtIDNave.Text, Nothing, Me.txtIDNave.Text)), CLng(SSi(Me.txtIDArea.Text, Nothing, Me.txtIDArea.Text)), CLng(SSi(Me.txtIDSector.Text, Nothing, Me.txtIDSector.Text)), Me.txtIDPasillo.Text.Trim)
                Else
                    Me.txtNombrePasillo.Text = Nothing
                End If

            Else
                mensaje = "Para los filtros nave, area, sector, pasillo se debe especificar una bodega"
            End If
        End If

        'BLOQUEO:
        If Me.txtIDBloqueo.Text <> Nothing Then
            ' These code lookups run even when a message was raised, so their names refresh while
            ' the grid stays empty.
            Me.txtNombreBloqueo.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDBloqueo.Text), EntidadABC_Class.Entidad.Bloqueo)
        Else
            Me.txtNombreBloqueo.Text = Nothing
        End If

        'ESTADO UBICACION:
        If Me.txtIDEstadoUbicacion.Text <> Nothing Then
            Me.txtNombreEstadoUbicacion.Text = EntidadC_Class.readIndex(CInt(Me.txtIDEstadoUbicacion.Text), EntidadC_Class.Entidad.EstadoUbicacion)
        Else
            Me.txtNombreEstadoUbicacion.Text = Nothing
        End If

        'USO UBICACION:
        If Me.txtIDUsoUbicacion.Text <> Nothing Then
            Me.txtNombreUsoUbicacion.Text = EntidadC_Class.readIndex(CInt(Me.txtIDUsoUbicacion.Text), EntidadC_Class.Entidad.UsoUbicacion)
        Else
            Me.txtNombreUsoUbicacion.Text = Nothing
        End If

        'TIPO UBICACION:
        If Me.txtIDTipoUbicacion.Text <> Nothing Then
            Me.txtNombreTipoUbicacion.Text = EntidadC_Class.readIndex(CInt(Me.txtIDTipoUbicacion.Text), EntidadC_Class.Entidad.TipoUbicacion)
        Else
            Me.txtNombreTipoUbicacion.Text = Nothing
        End If


        ' The grid is refreshed only when neither the warehouse permission check nor the warehouse
        ' requirement produced a message.
        If mensaje = Nothing Then
            refreshGrid()
        Else
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
            Common_Class.DisplayError(Me, mensaje)
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim sPerfil As New Seguridad_Class
        ' On postback the cookie is removed before Valida runs, so each postback is checked again.
        If Page.IsPostBack Then sPerfil.EliminaCookie(Page)
        ' A failed check redirects to the invalid-access page, which ends this request before
        ' Page_Load fills any field.
        If Not sPerfil.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 12) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        sPerfil = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' The permission check runs on every request, first-time loads and postbacks alike, before
        ' any field is touched.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            Me.txtIDCompania.Text = CStr(Session("Cia"))
            Me.txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Try
            ' For example, "abc" in the nave box makes CInt throw InvalidCastException, and
            ' "99999999999" overflows CInt; both are reported as one message with an empty grid,
            ' while any other exception propagates.
            AplicaFiltro()
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
            Common_Class.DisplayError(Me, "Los filtros de ID deben ser numéricos")
        End Try
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                ' The footer is bound after every data row, so Items.Count holds the number of
                ' rows shown; with 25 rows the footer reads "Registros:" and "25".
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
