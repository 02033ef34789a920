' Runs a handheld packing workflow on a mobile page. The operator scans one or more master labels
' from a single shipment, picks an outgoing document, scans a packing label, keys in
' "quantity*product" entries that move picked records onto that packing label, and finally closes
' the label. Each step stores its results as per-user variables through VariablesRF_Class (URL,
' FormaActual, the scan list, IDDocumentoSalida, EtiquetaEmpaque and others), so later handlers
' read what earlier ones wrote, and Page_Load or _errorResume can reopen the stored form. The two
' scan handlers first check the stored URL and form with _ValidaForma, and failures write
' lblErrorMsg and show frmError. Packing goes from AceptarCantProducto to EmpaqueProducto, which
' may detour through a confirmation form via ValidaCantidad before records reach state 3, and
' closing moves the whole label to state 4, 5 or 7.
Imports System.Data.SqlClient
Imports System.Security.Principal
Imports System.Data
Imports System.Web

Partial Public Class ra_EmpaqueSurtido21
    Inherits System.Web.UI.MobileControls.MobilePage
    ''' <summary>
    ''' Command shown on each document item. Page_Load rebuilds it on every request, addCommand
    ''' attaches it when the list shows an item's commands, and its name "Seleccionar" is the one
    ''' olDoctoSalida_command acts on.
    ''' </summary>
    Public cmdDoctoSalida As System.Web.UI.MobileControls.ObjectListCommand

    ''' <summary>
    ''' Only the first, non-postback request does routing. Postbacks skip straight to styling and
    ''' leave form changes to the click handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim myVariables As New VariablesRF_Class
        ' Recreated on every request, postbacks included, so addCommand always has an instance to
        ' add.
        cmdDoctoSalida = New System.Web.UI.MobileControls.ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            ' Passing True marks this as the start of the process, so the denial text omits the
            ' extra note about a module left unfinished.
            If ValidaPermisos(True) Then
                ' If the user's stored URL points at another page, the operator is sent back there
                ' so an unfinished process elsewhere is resumed first. An empty value lets this
                ' page take over the session.
                myVariables.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If Not myVariables.Err Then
                    If myVariables.Valor <> Nothing Then
                        If myVariables.Valor <> "/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido2.aspx" Then
                            RedirectToMobilePage(myVariables.Valor)
                        End If
                    End If
                End If
                ' Written after the redirect check so the comparison above sees the previous page.
                ' On later postbacks, _ValidaForma and _errorResume recognise this page by this
                ' value.
                myVariables.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido2.aspx")

                ' A stored FormaActual means a process is already under way, and its form is
                ' reopened. Err from the lookup is taken as no process yet, which leads to the
                ' warehouse check and the search for a label left half packed.
                myVariables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                If Not myVariables.Err Then
                    _ActivaForma(myVariables.Valor)
                Else
                    ' _usuarioBodega also stores IDBodega, which cmdAceptaEtiquetaEmpaque later
                    ' compares against. Storing "Menu" makes a later reopen through _ActivaForma
                    ' return to the menu.
                    If Not _usuarioBodega() Then
                        myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = Me.frmError
                    Else
                        ' When EtiquetaPendiente finds a packing label still in state 3 for this
                        ' user, it has already restored the variables and opened frmSelDatos. The
                        ' fresh scan form is set only when nothing was pending.
                        If Not EtiquetaPendiente() Then
                            myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelEtiquetaMaestra")
                            Me.ActiveForm = Me.frmSelEtiquetaMaestra
                        End If
                    End If
                End If
            Else
                Me.ActiveForm = Me.frmNoAcceso
            End If
        End If

        myVariables = Nothing
        ' Styling is applied to whatever form is active at this point of the request.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

