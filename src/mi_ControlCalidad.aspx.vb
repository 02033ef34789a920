' Shows the pallets (sets) of one warehouse and company in a sortable grid, filtered by the form's
' fields, and applies a quality-control change to the rows the user ticks. On the first load,
' Page_Load checks permissions, fills the filters from the query string and binds the grid through
' Recupera and refreshGrid. Clicking cmdControlCalidad first checks each ticked row with
' RevisaCalidad. If any row raises a warning, a confirm window is shown, and a later postback with
' txtConfirma set to "SI" runs RecorreCalidad; otherwise RecorreCalidad runs at once.
' RecorreCalidad chains Calidad calls through one shared transaction object and collects the
' resulting document IDs in ArregloDocumentos for the export interface.
Imports System.Web.UI.WebControls

Imports LORSANIX.General_Module
Imports LORSANIX.Atributos_Module
Imports LORSANIX.ClaseGeneral_Module

Partial Class mi_ControlCalidad
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada al método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Holds the internal movement document IDs produced by Calidad during one RecorreCalidad run,
    ''' at indexes 0 to 999; TotalDocumentos is both the count and the next free index, and it is
    ''' reset to 0 at the start of each run.
    ''' </summary>
    Private ArregloDocumentos(999) As String
    Private TotalDocumentos As Int32

    ''' <summary>
    ''' Sends one internal movement document to the export interface; RecorreCalidad calls it once
    ''' for each collected document after the closing Calidad call succeeds.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim miInterfaz As New Interfaz_Class
        miInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)
    End Sub

    ''' <summary>
    ''' Seeds the editable quantity TextBox in cell 9 (the cell's second control) with the bound
    ''' value shown in cell 8, so that RecorreCalidad and cmdControlCalidad read the full quantity
    ''' unless the user edits it.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim Indice As Int64

        'recorre grid para asignar valores
        For Indice = 0 To DGDatos.Items.Count - 1
            CType(DGDatos.Items(Indice).Cells(9).Controls(1), TextBox).Text = DGDatos.Items(Indice).Cells(8).Text()
        Next
    End Sub

    ''' <summary>
    ''' Rebinds the grid with the current filters and the sort saved in ViewState, defaulting to
    ''' IDConjunto ascending. CLng on the warehouse and company boxes requires numeric text.
    ''' </summary>
    Private Sub refreshGrid()
        Dim dsDatos As DataSet
        Dim miConjunto As New Conjunto_Class

        miConjunto.IDBodega = CLng(txtIDBodega.Text)

        ' In VB a string compared with Nothing is treated as an empty string, so a blank box
        ' leaves that filter unset.
        If txtIDConjunto.Text <> Nothing Then
            miConjunto.IDConjunto = Trim(txtIDConjunto.Text)
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            miConjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            miConjunto.IDProducto = (txtIDProducto.Text).Trim
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, (txtIDProducto.Text).Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDUbicacion.Text <> Nothing Then
            miConjunto.IDUbicacion = txtIDUbicacion.Text
        End If

        If txtLoteInterno.Text <> Nothing Then
            miConjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        If txtIDEdoCalidad.Text <> Nothing Then
            miConjunto.IDEstadoCalidad = Trim(txtIDEdoCalidad.Text)
        End If

        miConjunto.IDCompania = CLng(txtIDCompania.Text)

        If txtLoteFabricante.Text <> Nothing Then
            miConjunto.LoteFabricante = txtLoteFabricante.Text
        End If

        If txtLoteProveedor.Text <> Nothing Then
            miConjunto.LoteProveedor = txtLoteProveedor.Text
        End If

        miConjunto.CampoOrdena = "IDConjunto"
        miConjunto.TipoOrdena = "ASC"
        ' ViewState holds the sort chosen by the sorting overload, so a later filter or apply
        ' keeps the user's column and direction.
        If ViewState("CampoOrdena") IsNot Nothing Then
            miConjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            miConjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        dsDatos = miConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If miConjunto.Err Then
            Common_Class.DisplayError(Me, miConjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            DGDatos.DataBind()

            ' This is a single-line If, so both statements after Else run only when no rows came
            ' back, which clears the grid.
            If DGDatos.Items.Count > 0 Then RecorreGrid() Else DGDatos.DataSource = Nothing : DGDatos.DataBind()
        End If

        miConjunto = Nothing

        ' The DataSet is disposed only after DataBind has already built the grid items from it.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sort handler version of refreshGrid: it maps the clicked expression to a query field,
    ''' toggles the direction and saves both in ViewState before binding with the same filters as
    ''' the parameterless version.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dsDatos As DataSet
        Dim miConjunto As New Conjunto_Class

        Select Case _CampoOrdena
            Case "IDProducto"
                miConjunto.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                miConjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                ' Any expression other than the two mapped ones must equal a column's
                ' SortExpression; otherwise the sort falls back to IDConjunto.
                If EsCampoOrdena(_CampoOrdena) Then
                    miConjunto.CampoOrdena = _CampoOrdena
                Else
                    miConjunto.CampoOrdena = "IDConjunto"
                End If
        End Select

        ' lblSort keeps the raw last-clicked expression. Clicking IDProducto once gives ASC and
        ' stores it; a second click matches and gives DESC while clearing lblSort; a third click
        ' gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            miConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            miConjunto.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = miConjunto.CampoOrdena
        ViewState("TipoOrdena") = miConjunto.TipoOrdena

        miConjunto.IDBodega = CLng(txtIDBodega.Text)

        If txtIDConjunto.Text <> Nothing Then
            miConjunto.IDConjunto = Trim(txtIDConjunto.Text)
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            miConjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            miConjunto.IDProducto = (txtIDProducto.Text).Trim
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, (txtIDProducto.Text).Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDUbicacion.Text <> Nothing Then
            miConjunto.IDUbicacion = txtIDUbicacion.Text
        End If

        If txtLoteInterno.Text <> Nothing Then
            miConjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        If txtIDEdoCalidad.Text <> Nothing Then
            miConjunto.IDEstadoCalidad = Trim(txtIDEdoCalidad.Text)
        End If

        miConjunto.IDCompania = CLng(txtIDCompania.Text)

        dsDatos = miConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If miConjunto.Err Then
            Common_Class.DisplayError(Me, miConjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            DGDatos.DataBind()

            If DGDatos.Items.Count > 0 Then RecorreGrid() Else DGDatos.DataSource = Nothing : DGDatos.DataBind()
        End If

        miConjunto = Nothing

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Uses an ordinal, case-sensitive match against the grid's declared sort expressions; an empty
    ''' or null value returns False.
    ''' </summary>
    Private Function EsCampoOrdena(ByVal _CampoOrdena As String) As Boolean
        If String.IsNullOrEmpty(_CampoOrdena) Then Return False

        For Each Columna As DataGridColumn In DGDatos.Columns
            If String.Equals(Columna.SortExpression, _CampoOrdena, StringComparison.Ordinal) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Clears the quality-control inputs before reloading, so after a successful apply the form
    ''' starts empty. Without a warehouse it stops before loading anything; otherwise it refreshes
    ''' the names, resets the print level to its first item and rebinds the grid.
    ''' </summary>
    Private Sub Recupera()
        txtIDEstadoCalidad.Text = Nothing
        txtNombreEstadoCalidad.Text = Nothing
        txtIDMotivoControlCalidad.Text = Nothing
        txtNombreMotivoControlCalidad.Text = Nothing
        txtObservacion.Text = Nothing
        If txtIDBodega.Text = Nothing Then Exit Sub

        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

        If txtIDProducto.Text.Trim <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, (txtIDProducto.Text).Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        ddlNivelImpresion.SelectedIndex = 0

        refreshGrid()
    End Sub

    ''' <summary>
    ''' Applies quality control to one set using the state, reason, observation and print level from
    ''' the form. The label string, extension and transaction object are passed ByRef, so successive
    ''' calls from RecorreCalidad share them; it returns False after showing the error.
    ''' </summary>
    Private Function Calidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef _CadenaEtiqueta As String, ByRef _Extension As String, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim miControlCalidad As New ControlCalidad_Class

        Dim UsuarioSistema As String = User.Identity.Name
        ' The reason box and the print-level value are converted implicitly to Int32, so
        ' non-numeric text raises a conversion exception.
        Dim IDMotivoControlCalidad As Int32 = txtIDMotivoControlCalidad.Text
        Dim IDEstadoCalidad As String = txtIDEstadoCalidad.Text.Trim.ToUpper
        Dim IDRol As Int32 = Session("Rol")
        ' Apostrophes are removed, and a non-blank observation is cut to its first 200 characters;
        ' for example, 250 characters become 200.
        Dim Observacion As String = BuscaEliminaCadena("'", txtObservacion.Text.Trim)
        Dim NivelImpresion As Int32 = ddlNivelImpresion.SelectedValue

        If txtObservacion.Text.Trim <> Nothing Then
            Observacion = Mid(Observacion, 1, 200)
        End If

        miControlCalidad.ControlCalidadConjunto(_IDConjunto, UsuarioSistema, IDMotivoControlCalidad, IDEstadoCalidad, _Cantidad, IDRol, Observacion, NivelImpresion, _CadenaEtiqueta, _Extension, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If miControlCalidad.IDDocumentoMovimientoInterno <> Nothing Then
            ArregloDocumentos(TotalDocumentos) = miControlCalidad.IDDocumentoMovimientoInterno
            TotalDocumentos += 1
        End If

        If miControlCalidad.Err Then
            Common_Class.DisplayError(Me, miControlCalidad.ErrorStr, False)

            miControlCalidad = Nothing
            Calidad = False
        Else
            miControlCalidad = Nothing
            Calidad = True
        End If
    End Function

    ''' <summary>
    ''' Runs Calidad over the ticked rows as one transaction. With rows A and B ticked, the calls
    ''' are A("SI","NO"), B("NO","NO"), then a closing B("NO","SI"). If a call fails, the loop stops
    ''' and no closing call is made. If no row is ticked, Valido stays False and nothing runs.
    ''' </summary>
    Private Sub RecorreCalidad()
        Dim Indice As Int64

        Dim lngTabla As Int64 = DGDatos.Items.Count
        Dim IDConjunto As String
        Dim Cantidad As Double
        Dim CadenaEtiqueta, Extension As String
        Dim InicioTransaccion As String = "SI"
        Dim FinTransaccion As String = "NO"
        Dim TransaccionDB As Object
        Dim IDDocumentoMovimientoInternoEntrada As String
        Dim Valido As Boolean = False

        'recorre grid para asignar valores
        TotalDocumentos = 0

        For Indice = 0 To lngTabla - 1
            ' The last grid column holds the selection CheckBox as the cell's second control.
            If CType(DGDatos.Items(Indice).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                IDConjunto = DGDatos.Items(Indice).Cells(0).Text
                ' The edited quantity text is converted implicitly to Double.
                Cantidad = CType(DGDatos.Items(Indice).Cells(9).Controls(1), TextBox).Text

                Valido = Calidad(IDConjunto, Cantidad, CadenaEtiqueta, Extension, InicioTransaccion, FinTransaccion, TransaccionDB)

                If Valido Then
                    InicioTransaccion = "NO"
                    FinTransaccion = "NO"
                Else
                    Valido = False
                    Exit For
                End If
            End If
        Next

        ' The closing call reuses the last processed set's ID and quantity, and only it passes
        ' FinTransaccion "SI".
        If Valido Then
            InicioTransaccion = "NO"
            FinTransaccion = "SI"

            Valido = Calidad(IDConjunto, Cantidad, CadenaEtiqueta, Extension, InicioTransaccion, FinTransaccion, TransaccionDB)

            If Valido Then
                ' txtConfirma goes back to "NO" so a later postback does not repeat the apply.
                Recupera()
                txtConfirma.Text = "NO"

                ' Each collected document goes to the interface and is added to a comma-separated
                ' list, such as "D1,D2", for the success message.
                For IndiceDocumento As Int32 = 0 To TotalDocumentos - 1
                    Call Interfaz(ArregloDocumentos(IndiceDocumento))
                    If IDDocumentoMovimientoInternoEntrada = Nothing Then
                        IDDocumentoMovimientoInternoEntrada = ArregloDocumentos(IndiceDocumento)
                    Else
                        IDDocumentoMovimientoInternoEntrada = IDDocumentoMovimientoInternoEntrada & "," & ArregloDocumentos(IndiceDocumento)
                    End If
                Next

                Common_Class.DisplayMsg(Me, "Control de calidad", "Control de calidad completado con exito con el (los) documento(s): " & IDDocumentoMovimientoInternoEntrada, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks the user to confirm; Page_Load runs RecorreCalidad on a postback where txtConfirma
    ''' reads "SI".
    ''' </summary>
    Private Sub ConfirmarCalidad()
        Dim Caption As String = "Confirmar Calidad"
        Dim btn1Caption As String = "Aceptar"
        Dim btn2Caption As String = "Cancelar"
        Dim Mensaje As String = "¿Desea aplicar control de calidad al(los) pallet(s) aun cuando la cantidad(es) de este(os) producto(s) ya esta asignada?"

        Common_Class.confirmWindow(Me, Caption, btn1Caption, btn2Caption, Mensaje)
    End Sub

    ''' <summary>
    ''' Returns True when the check ran without error, and passes the check's result out in
    ''' BanderaAviso; a True flag makes the page ask for confirmation before applying.
    ''' </summary>
    Private Function RevisaCalidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef BanderaAviso As Boolean) As Boolean
        Dim miControlCalidad As New ControlCalidad_Class
        Dim Flag As Boolean

        BanderaAviso = False
        Flag = miControlCalidad.RevisaControlCalidadConjunto(_IDConjunto, _Cantidad)

        If Not miControlCalidad.Err Then
            BanderaAviso = Flag
            RevisaCalidad = True
        Else
            Common_Class.DisplayError(Me, miControlCalidad.ErrorStr, False)
            RevisaCalidad = False
        End If
    End Function

    ''' <summary>
    ''' Fills the print-level dropdown that Calidad reads through SelectedValue.
    ''' </summary>
    Private Sub NivelImpresion()
        Dim miEntidad As New EntidadC_Class(EntidadC_Class.Entidad.NivelImpresionEtiqueta)

        miEntidad.CargaComboDB(ddlNivelImpresion)

        If miEntidad.Err Then
            Common_Class.DisplayError(Me, miEntidad.ErrorStr, False)
        End If

        miEntidad = Nothing
    End Sub

    ''' <summary>
    ''' Takes the company from the session and the filters from the query string. The warehouse
    ''' defaults to 1 when absent, so the block below runs on every first load.
    ''' </summary>
    Private Sub InicializaForma()
        txtConfirma.Text = "NO"

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        If txtIDBodega.Text = Nothing Then txtIDBodega.Text = 1
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjuntoFiltro")
            txtDocumentoIngreso.Text = Page.Request.QueryString.Get("DocumentoIngreso")

            txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, (txtIDProducto.Text).Trim)
            End If
            txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
            txtLoteInterno.Text = Page.Request.QueryString.Get("LoteInterno")
            txtIDEdoCalidad.Text = Page.Request.QueryString.Get("IDEstadoCalidad")

            Recupera()
        End If

        NivelImpresion()
    End Sub

    ''' <summary>
    ''' On a postback it first deletes the cookie through Seguridad, then redirects to the
    ''' invalid-access page when the user and role fail validation.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 12, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            InicializaForma()
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
        Else
            ' This is the path taken after the confirm window, when txtConfirma has been set to
            ' "SI".
            If txtConfirma.Text = "SI" Then
                Call RecorreCalidad()
            End If
        End If

        ' Runs on every request and wires the header checkbox to the client SelectAll function,
        ' passing its ClientID.
        CType(Me.FindControl("chkAsigAll"), System.Web.UI.WebControls.CheckBox).Attributes.Add("onclick", "javascript:SelectAll('" & CType(Me.FindControl("chkAsigAll"), System.Web.UI.WebControls.CheckBox).ClientID() & "')")
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after all data rows, so Items.Count here is the full row count.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString()
        End Select
    End Sub

    ''' <summary>
    ''' Checks the ticked rows one by one and stops at the first error or warning. Existen records
    ''' whether anything was ticked. With no error it either asks for confirmation or applies at
    ''' once; on an error, RevisaCalidad has already shown the message.
    ''' </summary>
    Private Sub cmdControlCalidad_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdControlCalidad.ServerClick
        Dim lngTabla As Int64 = DGDatos.Items.Count
        Dim Indice As Int64
        Dim IDConjunto As String
        Dim Cantidad As Double
        Dim Existen As Boolean = False
        Dim Valido As Boolean = False
        Dim Avisar As Boolean = False

        For Indice = 0 To lngTabla - 1
            If CType(DGDatos.Items(Indice).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                Existen = True

                IDConjunto = DGDatos.Items(Indice).Cells(0).Text
                Cantidad = CType(DGDatos.Items(Indice).Cells(9).Controls(1), TextBox).Text

                Valido = RevisaCalidad(IDConjunto, Cantidad, Avisar)

                If Not Valido Then
                    Exit For
                ElseIf Avisar Then
                    Exit For
                End If
            End If
        Next

        If Existen Then
            If Valido Then
                If Avisar Then
                    Call ConfirmarCalidad()
                Else
                    Call RecorreCalidad()
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, "Control de Calidad", "Seleccionar al menos un pallet", False)
        End If
    End Sub
End Class
