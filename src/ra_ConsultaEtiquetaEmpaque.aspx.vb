' Runs a step-by-step packing-label check for a shipment and keeps each user's progress in
' VariablesRF_Class records, so a reload resumes the same step. Page_Load checks permissions,
' sends the user back to any other page they left unfinished, loads warehouse, company and role,
' and then shows the stored panel. The user enters a shipment and then scans labels. Each valid
' scan is stored as a numbered "Empaque" variable, and the list is redrawn without the scanned
' labels. Closing builds a text packing list from the scanned and unscanned labels, hands it to
' GeneraEtiqueta_Class, and then clears the user's variables and returns to the menu.
Imports System.Data
Partial Class ra_ConsultaEtiquetaEmpaque
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Reads the user's stored shipment and queries its labels, using the quoted list of scanned
    ''' labels as the filter. Returns Nothing when the query reports an error. Its rows form the
    ''' first section of the packing list, under the verified heading.
    ''' </summary>
    Private Function _EmpaquesSinExcluir() As System.Data.DataSet
        Dim EtiquetaEmpaque As New EtiquetaEmpaque_Class
        Dim dtsEmpaquesSinExcluir As DataSet
        Dim VariablesRF As New VariablesRF_Class

        EtiquetaEmpaque.IDEmbarque = VariablesRF.ObtieneValor(User.Identity.Name, "IDEmbarque")
        EtiquetaEmpaque.EtiquetaEmpaque = _ObtieneEmpaquesRegistrados()
        dtsEmpaquesSinExcluir = EtiquetaEmpaque.Selecciona(EtiquetaEmpaque_Class.TipoConsulta.PorIDEmbarqueSinExcluirEmpaques)
        If Not EtiquetaEmpaque.Err Then
            Return dtsEmpaquesSinExcluir
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Takes the same inputs as _EmpaquesSinExcluir but uses the excluding query type. Its rows are
    ''' the labels still to scan, used both to redraw the list after each scan and for the
    ''' not-verified section.
    ''' </summary>
    Private Function _EmpaquesExluyendo() As System.Data.DataSet
        Dim EtiquetaEmpaque As New EtiquetaEmpaque_Class
        Dim dtsEtiquetaEmpaque As DataSet
        Dim VariablesRF As New VariablesRF_Class

        EtiquetaEmpaque.IDEmbarque = VariablesRF.ObtieneValor(User.Identity.Name, "IDEmbarque")
        EtiquetaEmpaque.EtiquetaEmpaque = _ObtieneEmpaquesRegistrados()
        dtsEtiquetaEmpaque = EtiquetaEmpaque.Selecciona(EtiquetaEmpaque_Class.TipoConsulta.PorIDEmbarqueExcluyendoEmpaques)
        If Not EtiquetaEmpaque.Err Then
            Return dtsEtiquetaEmpaque
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Searches the user's variables whose NombreVariable matches "Empaque", which is where
    ''' cmdAceptarEtiquetaEmpaque_Click stores each scanned label.
    ''' </summary>
    Private Function _EmpaquesRegistrados() As System.Data.DataSet
        Dim VariablesRF As New VariablesRF_Class With {.IDUsuario = User.Identity.Name, .ValorBusca = "Empaque", .CampoBusca = "NombreVariable"}

        Return VariablesRF.SeleccionaBusca
    End Function
    ''' <summary>
    ''' Joins the Valor column of the scanned-label rows into a quoted, comma-separated list and
    ''' doubles any embedded single quote. For values A1 and O'B the result is 'A1','O''B'. With no
    ''' rows, StringSalida is never assigned, so Nothing is returned.
    ''' </summary>
    Private Function _ObtieneEmpaquesRegistrados() As String
        Dim StringSalida As String
        Dim dtsEmpaquesRegistrados As DataSet = _EmpaquesRegistrados()
        Dim intRegistro As Integer
        If dtsEmpaquesRegistrados.Tables(0).Rows.Count > 0 Then
            For intRegistro = 0 To dtsEmpaquesRegistrados.Tables(0).Rows.Count - 1
                ' A comma goes before every value except the first.
                If intRegistro > 0 Then
                    StringSalida = StringSalida & ","
                End If
                StringSalida += "'" & Convert.ToString(dtsEmpaquesRegistrados.Tables(0).Rows(intRegistro).Item("Valor")).Replace("'", "''") & "'"
            Next
        End If
        Return StringSalida
    End Function
    ''' <summary>
    ''' Rebinds the label list after a scan and clears the input so the next label can be scanned
    ''' straight away.
    ''' </summary>
    Private Sub _MuestraEmpaquesExcluyendo()
        Dim EmpaquesRegistrados As DataSet = _EmpaquesExluyendo()

        If EmpaquesRegistrados IsNot Nothing AndAlso EmpaquesRegistrados.Tables(0).Rows.Count > 0 Then
            DLEtiquetaEmpaque.DataSource = EmpaquesRegistrados
            DLEtiquetaEmpaque.DataBind()
        Else
            ' Binding Nothing empties the list when the excluding query fails or returns no rows.
            DLEtiquetaEmpaque.DataSource = Nothing
            DLEtiquetaEmpaque.DataBind()
        End If
        txtEtiquetaEmpaque.Text = Nothing
        SetFocus(txtEtiquetaEmpaque)
    End Sub
    ''' <summary>
    ''' Accepts the typed label only when the shipment query returns at least one row for it and no
    ''' stored variable already holds it as a value. On any rejection it sets lblMensaje for the
    ''' message panel that the caller shows.
    ''' </summary>
    Private Function _ValidaEtiquetaEmpaque() As Boolean
        Dim EtiquetaEmpaque As New EtiquetaEmpaque_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim dtsEmpaques As DataSet
        Dim blnRegresa As Boolean = False

        EtiquetaEmpaque.IDEmbarque = VariablesRF.ObtieneValor(User.Identity.Name, "IDEmbarque")
        EtiquetaEmpaque.EtiquetaEmpaque = txtEtiquetaEmpaque.Text
        dtsEmpaques = EtiquetaEmpaque.Selecciona(EtiquetaEmpaque_Class.TipoConsulta.PorIDEmbarque)

        If Not EtiquetaEmpaque.Err Then
            If dtsEmpaques.Tables(0).Rows.Count > 0 Then
                'Validar que no este en la variable
                VariablesRF.Valor = txtEtiquetaEmpaque.Text
                ' A label already held in a variable was scanned before, so a repeated scan is
                ' rejected instead of being counted twice.
                If VariablesRF.Selecciona(VariablesRF_Class.TipoConsulta.PorValor).Tables(0).Rows.Count = 0 Then
                    blnRegresa = True
                Else
                    txtEtiquetaEmpaque.Text = Nothing
                    SetFocus(txtEtiquetaEmpaque)
                    lblMensaje.Text = "La etiqueta ya ha sido registrada para este embarque"
                End If
            Else
                txtEtiquetaEmpaque.Text = Nothing
                SetFocus(txtEtiquetaEmpaque)
                lblMensaje.Text = "La etiqueta de empaque no corresponde al Embarque"
            End If
        Else
            lblMensaje.Text = EtiquetaEmpaque.ErrorStr
        End If

        VariablesRF = Nothing
        EtiquetaEmpaque = Nothing
        Return blnRegresa
    End Function
    ''' <summary>
    ''' Hides the three panels so _ActivaForma can show exactly one.
    ''' </summary>
    Private Sub _oculta()
        frmSolicitaEmbarque.Visible = False
        frmSolicitaEtiquetaEmpaque.Visible = False
        frmMuestraMensaje.Visible = False
    End Sub
    ''' <summary>
    ''' Checks the consult permission for the session role and stores the outcome as PermisoModulo.
    ''' InicioProceso True, as Page_Load passes it, gives the short message; False adds the role and
    ''' user to the text.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Seguridad As New Seguridad_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim blnRegresa As Boolean = False

        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), eModulos.Radio, eProcesos.radio, eOpciones.Radio, eAcciones.Consulta) Then
            lblMensaje.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblMensaje.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMensaje.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMensaje.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            VariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            VariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            blnRegresa = True
        End If
        VariablesRF = Nothing
        Return blnRegresa
    End Function

    ''' <summary>
    ''' Loads the user's warehouse into IDBodega and reconciles company and role between Session and
    ''' the stored variables. An empty session value is filled from the variable; otherwise the
    ''' session value overwrites the variable. Any failure sets a message, stores FormaActual as
    ''' Menu and returns False.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim strCveusuario As String = User.Identity.Name
        Dim lngIDBodega As Long = 0
        Dim dtsDatos As DataSet
        Dim blnRegresa As Boolean = True

        Dim UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim VariablesRF As New VariablesRF_Class
        lblMensaje.Text = Nothing
        'Inicia proceso
        UsuarioBodegaCompania.IDUsuario = strCveusuario
        dtsDatos = UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not UsuarioBodegaCompania.Err Then
            ' Any row count other than one falls to the Else branch.
            If dtsDatos.Tables(0).Rows.Count = 1 Then
                lngIDBodega = dtsDatos.Tables(0).Rows(0).Item("IDBodega")
                VariablesRF.Escribe(User.Identity.Name, "IDBodega", lngIDBodega.ToString)
                ' A missing session item compares equal to Nothing, so a fresh session takes the
                ' company from the stored variable.
                If Session("Cia") = Nothing Then
                    VariablesRF.SeleccionaProceso(User.Identity.Name, "IDCia")
                    If Not VariablesRF.Err Then
                        Session("Cia") = CLng(VariablesRF.Valor)
                    Else
                        blnRegresa = False
                    End If
                Else
                    VariablesRF.Escribe(User.Identity.Name, "IDCia", Session("Cia").ToString)
                End If
                If Session("Rol") = Nothing Then
                    VariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not VariablesRF.Err Then
                        Session("Rol") = CLng(VariablesRF.Valor)
                    Else
                        blnRegresa = False
                    End If
                Else
                    VariablesRF.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If
                ' Both company and role are attempted before reporting, so one message covers
                ' either failure.
                If Not blnRegresa Then
                    lblMensaje.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
                End If
            Else
                blnRegresa = False
                lblMensaje.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
            End If
        Else
            blnRegresa = False
            lblMensaje.Text = UsuarioBodegaCompania.ErrorStr
            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
        End If
        If dtsDatos IsNot Nothing Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If
        Return blnRegresa

    End Function
    ''' <summary>
    ''' Shows one panel by name after hiding all three; "frmMenu" instead clears the user's
    ''' variables and leaves the page. Names come from FormaActual, so stored values must match
    ''' these case labels.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        _oculta()
        Select Case NombreForma
            Case "frmSolicitaEmbarque"
                frmSolicitaEmbarque.Visible = True
                SetFocus(txtIDEmbarque)
            Case "frmSolicitaEtiquetaEmpaque"
                frmSolicitaEtiquetaEmpaque.Visible = True
                SetFocus(txtEtiquetaEmpaque)
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmMuestraMensaje"
                frmMuestraMensaje.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' Deletes every variable of the user, so no URL or FormaActual survives for a later resume,
    ''' then redirects to the radio index, which ends the current response.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim VariablesRF As New VariablesRF_Class With {.IDUsuario = User.Identity.Name}

        VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/Lorsanix/Radio/ra_Index.aspx")
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim VariablesRF As New VariablesRF_Class
        ' The steps run only on the first request; later requests are driven by the button
        ' handlers.
        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) Then
                VariablesRF.SeleccionaProceso(User.Identity.Name, "URL")
                ' A stored URL for another page means the user left a different process open, so
                ' they are sent back there first.
                If Not VariablesRF.Err And VariablesRF.Valor <> Nothing Then
                    If VariablesRF.Valor <> "/Radio/Carga/ra_ConsultaEtiquetaEmpaque.aspx" Then
                        Response.Redirect(VariablesRF.Valor)
                    End If
                End If
                ' Recording this page lets a later visit to another page redirect back here until
                ' the menu clears the variables.
                VariablesRF.Escribe(User.Identity.Name, "URL", "/Radio/Carga/ra_ConsultaEtiquetaEmpaque.aspx")
                If _usuarioBodega() Then
                    VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
                    ' Without a stored form, the process starts at the shipment prompt and that
                    ' step is persisted.
                    If Not VariablesRF.Err Then
                        _ActivaForma(VariablesRF.Valor)
                    Else
                        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEmbarque")
                        _ActivaForma("frmSolicitaEmbarque")
                    End If
                Else
                    ' When the warehouse check fails the message panel is shown, and FormaActual
                    ' is set so that its accept button leads to the menu.
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                    frmMuestraMensaje.Visible = True
                End If
            Else
                frmMuestraMensaje.Visible = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Accepts the shipment only when its label query returns rows. In that case the labels are
    ''' bound to the list, the shipment and the next step are stored, and the label panel is shown.
    ''' An empty textbox does nothing.
    ''' </summary>
    Protected Sub cmdAceptaEmbarque_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptaEmbarque.Click
        Dim EtiquetaEmpaque As New EtiquetaEmpaque_Class
        Dim VariablesRF As New VariablesRF_Class

        If txtIDEmbarque.Text <> Nothing Then
            Dim dtsEmpaquesdelEmbarque As DataSet
            EtiquetaEmpaque.IDEmbarque = txtIDEmbarque.Text
            dtsEmpaquesdelEmbarque = EtiquetaEmpaque.Selecciona(EtiquetaEmpaque_Class.TipoConsulta.PorIDEmbarque)
            If Not EtiquetaEmpaque.Err Then
                If dtsEmpaquesdelEmbarque.Tables(0).Rows.Count > 0 Then
                    DLEtiquetaEmpaque.DataSource = dtsEmpaquesdelEmbarque
                    DLEtiquetaEmpaque.DataBind()
                    VariablesRF.Escribe(User.Identity.Name, "IDEmbarque", txtIDEmbarque.Text)
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEtiquetaEmpaque")
                    _ActivaForma("frmSolicitaEtiquetaEmpaque")
                Else
                    txtIDEmbarque.Text = Nothing
                    SetFocus(txtIDEmbarque)
                    lblMensaje.Text = "No se encuentra el embarque"
                    _ActivaForma("frmMuestraMensaje")
                End If
            Else
                lblMensaje.Text = EtiquetaEmpaque.ErrorStr
                _ActivaForma("frmMuestraMensaje")
            End If
        End If
        VariablesRF = Nothing
        EtiquetaEmpaque = Nothing
    End Sub

    Protected Sub cmdCancelarEmbarque_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarEmbarque.Click
        Dim VariablesRF As New VariablesRF_Class
        ' Going to the menu also deletes the user's stored variables.
        _ActivaForma("frmMenu")
    End Sub

    Protected Sub cmdCancelarEtiquetaEmpaque_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarEtiquetaEmpaque.Click
        Dim VariablesRF As New VariablesRF_Class
        ' Persisting frmSolicitaEmbarque means a reload reopens the shipment prompt.
        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEmbarque")
        _ActivaForma("frmSolicitaEmbarque")
    End Sub

    ''' <summary>
    ''' Increments the stored scan counter and, for a valid label, saves both the counter and the
    ''' label under "Empaque" plus that number. With a stored count of 2, the label is saved as
    ''' Empaque3 and the counter becomes 3. An invalid label leaves the counter unchanged, because
    ''' the counter is written only on success.
    ''' </summary>
    Protected Sub cmdAceptarEtiquetaEmpaque_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarEtiquetaEmpaque.Click
        Dim VariablesRF As New VariablesRF_Class
        Dim intCuantosEmpaque As Integer = VariablesRF.ObtieneValor(User.Identity.Name, "CuantosEmpaques")

        intCuantosEmpaque += 1
        If txtEtiquetaEmpaque.Text <> Nothing Then
            If _ValidaEtiquetaEmpaque() Then
                VariablesRF.Escribe(User.Identity.Name, "CuantosEmpaques", intCuantosEmpaque)
                VariablesRF.Escribe(User.Identity.Name, "Empaque" & intCuantosEmpaque, txtEtiquetaEmpaque.Text)
                _MuestraEmpaquesExcluyendo()
            Else
                _ActivaForma("frmMuestraMensaje")
            End If
        End If
        VariablesRF = Nothing
    End Sub

    Protected Sub cmdAceptarMensaje_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarMensaje.Click
        Dim VariablesRF As New VariablesRF_Class

        ' Returns from the message panel to the stored step, or to the menu when none is stored.
        VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
        If VariablesRF.Valor = Nothing Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma(VariablesRF.Valor)
        End If
        VariablesRF = Nothing
    End Sub

    Protected Sub cmdCerrarEtiquetaEmpaque_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCerrarEtiquetaEmpaque.Click
        Dim VariablesRF As New VariablesRF_Class

        ' The list must be built before the menu path runs, because that path deletes the
        ' shipment, warehouse and scanned-label variables this method reads.
        _ListaDeEmpaques()
        _ActivaForma("frmMenu")
    End Sub
    ''' <summary>
    ''' Builds a fixed-width text report: a header, each label from the first query with its
    ''' quantity and a total, and then, when any remain, the labels from the excluding query with
    ''' their own total. Nothing is sent to GeneraEtiqueta_Class when the first query is empty or
    ''' fails.
    ''' </summary>
    Private Sub _ListaDeEmpaques()
        Dim conta As Integer = 0
        Dim Salida As String = ""

        Dim VariablesRF As New VariablesRF_Class
        Dim GeneraEtiqueta As New GeneraEtiqueta_Class

        Dim NEmpaques As Integer = 0
        Dim NoExcluidos As Integer = 0

        Dim embarque As String = VariablesRF.ObtieneValor(User.Identity.Name, "IDEmbarque")
        Dim bodega As String = Bodega_Class.readIndex(VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
        Dim dt As System.Data.DataTable
        Dim sinexcluirDataSet As DataSet = _EmpaquesSinExcluir()
        ' dt stays Nothing when the query failed, which skips the whole report.
        If sinexcluirDataSet IsNot Nothing Then dt = sinexcluirDataSet.Tables(0)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            For Each dr As System.Data.DataRow In dt.Rows
                ' The header is written before the row at index 0 and again before the row at
                ' index 100, because conta is compared to exactly 100.
                If conta = 0 Or conta = 100 Then
                    Salida += " Transportes Demo                                  www.transportes-demo.example"
                    Salida += ControlChars.NewLine
                    Salida += ControlChars.NewLine
                    Salida += " *********************** LISTA DE EMPAQUE / PACKING LIST **********************"
                    Salida += ControlChars.NewLine
                    Salida += " " + bodega.ToString.PadRight(67, " ") + " " + Format(Now, "Short Date").ToString
                    Salida += ControlChars.NewLine
                    Salida += " Embarque:" + embarque
                    Salida += ControlChars.NewLine
                    Salida += " Usuario:   " + User.Identity.Name.ToString
                    Salida += ControlChars.NewLine
                    Salida += " ******************************************************************************"
                    Salida += ControlChars.NewLine
                    Salida += "  Empaques Verificados                    Cantidad  "
                    Salida += ControlChars.NewLine
                    Salida += " ******************************************************************************"
                End If
                Salida += ControlChars.NewLine
                ' conta advances with the For Each, so dt.Rows(conta) is the same row as dr. The
                ' label is padded right to 17 characters and the quantity padded left to 30.
                Salida += " " + dt.Rows(conta).Item("EtiquetaEmpaque").ToString.PadRight(17, " ")
                Salida += " " + dt.Rows(conta).Item("CantidadEmpaque").ToString.PadLeft(30, " ")
                NEmpaques += 1
                Salida += ControlChars.NewLine
                conta += 1
            Next
            Salida += " TOTAL EMPAQUES : " & NEmpaques
            Salida += ControlChars.NewLine
            sinexcluirDataSet = Nothing
            ' The variable is reused for the excluding query, while dt still holds the first
            ' dataset's table.
            sinexcluirDataSet = _EmpaquesExluyendo()
            If sinexcluirDataSet IsNot Nothing AndAlso sinexcluirDataSet.Tables(0).Rows.Count > 0 Then
                Salida += " ******************************************************************************"
                Salida += ControlChars.NewLine
                Salida += "  Empaques NO Verificados                 Cantidad     "
                Salida += ControlChars.NewLine
                Salida += " ******************************************************************************"
                ' conta is reset here so it indexes the second dataset from 0.
                For conta = 0 To sinexcluirDataSet.Tables(0).Rows.Count - 1
                    Salida += ControlChars.NewLine
                    Salida += " " + sinexcluirDataSet.Tables(0).Rows(conta).Item("EtiquetaEmpaque").ToString.PadRight(17, " ")
                    Salida += " " + sinexcluirDataSet.Tables(0).Rows(conta).Item("CantidadEmpaque").ToString.PadLeft(30, " ")
                    NoExcluidos += 1
                Next
                Salida += ControlChars.NewLine
                Salida += " TOTAL EMPAQUES : " & NoExcluidos
            End If
            GeneraEtiqueta.ListaDeEmpaquesEnEmbarque(Salida)
        End If
        If sinexcluirDataSet IsNot Nothing Then
            sinexcluirDataSet.Dispose()
            sinexcluirDataSet = Nothing
        End If
        ' dt belongs to the first dataset, so it is disposed separately from the reused variable.
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        GeneraEtiqueta = Nothing
    End Sub
End Class