#Region "Seleccion de Etiqueta Maestra"
    ''' <summary>
    ''' Adds one scanned master label to the comma-terminated list in the EtiquetaMaestra variable.
    ''' It first checks, in order, that the label has content pending packing, that a search finds
    ''' its shipment, that the shipment matches the one stored for earlier labels, and that the
    ''' label is not already listed. The form stays on frmSelEtiquetaMaestra so more labels can be
    ''' scanned before cmdContinuar_Click.
    ''' </summary>
    Public Sub cmdAceptaEtiquetaMaestra_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As System.Web.UI.MobileControls.Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim txtEtiquetaMaestra As System.Web.UI.MobileControls.TextBox = Me.PanelSelEtiquetaMaestra.Content.FindControl("txtEtiquetaMaestra")
        Dim myRegistroSurtido As New RegistroSurtido_Class
        Dim myVariables As New VariablesRF_Class
        Dim ds As DataSet
        Dim canRegistros As Long
        Dim EtiquetasMaestras As String
        Dim IDEmbarque As String
        Dim procede As Boolean = True
        Dim Etiquetas As Array
        Dim i As Long = 0


        ' Rejects the click when the stored URL or form says the operator is on a different step,
        ' for example after a browser back. The message was already set by _ValidaForma.
        If _ValidaForma("frmSelEtiquetaMaestra") Then
            'valido que exista sesión
            If IsNumeric(Me.Session("Cia")) Then
                ' Single quotes are stripped from the scanned text before it reaches the data
                ' class.
                myRegistroSurtido.EtiquetaMaestra = txtEtiquetaMaestra.Text.Replace("'", "")
                ' Zero pending rows means there is nothing left on this master label to pack, and
                ' the attempt ends with its own message.
                canRegistros = myRegistroSurtido.CuentaPorCondicion(RegistroSurtido_Class.OpcionCuenta.CuentaPendientesEmpaque)
                If Not myRegistroSurtido.Err Then
                    'valido que contenga de contenido pendiente
                    If canRegistros > 0 Then
                        ds = myRegistroSurtido.SeleccionaBuscaGeneral()
                        If Not myRegistroSurtido.Err Then
                            If ds.Tables(0).Rows.Count > 0 Then
                                ' The first accepted label fixes IDEmbarque for the whole list,
                                ' and later labels must come from that same shipment. Example:
                                ' once a label of shipment 10 is accepted, a label whose first
                                ' search row shows shipment 11 is refused.
                                IDEmbarque = myVariables.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
                                If IDEmbarque <> Nothing Then
                                    'valido que corresponda al mismo embarque
                                    If IDEmbarque.Trim <> ds.Tables(0).Rows(0)("IDEmbarque") Then
                                        procede = False
                                    End If
                                Else
                                    myVariables.Escribe(Me.User.Identity.Name, "IDEmbarque", CType(ds.Tables(0).Rows(0)("IDEmbarque"), String))
                                End If
                                If procede Then
                                    EtiquetasMaestras = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
                                    If Not EtiquetasMaestras = Nothing Then
                                        ' The list always ends with a comma, so Split gives one
                                        ' trailing empty element, and the loop stops at Length - 2
                                        ' to skip it. Example: "A1,B2," splits to "A1", "B2", ""
                                        ' and only the first two are compared with the new scan.
                                        Etiquetas = EtiquetasMaestras.Split(",")
                                        If Etiquetas.Length > 0 Then
                                            For i = 0 To Etiquetas.Length - 2
                                                If Etiquetas(i).ToString.Trim = txtEtiquetaMaestra.Text.Trim Then
                                                    procede = False
                                                End If
                                            Next
                                        End If
                                    End If
                                    If procede Then
                                        ' Appending the label plus a comma keeps the
                                        ' comma-terminated form that every reader of
                                        ' EtiquetaMaestra relies on. Example: "A1," with scan B2
                                        ' becomes "A1,B2,".
                                        myVariables.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", EtiquetasMaestras & txtEtiquetaMaestra.Text.Replace("'", "") & ",")
                                        Me.ActiveForm = Me.frmSelEtiquetaMaestra
                                    Else
                                        lblError.Text = "La etiqueta maestra ya se encuentra seleccionada"
                                        Me.ActiveForm = Me.frmError
                                    End If
                                Else
                                    lblError.Text = "El embarque no corresponde al las demas etiquetas maestras"
                                    Me.ActiveForm = Me.frmError
                                End If
                            Else
                                lblError.Text = "No se pudo encontrar el embarque de la etiqueta maestra"
                                Me.ActiveForm = Me.frmError
                            End If
                        Else
                            lblError.Text = myRegistroSurtido.ErrorStr
                            Me.ActiveForm = Me.frmError
                        End If
                    Else
                        lblError.Text = "La etiqueta maestra no contiene producto para empacar"
                        Me.ActiveForm = Me.frmError
                    End If
                Else
                    lblError.Text = myRegistroSurtido.ErrorStr
                    Me.ActiveForm = Me.frmError
                End If
            Else
                lblError.Text = "La session expiro"
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If


        myRegistroSurtido = Nothing
        ' The textbox is emptied on every outcome so the next scan starts blank.
        txtEtiquetaMaestra.Text = Nothing
        myVariables = Nothing
    End Sub

    ''' <summary>
    ''' Leaving from the first step discards every stored variable of the user and returns to the
    ''' menu.
    ''' </summary>
    Public Sub cmdCancelaEtiquetaMaestra_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _goBack()
    End Sub
#End Region

#Region "Seleccion de Documento de Salida"
    ''' <summary>
    ''' Turns the stored scan list into a quoted SQL list, binds the outgoing documents that cover
    ''' those master labels to the object list, and moves to document selection. Nothing is bound
    ''' when no label was scanned.
    ''' </summary>
    Public Sub cmdContinuar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As System.Web.UI.MobileControls.Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim olDoctoSalida As System.Web.UI.MobileControls.ObjectList = Me.PanelSelDoctoSalida.Content.FindControl("olDoctoSalida")
        Dim myRegistroSurtido As New RegistroSurtido_Class
        Dim myVariables As New VariablesRF_Class
        Dim ds As DataSet
        Dim i As Long = 0
        Dim EtiquetasMaestras As String
        Dim Etiquetas As Array
        Dim EtiquetasStr As String = ""

        EtiquetasMaestras = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        If Not EtiquetasMaestras = Nothing Then

            Etiquetas = EtiquetasMaestras.Split(",")
            If Etiquetas.Length > 0 Then

                ' Builds the quoted list that the queries use in an IN clause, skipping the
                ' trailing empty element and putting a comma only between items. Example: "A1,B2,"
                ' gives 'A1','B2', and "A1," gives 'A1'.
                For i = 0 To Etiquetas.Length - 2
                    EtiquetasStr = EtiquetasStr & "'" & Etiquetas(i).ToString.Trim & "'"
                    If i < Etiquetas.Length - 2 Then
                        EtiquetasStr = EtiquetasStr & ","
                    End If
                Next
            Else
                EtiquetasStr = "'" & EtiquetasMaestras & "'"
            End If


            ' The quoted list, not a single label, is passed through the EtiquetaMaestra property
            ' for this query type.
            myRegistroSurtido.EtiquetaMaestra = EtiquetasStr

            ds = myRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DocumentosSalidaDeEtiquetasMaestras)
            If Not myRegistroSurtido.Err Then
                olDoctoSalida.DataSource = ds
                olDoctoSalida.DataBind()
                ' EtiquetaMaestra keeps the comma-terminated scan list. Each reader builds its own
                ' quoted list from it.
                myVariables.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", EtiquetasMaestras)
                ' FormaActual moves only on success, so after an error the operator can press
                ' continue again from the scan form.
                myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelDoctoSalida")
                Me.ActiveForm = Me.frmSelDoctoSalida
            Else
                lblError.Text = myRegistroSurtido.ErrorStr
                Me.ActiveForm = Me.frmError
            End If
        Else
            lblError.Text = "No se selecciono ninguna etiqueta maestra"
            Me.ActiveForm = Me.frmError
        End If
        myVariables = Nothing
        myRegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Backing out of document selection clears the scan list and the shipment binding, so the next
    ''' first scan may belong to any shipment. Other variables, such as URL, stay stored.
    ''' </summary>
    Public Sub cmdCancelarDoctoSalida_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim myVariables As New VariablesRF_Class


        myVariables.IDUsuario = Me.User.Identity.Name
        myVariables.NombreVariable = "EtiquetaMaestra"
        myVariables.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
        myVariables.NombreVariable = "IDEmbarque"
        myVariables.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

        myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelEtiquetaMaestra")
        Me.ActiveForm = Me.frmSelEtiquetaMaestra
    End Sub

    ''' <summary>
    ''' Handles the list's show-commands event. The command object comes from the cmdDoctoSalida
    ''' field built in Page_Load.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim ItemList As System.Web.UI.MobileControls.ObjectList

        ItemList = Me.PanelSelDoctoSalida.Content.FindControl("olDoctoSalida")
        ItemList.Commands.Add(cmdDoctoSalida)
    End Sub

    ''' <summary>
    ''' Stores the chosen document as IDDocumentoSalida, which the packing and closing queries
    ''' filter on, and moves to the packing-label scan. Commands other than "Seleccionar" change
    ''' nothing.
    ''' </summary>
    Public Sub olDoctoSalida_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim myVariables As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            ' The first field of the selected item is taken, trimmed, as the document id.
            myVariables.Escribe(Me.User.Identity.Name, "IDDocumentoSalida", Trim(e.ListItem(0)))
            myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelEtiquetaEmpaque")
            Me.ActiveForm = Me.frmSelEtiquetaEmpaque
        End If

        myVariables = Nothing
    End Sub
#End Region

#Region "Seleccion de Etiqueta Empaque"
    ''' <summary>
    ''' Accepts a packing label only when it exists, belongs to the warehouse stored by
    ''' _usuarioBodega, and the CuentaEnEmpaque query returns an empty first table for it. It then
    ''' loads the totals, stores EtiquetaEmpaque and opens the data-entry form.
    ''' </summary>
    Public Sub cmdAceptaEtiquetaEmpaque_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As System.Web.UI.MobileControls.Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim txtEtiquetaEmpaque As System.Web.UI.MobileControls.TextBox = Me.PanelSelEtiquetaEmpaque.Content.FindControl("txtEtiquetaEmpaque")
        Dim myEtiquetaEmpaque As New EtiquetaEmpaque_Class
        Dim myRegistroSurtido As New RegistroSurtido_Class
        Dim myVariables As New VariablesRF_Class
        Dim ds As DataSet
        Dim procede As Boolean = False

        If _ValidaForma("frmSelEtiquetaEmpaque") Then
            'valido que exista sesión
            If IsNumeric(Me.Session("Cia")) Then
                ' SeleccionaProceso loads the label by the quote-stripped text, and any Err it
                ' sets is shown as the error.
                myEtiquetaEmpaque.EtiquetaEmpaque = txtEtiquetaEmpaque.Text.Replace("'", "")
                myEtiquetaEmpaque.SeleccionaProceso()
                If Not myEtiquetaEmpaque.Err Then
                    'valido que pertenezca a la misma bodega
                    If myEtiquetaEmpaque.IDBodega = CType(myVariables.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Long) Then
                        ' The packing label is passed through the EtiquetaMaestra property,
                        ' because records moved onto a packing label carry it in that column.
                        myRegistroSurtido.EtiquetaMaestra = txtEtiquetaEmpaque.Text.Replace("'", "")
                        ds = myRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.CuentaEnEmpaque)
                        If Not myRegistroSurtido.Err Then
                            'Valido que la etiqueta maestra no se encuentre ocupada
                            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count = 0 Then
                                procede = True
                            End If
                            If procede Then
                                CargaDatosGenerales()
                                myVariables.Escribe(Me.User.Identity.Name, "EtiquetaEmpaque", txtEtiquetaEmpaque.Text.Replace("'", ""))
                                myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelDatos")
                                Me.ActiveForm = Me.frmSelDatos
                            Else
                                lblError.Text = "La etiqueta de empaque ya se encuentra ocupada"
                                Me.ActiveForm = Me.frmError
                            End If
                        Else
                            lblError.Text = myRegistroSurtido.ErrorStr
                            Me.ActiveForm = Me.frmError
                        End If

                    Else
                        lblError.Text = "La etiqueta de empaque no existe para la bodega"
                        Me.ActiveForm = Me.frmError
                    End If
                Else
                    lblError.Text = myEtiquetaEmpaque.ErrorStr
                    Me.ActiveForm = Me.frmError
                End If
            Else
                lblError.Text = "La session expiro"
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If


        myRegistroSurtido = Nothing
        txtEtiquetaEmpaque.Text = Nothing
        myVariables = Nothing
    End Sub

    Public Sub cmdCancelaEtiquetaEmpaque_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _goBack()
    End Sub

#End Region

#Region "Datos Generales"

    ''' <summary>
    ''' Fills the data-entry header from the stored scan list and packing label, then sums the
    ''' pieces and weight already moved onto the packing label. Weight is quantity times product
    ''' weight, with a missing weight counted as 0. Example: 3 pieces of weight 1.5 plus 2 pieces
    ''' without weight give CANTIDAD 5 and PESO 4.50.
    ''' </summary>
    Public Sub CargaDatosGenerales()
        Dim txtEtiquetaMaestra As System.Web.UI.MobileControls.Label = Me.PanelSelDatos.Content.FindControl("lblEtiquetaMaestra")
        Dim txtEtiquetaEmpaque As System.Web.UI.MobileControls.Label = Me.PanelSelDatos.Content.FindControl("lblEtiquetaEmpaque")
        Dim lblPeso As System.Web.UI.MobileControls.Label = Me.PanelSelDatos.Content.FindControl("lblPeso")
        Dim lblPiezas As System.Web.UI.MobileControls.Label = Me.PanelSelDatos.Content.FindControl("lblPiezas")
        Dim myVariables As New VariablesRF_Class
        Dim myConsultas As New DBNew_Class
        Dim sel As String
        Dim ds As DataSet

        txtEtiquetaMaestra.Text = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        txtEtiquetaEmpaque.Text = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaEmpaque")

        sel = "  SELECT SUM(RS.CANTIDADSURTIDA)CANTIDAD,CAST(SUM(RS.CANTIDADSURTIDA*ISNULL(P.PESO,0))AS NUMERIC(16,2))PESO "
        sel = sel & " FROM REGISTROSURTIDO RS(NOLOCK)"
        sel = sel & "     INNER JOIN PRODUCTO P(NOLOCK)ON P.IDPRODUCTO=RS.IDPRODUCTO AND P.IDCOMPANIA=RS.IDCOMPANIA"
        ' Matches rows whose ETIQUETAMAESTRA is the packing label, which is the column where
        ' EmpaqueProducto writes it. Quotes are doubled for the SQL literal.
        sel = sel & " WHERE RS.ETIQUETAMAESTRA='" & Replace(txtEtiquetaEmpaque.Text, "'", "''") & "'"

        ds = myConsultas.ObtienConsulta(sel)
        ' With no matching rows, SUM still returns one row of NULLs, which ToString turns into
        ' empty text. cmdCerrarEtiquetaEmpaque then sees a non-numeric piece count and refuses to
        ' close.
        If ds.Tables.Count > 0 Then
            If ds.Tables(0).Rows.Count > 0 Then
                lblPeso.Text = ds.Tables(0).Rows(0).Item("PESO").ToString
                lblPiezas.Text = ds.Tables(0).Rows(0).Item("CANTIDAD").ToString
            End If

        End If
        myConsultas.Dispose()
        myVariables = Nothing
    End Sub

    ''' <summary>
    ''' The data form's accept button runs the packing entry.
    ''' </summary>
    Public Sub cmdAceptaDatos_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        AceptarCantProducto()
    End Sub

    ''' <summary>
    ''' Leaving the data form discards all stored variables through _goBack, including the chosen
    ''' document and the packing label.
    ''' </summary>
    Public Sub cmdVista_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _goBack()
    End Sub

#End Region

    ''' <summary>
    ''' Closes the current packing label. It needs a positive piece count on screen, reads the
    ''' state-3 record with the earliest FechaHoraSurtido for the packing label and chosen document,
    ''' works out the label's next state, and updates every record of the label to it through
    ''' EstadoRegistroSurtidoXEtiqueta. On success the operator returns to scanning the next packing
    ''' label for the same document.
    ''' </summary>
    Public Sub cmdCerrarEtiquetaEmpaque_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblError As System.Web.UI.MobileControls.Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim lblPiezas As System.Web.UI.MobileControls.Label = Me.PanelSelDatos.Content.FindControl("lblPiezas")
        Dim txtCargaCamion As System.Web.UI.MobileControls.TextBox = Me.PanelSelDatos.Content.FindControl("txtCargaCamion")
        Dim txtIDEstadoRegistroSurtido As System.Web.UI.MobileControls.TextBox = Me.PanelSelDatos.Content.FindControl("txtIDEstadoRegistroSurtido")
        Dim myVariables As New VariablesRF_Class
        Dim myDetalleEmbarque As DetalleEmbarque_Class
        Dim myRegistroSurtido As RegistroSurtido_Class
        Dim myConsultas As New DBNew_Class
        Dim sel As String
        Dim dt As DataTable
        Dim dr As DataRow
        Dim ErrorStr As String

        ' lblPiezas holds the total computed by CargaDatosGenerales, and empty or zero text ends
        ' with the empty-label message.
        If IsNumeric(lblPiezas.Text) Then


            If CType(lblPiezas.Text, Double) > 0 Then

                ' TOP 1 with ORDER BY FechaHoraSurtido picks the earliest packed record. Its
                ' shipment detail, product and warehouse set the label's state.
                sel = "  SELECT TOP 1 * FROM REGISTROSURTIDO(NOLOCK)WHERE ETIQUETAMAESTRA='" & Replace(myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaEmpaque"), "'", "''") & "'"
                sel = sel & " AND IDESTADOREGISTROSURTIDO=3 AND IDDOCUMENTOSALIDA='" & Replace(myVariables.ObtieneValor(Me.User.Identity.Name, "IDDocumentoSalida"), "'", "''") & "'"
                sel = sel & " ORDER BY FechaHoraSurtido "

                dt = myConsultas.ObtienConsulta(sel).Tables(0)

                If dt.Rows.Count > 0 Then

                    ' The loop body runs at most once, since TOP 1 returns at most one row and the
                    ' body ends with Exit For.
                    For Each dr In dt.Rows

                        ' CargaCamion is fetched from the shipment detail only when the field is
                        ' still empty. A value already filled during packing is reused.
                        If txtCargaCamion.Text = Nothing Then
                            myDetalleEmbarque = New DetalleEmbarque_Class
                            myDetalleEmbarque.IDEmbarque = dr("IDEmbarque").ToString
                            myDetalleEmbarque.IDDetalleEmbarque = CType(dr("IDDetalleEmbarque").ToString, Long)
                            myDetalleEmbarque.SeleccionaProceso()
                            txtCargaCamion.Text = myDetalleEmbarque.CargaCamion
                            myDetalleEmbarque = Nothing
                        End If

                        ' The next state is chosen once per label: 4 when the product's criterion
                        ' has Pesar = "SI", otherwise 5 when CargaCamion is "SI", otherwise 7.
                        ' Example: a product that is not weighed, on a detail with CargaCamion
                        ' "SI", gives 5. A value already in the field skips this, and the stored
                        ' IDEstadoRegistroSurtido is used.
                        If txtIDEstadoRegistroSurtido.Text = Nothing Then
                            Dim myCriterio As New CriterioSurtido_Class
                            myCriterio.IDCompania = CType(Me.Session("Cia"), Long)
                            myCriterio.IDProducto = CType(dr("IDProducto").ToString, String)
                            myCriterio.SeleccionaProceso()
                            If myCriterio.Pesar = "SI" Then
                                myVariables.Escribe(Me.User.Identity.Name, "IDEstadoRegistroSurtido", 4)
                                txtIDEstadoRegistroSurtido.Text = 4
                            ElseIf txtCargaCamion.Text = "SI" Then
                                myVariables.Escribe(Me.User.Identity.Name, "IDEstadoRegistroSurtido", 5)
                                txtIDEstadoRegistroSurtido.Text = 5
                            Else
                                myVariables.Escribe(Me.User.Identity.Name, "IDEstadoRegistroSurtido", 7)
                                txtIDEstadoRegistroSurtido.Text = 7
                            End If
                        End If

                        ' The new state is read back from the stored variable, so it matches
                        ' whatever EmpaqueProducto or the block above last wrote.
                        myRegistroSurtido = New RegistroSurtido_Class
                        myRegistroSurtido.EtiquetaMaestra = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaEmpaque")
                        myRegistroSurtido.IDCompania = CType(Me.Session("Cia"), Long)
                        myRegistroSurtido.IDBodega = CType(dr("IDBodega").ToString, Long)
                        myRegistroSurtido.IDEstadoRegistroSurtido = CType(myVariables.ObtieneValor(Me.User.Identity.Name, "IDEstadoRegistroSurtido"), Integer)
                        myRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.EstadoRegistroSurtidoXEtiqueta)
                        If myRegistroSurtido.Err Then
                            ErrorStr = myRegistroSurtido.ErrorStr
                        Else
                            ' Runs only when the state change succeeded.
                            Call InsertaEtiquetaMaestraCarga(myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaEmpaque"))
                        End If

                        Exit For


                    Next
                Else
                    ErrorStr = "La etiqueta de empaque esta vacia"
                End If
                myConsultas.Dispose()
                myConsultas = Nothing

                myRegistroSurtido = Nothing
                myDetalleEmbarque = Nothing


                ' ErrorStr stays Nothing on success. The operator then returns to the
                ' packing-label scan, with FormaActual set to match.
                If ErrorStr = Nothing Then
                    myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelEtiquetaEmpaque")
                    Me.ActiveForm = Me.frmSelEtiquetaEmpaque
                Else
                    lblError.Text = ErrorStr
                    Me.ActiveForm = Me.frmError
                End If

                myVariables = Nothing

            Else
                lblError.Text = "La etiqueta de empaque esta vacia"
                Me.ActiveForm = Me.frmError
            End If

        Else
            lblError.Text = "La etiqueta de empaque esta vacia"
            Me.ActiveForm = Me.frmError
        End If

    End Sub

    ''' <summary>
    ''' Parses the "quantity*product" entry and applies the company's multiple-packing and fraction
    ''' rules. It then checks that the product is among the state-2 records of the scanned master
    ''' labels for the chosen document, and hands it to EmpaqueProducto. After success,
    ''' EtiquetaPendiente reloads the data form with fresh totals and a blank entry. If
    ''' EmpaqueProducto opened the confirmation form, that form is left showing.
    ''' </summary>
    Private Sub AceptarCantProducto()
        Dim lblError As System.Web.UI.MobileControls.Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtProducto As System.Web.UI.MobileControls.TextBox = PanelSelDatos.Content.FindControl("txtProducto")
        Dim myConsultas As New DBNew_Class
        Dim myCantidad As Object
        Dim sCantidad As String
        Dim sIDProducto As String
        Dim sError As String
        Dim ProductoStr As String
        Dim procede As Boolean
        Dim sel As String
        Dim myVariables As New VariablesRF_Class
        Dim i As Integer
        Dim myConfiguracionCompania As New ConfiguracionCompania_Class
        Dim myProducto As New Producto_Class
        Dim NombreProducto As String
        Dim EtiquetasMaestras As String
        Dim Etiquetas As Array
        Dim EtiquetasStr As String = ""

        ' Same quoted-list construction as cmdContinuar_Click. When no list is stored,
        ' EtiquetasStr stays empty.
        EtiquetasMaestras = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        If Not EtiquetasMaestras = Nothing Then

            Etiquetas = EtiquetasMaestras.Split(",")
            If Etiquetas.Length > 0 Then

                For i = 0 To Etiquetas.Length - 2
                    EtiquetasStr = EtiquetasStr & "'" & Etiquetas(i).ToString.Trim & "'"
                    If i < Etiquetas.Length - 2 Then
                        EtiquetasStr = EtiquetasStr & ","
                    End If
                Next
            Else
                EtiquetasStr = "'" & EtiquetasMaestras & "'"
            End If
        End If

        ' Example: "3*ABC" gives quantity "3" and product "ABC". "ABC" splits into one element, so
        ' the quantity defaults to "1". Parts after a second '*' are ignored.
        myCantidad = txtProducto.Text.Split("*")
        i = UBound(myCantidad)
        If i = 0 Then
            sCantidad = "1"
            sIDProducto = CType(myCantidad(0), String)
        Else
            ' Company configuration is loaded only when a quantity was typed, since the default of
            ' 1 needs no rule check.
            myConfiguracionCompania.IDCompania = CType(Session("Cia"), Long)
            myConfiguracionCompania.SeleccionaProceso()
            If myConfiguracionCompania.Err Then
                sError = myConfiguracionCompania.ErrorStr
            Else
                sCantidad = CType(myCantidad(0), String)
                sIDProducto = CType(myCantidad(1), String)
                If IsNumeric(sCantidad) Then
                    ' Both rules are checked, and when both fail the fraction message overwrites
                    ' the multiple-packing one. Example with both set to "NO": "1.5*ABC" fails the
                    ' fraction rule and "2*ABC" fails the multiple rule.
                    If myConfiguracionCompania.MultipleEmpaque = "NO" And CType(sCantidad, Double) > 1 Then
                        sError = "La compania no tiene permiso para Multiple Empaque"
                    End If
                    If myConfiguracionCompania.EmpacaFraccion = "NO" And _ValidaDecimal(sCantidad) Then
                        sError = "La compania no tiene permiso para empacar fracciones"
                    End If
                Else
                    sError = "La cantidad debe ser numerica."
                End If
            End If
        End If

        ' An empty product code counts as Nothing in this String comparison. So "3*" falls to the
        ' format message unless an earlier error was already set.
        If sIDProducto <> Nothing And sError = Nothing Then
            If IsNumeric(sCantidad) Then
                If CType(sCantidad, Double) > 0 Then


                    ' The value ValidaProducto leaves in NombreProducto is what the next query
                    ' matches on IDPRODUCTO.
                    If myProducto.ValidaProducto(CType(Session("Cia"), Long), sIDProducto, NombreProducto, False) Then
                        sel = "SELECT IDPRODUCTO FROM PRODUCTO(NOLOCK)WHERE IDCOMPANIA=" & Session("Cia")
                        sel = sel & " AND IDPRODUCTO='" & Replace(NombreProducto, "'", "''") & "'"
                        ' Limits the product to those still in state 2 on any scanned master label
                        ' for the chosen document. An empty result means nothing of it is left to
                        ' pack.
                        sel = sel & " AND IDPRODUCTO IN (SELECT IDPRODUCTO FROM REGISTROSURTIDO(NOLOCK)WHERE ETIQUETAMAESTRA IN (" & EtiquetasStr & ")"
                        sel = sel & " AND IDESTADOREGISTROSURTIDO=2 AND IDDOCUMENTOSALIDA='" & Replace(myVariables.ObtieneValor(Me.User.Identity.Name, "IDDocumentoSalida"), "'", "''") & "')"
                        sIDProducto = myConsultas.ObtienePrimerDato(sel)
                        If Trim(sIDProducto) <> Nothing Then
                            'Actualizar informacion de detallesalida
                            If myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaEmpaque") <> Nothing Then
                                ' Rewrites the entry with the resolved product and stores it as
                                ' TxtIDProducto. cmdAceptarConfirmaCantidadMenor puts that text
                                ' back before the packing is re-run.
                                txtProducto.Text = sCantidad.ToString & "*" & sIDProducto
                                myVariables.Escribe(Me.User.Identity.Name, "TxtIDProducto", txtProducto.Text)
                                ' EmpaqueProducto returns Nothing on success and also when it
                                ' stops to show the confirmation form. Any text it returns is
                                ' treated as the error.
                                ProductoStr = EmpaqueProducto(sIDProducto, sCantidad)
                                sError = ProductoStr
                            Else
                                sError = "No se encuentra la etiqueta de empaque"
                            End If
                        Else
                            sError = "El producto no existe en la Etiqueta Maestra"
                        End If
                    Else
                        sError = "El producto no existe"
                    End If
                Else
                    sError = "La cantidad debe ser mayo a 0"
                End If
            Else
                sError = "La cantidad debe ser numerica."
            End If
        Else
            If sError = Nothing Then
                sError = "El formato es incorrecto."
            End If
        End If

        myConfiguracionCompania = Nothing
        myConsultas.Dispose()
        myConsultas = Nothing
        myVariables = Nothing
        myProducto = Nothing

        ' The active form is checked first because a stop for confirmation returns no error text.
        If Me.ActiveForm Is Me.frmConfirmaCantidadMenor Then
            ' The confirmation prompt stays on screen until the operator answers it.
        ElseIf sError = Nothing Then
            Call EtiquetaPendiente()
        Else
            lblError.Text = sError
            Me.ActiveForm = Me.frmError
        End If
    End Sub

#Region "DatosCapturados"

    ''' <summary>
    ''' Looks for any state-3 record of this user in the session's company, meaning a packing label
    ''' left unclosed. If one is found, it restores the scan list, document and packing label from
    ''' it, reloads the totals and opens frmSelDatos. Returns True only when such a record was
    ''' found.
    ''' </summary>
    Private Function EtiquetaPendiente() As Boolean
        Dim txtProducto As System.Web.UI.MobileControls.TextBox = PanelSelDatos.Content.FindControl("txtProducto")
        Dim myConsultas As New DBNew_Class
        Dim dt As DataTable
        Dim dr As DataRow
        Dim sel As String
        Dim myVariables As New VariablesRF_Class

        EtiquetaPendiente = False

        'validar que no exista alguna etiqueta maestra en cadena
        sel = "  SELECT TOP 1 * FROM REGISTROSURTIDO(NOLOCK)"
        ' TOP 1 means at most one pending label is restored, even if the user has several.
        sel = sel & " WHERE IDESTADOREGISTROSURTIDO=3 AND IDUsuario='" & Replace(Me.User.Identity.Name, "'", "''") & "'"
        sel = sel & " AND IDCompania=" & Me.Session("Cia")
        dt = myConsultas.ObtienConsulta(sel).Tables(0)

        If dt.Rows.Count > 0 Then
            For Each dr In dt.Rows


                ' Packed records hold the original master label in EtiquetaEmpaque and the packing
                ' label in EtiquetaMaestra, as EmpaqueProducto writes them, so the columns are
                ' read crosswise here. The restored list holds only that one master label,
                ' comma-terminated.
                myVariables.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", dr("EtiquetaEmpaque").ToString & ",")
                myVariables.Escribe(Me.User.Identity.Name, "IDDocumentoSalida", dr("IDDocumentoSalida").ToString)
                myVariables.Escribe(Me.User.Identity.Name, "EtiquetaEmpaque", dr("EtiquetaMaestra").ToString)
                myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelDatos")

                ' CargaDatosGenerales runs after the variables are written, so the header and
                ' totals reflect the restored label.
                CargaDatosGenerales()
                Me.ActiveForm = Me.frmSelDatos
                txtProducto.Text = Nothing
                EtiquetaPendiente = True
            Next
        End If

        myConsultas.Dispose()
        myConsultas = Nothing
    End Function

    ''' <summary>
    ''' Moves the requested quantity of one product from the scanned master labels' state-2 records
    ''' onto the packing label as state-3 records, largest records first. The last record is split
    ''' when it holds more than is left. Returns Nothing on success or after switching to the
    ''' confirmation form, and error text otherwise. Cantidad is ByRef and is reduced as records are
    ''' consumed.
    ''' </summary>
    Private Function EmpaqueProducto(ByRef IDProducto As String, ByRef Cantidad As Double) As String
        Dim txtCargaCamion As System.Web.UI.MobileControls.TextBox = Me.PanelSelDatos.Content.FindControl("txtCargaCamion")
        Dim txtIDEstadoRegistroSurtido As System.Web.UI.MobileControls.TextBox = Me.PanelSelDatos.Content.FindControl("txtIDEstadoRegistroSurtido")
        Dim sel As String
        Dim myConsultas As New DBNew_Class
        Dim myVariables As New VariablesRF_Class
        Dim myRegistroSurtido As RegistroSurtido_Class
        Dim myRegistroSurtidoEnEmpaque As RegistroSurtido_Class
        Dim myDetalleEmbarque As DetalleEmbarque_Class
        Dim sErrorStr As String
        Dim ds As DataSet
        Dim CantidadEmpacada As Double
        Dim CantidadSurtido As Double
        Dim CantidadRestante As Double = 0
        Dim CantidadEmpacadaAC As Double = 0
        Dim i As Integer = 0
        Dim EtiquetasMaestras As String
        Dim Etiquetas As Array
        Dim EtiquetasStr As String = ""

        EtiquetasMaestras = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        If Not EtiquetasMaestras = Nothing Then

            Etiquetas = EtiquetasMaestras.Split(",")
            If Etiquetas.Length > 0 Then

                For i = 0 To Etiquetas.Length - 2
                    EtiquetasStr = EtiquetasStr & "'" & Etiquetas(i).ToString.Trim & "'"
                    If i < Etiquetas.Length - 2 Then
                        EtiquetasStr = EtiquetasStr & ","
                    End If
                Next
                ' With a single-element split, the quoted list is built from the whole stored
                ' value instead.
                If Etiquetas.Length < 2 Then
                    EtiquetasStr = "'" & EtiquetasMaestras & "'"
                End If
            End If
        End If

        'obtengo lo surtido para validar que no pasen piezas de mas
        sel = "  SELECT ISNULL(SUM(CantidadSurtida),0)Cantidad FROM REGISTROSURTIDO(NOLOCK)WHERE ETIQUETAMAESTRA IN (" & EtiquetasStr & ")"
        sel = sel & " AND IDESTADOREGISTROSURTIDO=2 AND IDPRODUCTO='" & Replace(IDProducto, "'", "''") & "' AND IDDOCUMENTOSALIDA='" & Replace(myVariables.ObtieneValor(Me.User.Identity.Name, "IDDocumentoSalida"), "'", "''") & "'"
        ' The total still in state 2 for this product and document on the scanned labels. Zero
        ' means nothing to pack, and a request above the total is refused. Example: records of 4
        ' and 3 give 7, so a request of 8 fails.
        CantidadSurtido = CType(myConsultas.ObtienePrimerDato(sel), Double)

        If CantidadSurtido > 0 Then
            If CantidadSurtido >= Cantidad Then
                sel = "  SELECT RS.*,CS.CONFIRMAPRODUCTOEMPAQUE FROM REGISTROSURTIDO RS(NOLOCK)"
                sel = sel & "     INNER JOIN DOCUMENTOSALIDA DS(NOLOCK)ON DS.IDDOCUMENTOSALIDA=RS.IDDOCUMENTOSALIDA AND RS.IDCOMPANIA=DS.IDCOMPANIA"
                sel = sel & "     INNER JOIN CONFIGURACIONSURTIDO CS(NOLOCK)ON CS.IDBODEGA=DS.IDBODEGA AND CS.IDCOMPANIA=DS.IDCOMPANIA AND CS.IDTIPOSALIDA=DS.IDTIPOSALIDA"
                sel = sel & " WHERE RS.ETIQUETAMAESTRA IN (" & EtiquetasStr & ")"
                sel = sel & "     AND RS.IDESTADOREGISTROSURTIDO=2 AND RS.IDPRODUCTO='" & Replace(IDProducto, "'", "''") & "' AND RS.IDDOCUMENTOSALIDA='" & Replace(myVariables.ObtieneValor(Me.User.Identity.Name, "IDDocumentoSalida"), "'", "''") & "'"
                ' Largest records come first. Each row also carries CONFIRMAPRODUCTOEMPAQUE from
                ' the surtido configuration of the document's warehouse and output type.
                sel = sel & " ORDER BY RS.CantidadSurtida DESC"


                ds = myConsultas.ObtienConsulta(sel)
                If ds.Tables(0).Rows.Count > 0 Then
                    ' CantidadRestante keeps the requested quantity for the confirmation test,
                    ' while Cantidad itself shrinks in the loop.
                    CantidadRestante = Cantidad
                    For i = 0 To ds.Tables(0).Rows.Count - 1
                        CantidadEmpacada = CType(ds.Tables(0).Rows.Item(i).Item("CantidadSurtida").ToString, Double)

                        ' Confirmation is asked when more is available than requested, or when the
                        ' configuration demands it and no CONFIRMAPRODUCTOEMPAQUE variable is set.
                        ' Either case applies only while ConfirmaDatos reads as Nothing. Example:
                        ' 7 available and 5 requested asks first.
                        If (CantidadSurtido > CantidadRestante Or (ds.Tables(0).Rows.Item(i).Item("CONFIRMAPRODUCTOEMPAQUE").ToString = "SI" And IsNothing(myVariables.ObtieneValor(Me.User.Identity.Name, "CONFIRMAPRODUCTOEMPAQUE")))) And IsNothing(myVariables.ObtieneValor(Me.User.Identity.Name, "ConfirmaDatos")) Then
                            myRegistroSurtidoEnEmpaque = Nothing
                            myRegistroSurtido = Nothing
                            myConsultas.Dispose()
                            myConsultas = Nothing
                            ' The form values and the request are saved to variables because the
                            ' answer arrives on a later postback, when ValidaCantidad reads them
                            ' back.
                            myVariables.Escribe(Me.User.Identity.Name, "CargaCamion", txtCargaCamion.Text)
                            myVariables.Escribe(Me.User.Identity.Name, "IDEstadoRegistroSurtido", txtIDEstadoRegistroSurtido.Text)
                            myVariables.Escribe(Me.User.Identity.Name, "CantidadProducto", CType(Cantidad, String))
                            myVariables.Escribe(Me.User.Identity.Name, "ConfirmaProductoEmpaque", ds.Tables(0).Rows.Item(i).Item("CONFIRMAPRODUCTOEMPAQUE").ToString)
                            myVariables.Escribe(Me.User.Identity.Name, "IDProducto", IDProducto)
                            myVariables.Escribe(Me.User.Identity.Name, "CantidadTotal", CantidadSurtido.ToString)
                            myVariables.Escribe(Me.User.Identity.Name, "Cantidad", Cantidad.ToString)

                            ValidaCantidad()
                            Return Nothing

                        End If

                        myRegistroSurtidoEnEmpaque = New RegistroSurtido_Class
                        myRegistroSurtido = New RegistroSurtido_Class
                        ' CargaCamion and the next state are filled once, from the first record
                        ' processed, and cmdCerrarEtiquetaEmpaque reuses them later.
                        If txtCargaCamion.Text = Nothing Then
                            myDetalleEmbarque = New DetalleEmbarque_Class
                            myDetalleEmbarque.IDEmbarque = ds.Tables(0).Rows.Item(i).Item("IDEmbarque").ToString
                            myDetalleEmbarque.IDDetalleEmbarque = CType(ds.Tables(0).Rows.Item(i).Item("IDDetalleEmbarque").ToString, Long)
                            myDetalleEmbarque.SeleccionaProceso()
                            txtCargaCamion.Text = myDetalleEmbarque.CargaCamion
                            myDetalleEmbarque = Nothing
                        End If

                        If txtIDEstadoRegistroSurtido.Text = Nothing Then
                            Dim myCriterio As New CriterioSurtido_Class
                            myCriterio.IDCompania = CType(Me.Session("Cia"), Long)
                            myCriterio.IDProducto = IDProducto
                            myCriterio.SeleccionaProceso()
                            If myCriterio.Pesar = "SI" Then
                                txtIDEstadoRegistroSurtido.Text = 4
                                myVariables.Escribe(Me.User.Identity.Name, "IDEstadoRegistroSurtido", 4)
                            ElseIf txtCargaCamion.Text = "SI" Then
                                txtIDEstadoRegistroSurtido.Text = 5
                                myVariables.Escribe(Me.User.Identity.Name, "IDEstadoRegistroSurtido", 5)
                            Else
                                txtIDEstadoRegistroSurtido.Text = 7
                                myVariables.Escribe(Me.User.Identity.Name, "IDEstadoRegistroSurtido", 7)
                            End If
                        End If
                        Dim IDConjunto As String = ds.Tables(0).Rows.Item(i).Item("IDConjunto").ToString
                        myRegistroSurtido.IDDocumentoSalida = ds.Tables(0).Rows.Item(i).Item("IDDocumentoSalida").ToString
                        myRegistroSurtido.IDDetalleSalida = CType(ds.Tables(0).Rows.Item(i).Item("IDDetalleSalida").ToString, Long)
                        myRegistroSurtido.IDSubDetalleSalida = CType(ds.Tables(0).Rows.Item(i).Item("IDSubDetalleSalida").ToString, Long)
                        myRegistroSurtido.FechaHoraSurtido = CType(ds.Tables(0).Rows.Item(i).Item("FechaHoraSurtido").ToString, Date)
                        ' Reloads the full record by its key (document, detail, subdetail, pick
                        ' time) so it can be copied or modified as a whole.
                        myRegistroSurtido.SeleccionaProceso()
                        If Not myRegistroSurtido.Err Then

                            ' Worked case, request 5 with records 4 and 3. The 4 is moved whole
                            ' and Cantidad drops to 1. The 3 is larger than 1, so a new state-3
                            ' record of 1 is added and the original is reduced to 2, leaving 2 in
                            ' state 2.
                            If CantidadEmpacada > Cantidad Then

                                'agrega nuevo detalle y modifica el anterior 
                                myRegistroSurtidoEnEmpaque.Copia(myRegistroSurtido)
                                myRegistroSurtidoEnEmpaque.EtiquetaEmpaque = myRegistroSurtido.EtiquetaMaestra
                                myRegistroSurtidoEnEmpaque.EtiquetaMaestra = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaEmpaque")
                                myRegistroSurtidoEnEmpaque.FechaHoraSurtido = Now
                                ' The split-off record takes the remaining request, the current
                                ' time as pick time, the user, state 3 and swapped labels: the
                                ' former master label goes in EtiquetaEmpaque and the packing
                                ' label in EtiquetaMaestra.
                                myRegistroSurtidoEnEmpaque.CantidadSurtida = Cantidad
                                myRegistroSurtidoEnEmpaque.IDUsuario = Me.User.Identity.Name
                                myRegistroSurtidoEnEmpaque.IDEstadoRegistroSurtido = 3
                                myRegistroSurtidoEnEmpaque.Agrega()
                                If Not myRegistroSurtidoEnEmpaque.Err Then
                                    ' The original keeps the rest in state 2, and the loop ends
                                    ' after a split.
                                    myRegistroSurtido.CantidadSurtida = myRegistroSurtido.CantidadSurtida - Cantidad
                                    myRegistroSurtido.Modifica()
                                    If myRegistroSurtido.Err Then
                                        sErrorStr = myRegistroSurtido.ErrorStr
                                    Else
                                        Call AgregaTransConjunto(ds.Tables(0).Rows.Item(i).Item("IDConjunto").ToString, Cantidad, myRegistroSurtido)
                                    End If
                                    Exit For
                                Else
                                    sErrorStr = myRegistroSurtidoEnEmpaque.ErrorStr
                                End If
                            ElseIf CantidadEmpacada <= Cantidad Then
                                ' A record no larger than the request is moved whole by swapping
                                ' its labels and setting state 3. Its full quantity is then logged
                                ' for its conjunto.
                                myRegistroSurtido.EtiquetaEmpaque = myRegistroSurtido.EtiquetaMaestra
                                myRegistroSurtido.EtiquetaMaestra = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaEmpaque")
                                myRegistroSurtido.IDUsuario = Me.User.Identity.Name
                                myRegistroSurtido.IDEstadoRegistroSurtido = 3
                                myRegistroSurtido.CantidadSurtida = CantidadEmpacada
                                myRegistroSurtido.Modifica()
                                Call AgregaTransConjunto(ds.Tables(0).Rows.Item(i).Item("IDConjunto").ToString, CantidadEmpacada, myRegistroSurtido)
                            End If

                            ' Errors from the record object are appended, so text from several
                            ' records can accumulate.
                            sErrorStr &= myRegistroSurtido.ErrorStr

                        Else
                            sErrorStr = myRegistroSurtido.ErrorStr
                            Exit For
                        End If

                        ' Subtracts the record's quantity, and at zero or below the loop stops.
                        Cantidad = Cantidad - CantidadEmpacada
                        If Cantidad <= 0 Then
                            Exit For
                        End If
                        myRegistroSurtidoEnEmpaque = Nothing
                        myRegistroSurtido = Nothing

                    Next
                Else
                    sErrorStr = "La etiqueta maestra no contiene producto para empacar."
                End If
            Else
                sErrorStr = "La cantidad es mayor a la del surtido."
            End If
        Else
            sErrorStr = "Este producto no requiere ser empacado."
        End If
        myRegistroSurtidoEnEmpaque = Nothing
        myRegistroSurtido = Nothing

        myVariables = Nothing
        myConsultas.Dispose()
        myConsultas = Nothing

        Return sErrorStr
    End Function

    ''' <summary>
    ''' Logs the packing of one record on its conjunto. It loads the conjunto by IDConjunto and
    ''' copies it into a new transaction of type 66 with the quantity, the record's document keys
    ''' and the packing label as container. It then points the conjunto's container and master label
    ''' to the packing label and saves it. Always returns True.
    ''' </summary>
    Private Function AgregaTransConjunto(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef _registroSurtido As RegistroSurtido_Class) As Boolean
        Dim myConjunto As New Conjunto_Class
        Dim myTransConjunto As New TransConjunto_Class
        Dim myVariables As New VariablesRF_Class
        Dim myConsultas As New DBNew_Class
        Dim lEtiqueta As String

        lEtiqueta = myVariables.ObtieneValor(Me.User.Identity.Name, "EtiquetaEmpaque")

        'Actualizando la Info en el conjunto virtual
        myConjunto.IDConjunto = _IDConjunto
        myConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        myTransConjunto.CopiaConjunto(myConjunto)
        myTransConjunto.FechaHora = Now
        myTransConjunto.IDUsuario = Me.User.Identity.Name
        myTransConjunto.IDTipoTransaccion = 66
        myTransConjunto.IDRol = 1
        myTransConjunto.Cantidad = _Cantidad
        myTransConjunto.IDDocumentoSalida = _registroSurtido.IDDocumentoSalida
        myTransConjunto.IDDetalleSalida = _registroSurtido.IDDetalleSalida
        myTransConjunto.IDSubdetalleSalida = _registroSurtido.IDSubDetalleSalida
        myTransConjunto.IDContenedor = lEtiqueta
        myConjunto.IDContenedor = lEtiqueta
        myConjunto.EtiquetaMaestra = lEtiqueta
        ' The conjunto is saved before the transaction is added, so its container change stands
        ' even if the transaction fails.
        myConjunto.Modifica()

        myTransConjunto.Agrega()

        ' A failed transaction is recorded in the conjunto's Nota2 with a second save, rather than
        ' returned to the caller.
        If myTransConjunto.Err Then
            myConjunto.Nota2 = "Error Empaque: " & myTransConjunto.ErrorStr
            myConjunto.Modifica()
        End If

        myConjunto = Nothing
        myTransConjunto = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Restores the values EmpaqueProducto saved and decides between re-running the packing and
    ''' asking for confirmation. With ConfirmaDatos set, it stores "" in it and calls
    ''' AceptarCantProducto again with the entry the caller restored. Otherwise it fills the prompt
    ''' and shows frmConfirmaCantidadMenor.
    ''' </summary>
    Private Sub ValidaCantidad()
        Dim txtProducto As System.Web.UI.MobileControls.TextBox = PanelSelDatos.Content.FindControl("txtProducto")
        Dim txtCargaCamion As System.Web.UI.MobileControls.TextBox = PanelSelDatos.Content.FindControl("txtCargaCamion")
        Dim txtIDEstadoRegistroSurtido As System.Web.UI.MobileControls.TextBox = PanelSelDatos.Content.FindControl("txtIDEstadoRegistroSurtido")
        Dim NombreProducto As System.Web.UI.MobileControls.Label = PanelConfirmaCantidadMenor.Content.FindControl("lblConfirmaProductoCantidad")
        Dim myVariables As New VariablesRF_Class
        Dim ConfirmaDatos As String
        Dim CantidadProducto As Double
        Dim CantidadTotal As Double
        Dim Cantidad As Double
        Dim IDProducto As String

        ' Puts back the CargaCamion and state fields so the re-run does not look them up again.
        txtCargaCamion.Text = myVariables.ObtieneValor(Me.User.Identity.Name, "CargaCamion")
        txtIDEstadoRegistroSurtido.Text = myVariables.ObtieneValor(Me.User.Identity.Name, "IDEstadoRegistroSurtido")
        ConfirmaDatos = myVariables.ObtieneValor(Me.User.Identity.Name, "ConfirmaDatos")
        CantidadProducto = myVariables.ObtieneValor(Me.User.Identity.Name, "CantidadProducto")
        CantidadTotal = myVariables.ObtieneValor(Me.User.Identity.Name, "CantidadTotal")
        Cantidad = myVariables.ObtieneValor(Me.User.Identity.Name, "Cantidad")
        IDProducto = myVariables.ObtieneValor(Me.User.Identity.Name, "IDProducto")

        Call CargaDatosGenerales()

        If Not IsNothing(ConfirmaDatos) Then
            myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelDatos")
            Me.ActiveForm = Me.frmSelDatos
            myVariables.Escribe(Me.User.Identity.Name, "ConfirmaDatos", "")
            AceptarCantProducto()
        Else
            If Not IsNothing(CantidadProducto) Then
                ' Partial wording is used when more is available than requested. Example: 7
                ' available and 5 requested gives the "parcialidad" message, while 5 and 5 gives
                ' the plain one.
                If CantidadTotal > Cantidad Then
                    NombreProducto.Text = "Está empacando una parcialidad para el producto: " & ObtieneNombreProducto(IDProducto) & ". ¿Desea proceder?"
                Else
                    NombreProducto.Text = "Está empacando el producto: " & ObtieneNombreProducto(IDProducto) & ". ¿Desea proceder?"
                End If
                ' Only the quantity is placed in the entry here. Accepting puts the full
                ' "quantity*product" text back from TxtIDProducto.
                txtProducto.Text = CantidadProducto
                myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaCantidadMenor")
                Me.ActiveForm = Me.frmConfirmaCantidadMenor
            Else
                myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelDatos")
                Me.ActiveForm = Me.frmSelDatos
            End If
        End If
    End Sub
#End Region

#Region "Funciones para confirmar cantidad a empacar en caso de ser menor"

    ''' <summary>
    ''' Returns the product name for the session's company, used in the confirmation prompt.
    ''' </summary>
    Private Function ObtieneNombreProducto(ByRef IDProducto As String) As String
        Dim ds As DataSet
        Dim myConsultas As New DBNew_Class
        Dim sel As String
        sel = myConsultas.ObtienePrimerDato("SELECT NOMBRE FROM PRODUCTO WHERE IDCOMPANIA=" & Me.Session("Cia") & " AND IDPRODUCTO='" & Replace(IDProducto, "'", "''") & "'")
        myConsultas.Dispose()

        Return sel

    End Function

    ''' <summary>
    ''' Accepting the prompt restores the original entry, sets ConfirmaDatos to "1" and lets
    ''' ValidaCantidad re-run the packing.
    ''' </summary>
    Public Sub cmdAceptarConfirmaCantidadMenor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtProducto As System.Web.UI.MobileControls.TextBox = PanelSelDatos.Content.FindControl("txtProducto")
        Dim myVariables As New VariablesRF_Class

        txtProducto.Text = myVariables.ObtieneValor(Me.User.Identity.Name, "TxtIDProducto")
        myVariables.Escribe(Me.User.Identity.Name, "ConfirmaDatos", "1")
        ValidaCantidad()

        myVariables = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling returns to data entry without packing, and the saved request variables stay
    ''' stored.
    ''' </summary>
    Public Sub cmdCancelaConfirmaCantidadMenor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim myVariables As New VariablesRF_Class

        myVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelDatos")
        Me.ActiveForm = Me.frmSelDatos
    End Sub

#End Region

#Region " Funciones de Navegación"
    ''' <summary>
    ''' Returns True only when the stored URL is this page and the stored FormaActual equals the
    ''' expected form name. Otherwise it sets the out-of-sequence message, and the caller shows
    ''' frmError, whose accept button reopens the stored form.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim myVariables As New VariablesRF_Class
        Dim lblError As System.Web.UI.MobileControls.Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        'valida que venga de la pantalla de selección de código de artículo
        If myVariables.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido2.aspx" Then
            myVariables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla <> myVariables.Valor Then
                lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _ValidaForma = False
            Else
                _ValidaForma = True
            End If

        Else
            lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _ValidaForma = False
        End If

        myVariables = Nothing
    End Function

    ''' <summary>
    ''' Reopens a form by its stored name. "Menu" leaves the process through _goBack, and a name
    ''' with no Case, such as "frmConfirmaCantidadMenor", leaves the active form unchanged.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)

        Select Case NombreForma
            Case "frmSelEtiquetaMaestra"
                Me.ActiveForm = Me.frmSelEtiquetaMaestra
            Case "frmSelDoctoSalida"
                Me.ActiveForm = Me.frmSelDoctoSalida
            Case "frmSelEtiquetaEmpaque"
                Me.ActiveForm = Me.frmSelEtiquetaEmpaque
            Case "frmSelDatos"
                Me.ActiveForm = Me.frmSelDatos
            Case "Menu"
                _goBack()
            Case "frmError"
                Me.ActiveForm = Me.frmError
        End Select
    End Sub

    ''' <summary>
    ''' Deletes all of the user's stored variables, ending any process in progress, before
    ''' redirecting to the menu.
    ''' </summary>
    Private Sub _goBack()
        Dim myVariables As New VariablesRF_Class

        myVariables.IDUsuario = Me.User.Identity.Name
        myVariables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")

    End Sub
#End Region

#Region "Validaciones"

    ''' <summary>
    ''' Checks the user's session role against fixed module arguments with Seguridad_Class and
    ''' records SI or NO in PermisoModulo. The longer message naming the role and user is added only
    ''' when InicioProceso is False.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Permiso As New Seguridad_Class
        Dim lblMsgAcceso As System.Web.UI.MobileControls.Label = Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim myVariables As New VariablesRF_Class

        ValidaPermisos = False

        If Not Permiso.Valida(Me.User.Identity.Name, CType(Me.Session("Rol"), Integer), 1, 8, 26, 5) Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblMsgAcceso.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            myVariables.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            myVariables.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            ValidaPermisos = True
        End If

        myVariables = Nothing
    End Function

    ''' <summary>
    ''' Succeeds only when the user has exactly one warehouse row. That warehouse is stored as
    ''' IDBodega, and the role is synced between the session and the stored IDRol variable, in
    ''' whichever direction has a value. Any other row count, a lookup error or a failed read of the
    ''' stored role fails with a message in lblErrorMsg.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblError As System.Web.UI.MobileControls.Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim usuario As String = Me.User.Identity.Name
        Dim idBodega As Long = Nothing                      'Código de la bodega
        Dim result As Boolean = True                        'Resultado de las acciones
        Dim usuBodega As UsuarioBodegaCompania_Class        'Objeto
        Dim dsUsBodega As DataSet
        Dim Variables As New VariablesRF_Class              'Objeto para registrar las variables

        lblError.Text = Nothing
        usuBodega = New UsuarioBodegaCompania_Class

        usuBodega.IDUsuario = usuario
        dsUsBodega = usuBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not usuBodega.Err Then
            If dsUsBodega.Tables(0).Rows.Count = 1 Then
                idBodega = CType(dsUsBodega.Tables(0).Rows(0).Item("IDBodega"), Long)
                Variables.Escribe(Me.User.Identity.Name, "IDBodega", idBodega.ToString)
                ' With no role in the session, it is read back from the stored variable. With one,
                ' it is written out so a later request without a session role can read it here.
                If Me.Session("Rol") = Nothing Then
                    Variables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not Variables.Err Then
                        Me.Session("Rol") = CType(Variables.Valor, Long)
                    Else
                        result = False
                    End If
                Else
                    Variables.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If
                If Not result Then
                    lblError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                result = False
                lblError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            result = False
            lblError.Text = usuBodega.ErrorStr
        End If

        usuBodega = Nothing
        Variables = Nothing
        If Not dsUsBodega Is Nothing Then
            dsUsBodega.Dispose()
            dsUsBodega = Nothing
        End If

        Return result
    End Function
#End Region

    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    ''' <summary>
    ''' A numeric role means the session still holds a role, so the operator goes to the menu.
    ''' Otherwise the operator goes to the time-out page.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If IsNumeric(Session("Rol")) Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Recovery after an error. The stored form is reopened when the stored URL is this page, and
    ''' otherwise the operator is sent to the stored URL.
    ''' </summary>
    Private Sub _errorResume()
        Dim myVariables As New VariablesRF_Class
        Dim PaginaAnt As String

        PaginaAnt = myVariables.ObtieneValor(Me.User.Identity.Name, "URL")
        If PaginaAnt = "/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido2.aspx" Then
            myVariables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(myVariables.Valor)
        Else
            RedirectToMobilePage(PaginaAnt)
        End If

        myVariables = Nothing
    End Sub

    ''' <summary>
    ''' True only for a numeric string with a part after a '.'. Example: "2.5" gives True and "3"
    ''' gives False, while "3.0" also gives True because only the text is compared.
    ''' </summary>
    Private Function _ValidaDecimal(ByVal _numero As String) As Boolean
        If IsNumeric(_numero) Then
            If _numero.Split(".")(0).ToString.Trim = _numero Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function
End Class
