' Runs a multi-step packing workflow in which picked goods recorded against a master label are
' moved onto a packing label, one product and quantity at a time, and the packing label is then
' closed. Progress lives in two places: the query string, whose parameter count selects the step
' shown by CargaForm, and per-user variables read and written through VariablesRF_Class, which the
' packing methods use instead of the text boxes. Page_Load always runs GoBack and then CargaForm,
' before any click handler. Every handler ends in a Response.Redirect back to this page, carrying
' either more parameters or a Mensaje. Response.Redirect ends the response, so code after a
' redirect in the same branch does not run.
Imports System.Data
Partial Class ra_EmpaqueSurtido
    Inherits System.Web.UI.Page

#Region "Metodos y funciones"

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a single-quoted SQL literal; for
    ''' example O'Neil becomes O''Neil. Every text value placed inside quotes in the page's queries
    ''' passes through here first.
    ''' </summary>
    Private Function SqlTexto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of IDTipoSalida values from the surtido configuration rows
    ''' where EmpaqueMultipleEtiqueta is "SI", for the user's warehouse and the session company. The
    ''' list is spliced into an IN (...) clause by CargaDoctoSalidaMultipleEtiqueta. For example,
    ''' rows 3 and 7 give "3,7". With no rows, the result stays Nothing. If the configuration lookup
    ''' reports Err, the method redirects to a message instead of returning.
    ''' </summary>
    Private Function _validaTipoSalidaMultiplesEtiquetas() As String
        Dim o_ConfiguraSurtido As New ConfiguracionSurtido_Class
        Dim o_VariablesRF As New VariablesRF_Class
        Dim ds As DataSet
        Dim _IDTiposSalida As String = Nothing

        ' The warehouse comes from the user's stored variables, and CLng throws if that value is
        ' missing or not numeric.
        o_ConfiguraSurtido.IDBodega = CLng(o_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
        o_ConfiguraSurtido.IDCompania = CLng(Session("Cia"))
        o_ConfiguraSurtido.ValorBusca = "SI"
        o_ConfiguraSurtido.CampoBusca = "EmpaqueMultipleEtiqueta"
        ds = o_ConfiguraSurtido.SeleccionaBusca()
        If o_ConfiguraSurtido.Err = False Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                _IDTiposSalida += ds.Tables(0).Rows(i).Item("IDTipoSalida")
                ' A comma is added only between items, so the last value has no trailing
                ' separator.
                If i < ds.Tables(0).Rows.Count - 1 Then
                    _IDTiposSalida += ","
                End If
            Next
        Else
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=Falta configuracion de surtido para empaques de multiples etiquetas")
        End If
        o_VariablesRF = Nothing
        Return _IDTiposSalida
    End Function

    ''' <summary>
    ''' Attaches client-side onclick scripts so that the cancel buttons go to the menu page and the
    ''' message and view buttons go back in browser history, none of them posting back. The quantity
    ''' button disables itself to block a second submit. Because a disabled button does not post,
    ''' the script then calls the postback reference explicitly so the server click handler still
    ''' fires.
    ''' </summary>
    Private Sub GoBack()
        cmdCancelarEtiqMaestra.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarDoctoSalida.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarEtiqEmpaque.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdAceptarMensaje.Attributes.Add("onclick", "javascript:history.back(); return false;")
        cmdCancelarCantidadMenor.Attributes.Add("onclick", "javascript:history.back(); return false;")
        cmdAceptarVistaEtiMaestra.Attributes.Add("onclick", "javascript:history.back(); return false;")
        cmdAceptarCantProducto.Attributes.Add("onclick", " this.disabled = true; " & ClientScript.GetPostBackEventReference(cmdAceptarCantProducto, ""))
    End Sub

    ''' <summary>
    ''' Hides the step panels and then shows one, chosen from the request. A Mensaje parameter wins
    ''' over everything else, then Vista, then the number of query-string parameters. Along the way
    ''' it copies the parameters into the text boxes and user variables that the later steps read.
    ''' </summary>
    Private Sub CargaForm()
        Dim objVariables As New VariablesRF_Class

        frmSolicitaEtiquetaMaestra.Visible = False
        frmSolicitaDoctoSalida.Visible = False
        frmSolicitaEtiquetaEmpaque.Visible = False
        frmSolicitaCantidadProducto.Visible = False
        frmMuestraMensaje.Visible = False
        txtCargaCamion.Text = Nothing
        txtIDEstadoRegistroSurtido.Text = Nothing

        ' The Request indexer searches the query string, form, cookies and server variables. The
        ' message itself is read from the query string and HTML-encoded before display.
        If Not IsNothing(Request("Mensaje")) Then
            'si hay mensaje solamente muestralo
            frmMuestraMensaje.Visible = True
            lblMensaje.Text = Server.HtmlEncode(Me.Page.Request.QueryString("Mensaje").Trim)
        Else
            ' View mode lists what is still pending on the master label for the document, and what
            ' has already been packed from it.
            If Not IsNothing(Request("Vista")) Then
                txtEtiquetaMaestra.Text = Me.Page.Request.QueryString("EtiquetaMaestra").Trim
                txtIDDocumentoSalida.Text = Me.Page.Request.QueryString("IDDocumentoSalida").Trim
                frmVistaEtiMaestra.Visible = True
                CargaDetEtiMaestra()
                CargaDetEmpacado()
            Else
                ' The step is chosen by how many parameters arrive, not by their names. With no
                ' parameters, the master label is asked for. With one, the document is chosen.
                ' With EtiquetaMaestra, IDDocumentoSalida and EtiquetaEmpaque (three), the
                ' quantity is asked for. Four or more is the quantity and confirmation phase.
                Select Case Me.Page.Request.QueryString.Count
                    Case 0 'no se manda nada
                        ' May redirect to resume an unclosed packing label before the master-label
                        ' form is ever shown.
                        EtiquetaPendiente()
                        frmSolicitaEtiquetaMaestra.Visible = True
                    Case 1 'se manda etiqueta maestra
                        txtEtiquetaMaestra.Text = Me.Page.Request.QueryString("EtiquetaMaestra").Trim
                        ' In multiple-label mode, EtiquetaMaestraMultiple holds already quoted,
                        ' comma-joined labels such as 'A1','B2'. Here it is seeded only when it is
                        ' still empty, so labels added by cmdAgregaEtiqMaestra_Click are kept.
                        If objVariables.ObtieneValor(User.Identity.Name, "EmpaqueMultipleEtiqueta") = "SI" Then
                            If txtEtiquetaMaestra.Text <> Nothing And objVariables.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple") = Nothing Then
                                objVariables.Escribe(User.Identity.Name, "EtiquetaMaestraMultiple", "'" & SqlTexto(txtEtiquetaMaestra.Text) & "'")
                            End If
                            CargaDoctoSalidaMultipleEtiqueta()
                        Else
                            If txtEtiquetaMaestra.Text <> Nothing Then
                                ' Single-label mode stores the raw label, unquoted, because later
                                ' queries wrap it with SqlTexto themselves.
                                objVariables.Escribe(User.Identity.Name, "EtiquetaMaestra", txtEtiquetaMaestra.Text)
                            End If
                            CargaDoctoSalida()
                        End If
                        frmSolicitaDoctoSalida.Visible = True
                    Case 2 'se manda etiqueta maestra y documento de salida
                        txtEtiquetaMaestra.Text = Me.Page.Request.QueryString("EtiquetaMaestra").Trim
                        If txtEtiquetaMaestra.Text <> Nothing Then
                            ' These variables must be written because AceptarCantProducto,
                            ' EmpaqueProducto, DatosEtiquetaEmpaque and the close handler read the
                            ' label and document from them, not from the text boxes.
                            objVariables.Escribe(User.Identity.Name, "EtiquetaMaestra", txtEtiquetaMaestra.Text)
                        End If
                        txtIDDocumentoSalida.Text = Me.Page.Request.QueryString("IDDocumentoSalida").Trim
                        If txtIDDocumentoSalida.Text <> Nothing Then
                            objVariables.Escribe(User.Identity.Name, "IDDocumentoSalida", txtIDDocumentoSalida.Text)
                        End If
                        frmSolicitaEtiquetaEmpaque.Visible = True
                    Case 3 'se manda etiqueta maestra,documento de salida y etiqueta de empaque
                        txtEtiquetaMaestra.Text = Me.Page.Request.QueryString("EtiquetaMaestra").Trim
                        If txtEtiquetaMaestra.Text <> Nothing Then
                            objVariables.Escribe(User.Identity.Name, "EtiquetaMaestra", txtEtiquetaMaestra.Text)
                        End If
                        txtIDDocumentoSalida.Text = Me.Page.Request.QueryString("IDDocumentoSalida").Trim
                        If txtIDDocumentoSalida.Text <> Nothing Then
                            objVariables.Escribe(User.Identity.Name, "IDDocumentoSalida", txtIDDocumentoSalida.Text)
                        End If
                        txtEtiquetaEmpaque.Text = Me.Page.Request.QueryString("EtiquetaEmpaque").Trim
                        If txtEtiquetaEmpaque.Text <> Nothing Then
                            objVariables.Escribe(User.Identity.Name, "EtiquetaEmpaque", txtEtiquetaEmpaque.Text)
                        End If

                        ' Fills the piece and weight totals for the packing label, and shows the
                        ' view button only if goods are still pending.
                        Call DatosEtiquetaEmpaque()
                        Call VisibleBotonVista()

                        frmSolicitaCantidadProducto.Visible = True
                    Case Else '4 o mas etiqueta maestra,docto de salida,etiqueta de empaque y cantidad
                        txtEtiquetaMaestra.Text = Me.Page.Request.QueryString("EtiquetaMaestra").Trim
                        If txtEtiquetaMaestra.Text <> Nothing Then
                            objVariables.Escribe(User.Identity.Name, "EtiquetaMaestra", txtEtiquetaMaestra.Text)
                        End If
                        txtIDDocumentoSalida.Text = Me.Page.Request.QueryString("IDDocumentoSalida").Trim
                        If txtIDDocumentoSalida.Text <> Nothing Then
                            objVariables.Escribe(User.Identity.Name, "IDDocumentoSalida", txtIDDocumentoSalida.Text)
                        End If
                        txtEtiquetaEmpaque.Text = Me.Page.Request.QueryString("EtiquetaEmpaque").Trim
                        If txtEtiquetaEmpaque.Text <> Nothing Then
                            objVariables.Escribe(User.Identity.Name, "EtiquetaEmpaque", txtEtiquetaEmpaque.Text)
                        End If
                        ' CargaCamion and IDEstadoRegistroSurtido travel in the URL so that
                        ' EmpaqueProducto and the close handler can skip their lookups. When they
                        ' are empty, those lookups run again.
                        txtCargaCamion.Text = Me.Page.Request.QueryString("CargaCamion").Trim
                        txtIDEstadoRegistroSurtido.Text = Me.Page.Request.QueryString("IDEstadoRegistroSurtido").Trim
                        Call VisibleBotonVista()
                        Call DatosEtiquetaEmpaque()

                        ' ConfirmaDatos=1 is sent by cmdAceptarCantidadMenor_Click once the user
                        ' has confirmed. Packing then runs straight away, and EmpaqueProducto
                        ' skips its confirmation redirect because it sees the same parameter.
                        If Not IsNothing(Request("ConfirmaDatos")) Then
                            txtCantidadProducto.Text = Me.Page.Request.QueryString("CantidadProducto").Trim
                            frmConfirmaCantidadMenor.Visible = True
                            Call AceptarCantProducto()
                        Else
                            ' CantidadProducto without ConfirmaDatos means EmpaqueProducto
                            ' redirected here to ask for confirmation. For example, with
                            ' CantidadTotal 10 and Cantidad 4, the partial-packing wording is
                            ' shown; with 4 and 4, the plain wording is shown.
                            If Not IsNothing(Request("CantidadProducto")) Then
                                'Los productos pedidos o surtidos con fracciones no tienen un IDProdcutoRelacionado, se consideran todos los productos sin diferencia si es fraccion o no
                                If CDbl(Me.Page.Request.QueryString("CantidadTotal").Trim) > CDbl(Me.Page.Request.QueryString("Cantidad").Trim) Then
                                    lblConfirmaProductoCantidad.Text = "Está empacando una parcialidad para el producto: " & ObtieneNombreProducto(IDProducto:=Me.Page.Request.QueryString("IDProducto").Trim) & _
                                                                        (Chr(13) & Chr(10)) & ". ¿Desea proceder?"
                                Else
                                    lblConfirmaProductoCantidad.Text = "Está empacando el producto: " & ObtieneNombreProducto(IDProducto:=Me.Page.Request.QueryString("IDProducto").Trim) & _
                                                                       (Chr(13) & Chr(10)) & ". ¿Desea proceder?"
                                End If
                                ' Keeps the normalized "quantity*product" text so the confirm
                                ' button can send it back unchanged.
                                txtCantidadProducto.Text = Me.Page.Request.QueryString("CantidadProducto").Trim
                                frmConfirmaCantidadMenor.Visible = True
                            Else
                                frmSolicitaCantidadProducto.Visible = True
                            End If

                        End If
                End Select

            End If
        End If
        objVariables = Nothing
    End Sub

    ''' <summary>
    ''' Returns the first value of the name query for the session company and the product ID. The
    ''' ByRef parameter is only read here.
    ''' </summary>
    Private Function ObtieneNombreProducto(ByRef IDProducto As String) As String
        Dim o_DBNew As New DBNew_Class
        Dim _Nombre As String

        _Nombre = o_DBNew.ObtienePrimerDato("SELECT NOMBRE FROM PRODUCTO WHERE IDCOMPANIA=" & Session("Cia") & " AND IDPRODUCTO='" & SqlTexto(IDProducto) & "'")
        o_DBNew.Dispose()
        Return _Nombre

    End Function

    ''' <summary>
    ''' Counts rows still pending (state 2) for the master label and document. The view button is
    ''' shown only when the count is above zero; a result of 0 hides it.
    ''' </summary>
    Private Sub VisibleBotonVista()
        Dim o_DBNew As New DBNew_Class
        Dim v_Query As String
        Dim _I As Integer

        v_Query = "  SELECT COUNT(*)nRegistros"
        v_Query += " FROM RegistroSurtido RS(NOLOCK)"
        v_Query += " WHERE RS.EtiquetaMaestra = '" & SqlTexto(txtEtiquetaMaestra.Text.Trim) & "'"
        v_Query += "   AND RS.IDDocumentoSalida = '" & SqlTexto(txtIDDocumentoSalida.Text.Trim) & "'"
        v_Query += "   AND RS.IDEstadoRegistroSurtido=2"

        _I = CInt(o_DBNew.ObtienePrimerDato(v_Query))
        cmdVistaEtiMaestra.Visible = True
        If _I = 0 Then cmdVistaEtiMaestra.Visible = False

        o_DBNew.Dispose()
    End Sub

    ''' <summary>
    ''' Lists the outbound documents that have pending rows on any of the master labels collected in
    ''' EtiquetaMaestraMultiple, limited to the exit types configured for multiple-label packing.
    ''' The variable is inserted as is, because its entries were already quoted and escaped when
    ''' they were stored.
    ''' </summary>
    Private Sub CargaDoctoSalidaMultipleEtiqueta()
        Dim o_DBNew As New DBNew_Class
        Dim v_Query As String
        Dim o_VariablesRF As New VariablesRF_Class

        ' CHAR(20) pads the document ID to twenty characters so that the type code and name line
        ' up in the list. For example, 12345 is followed by fifteen spaces and then "3 Name".
        v_Query = "  SELECT DISTINCT RS.IDDocumentoSalida,CAST(RS.IDDocumentoSalida AS CHAR(20))+Cast(TS.IDTipoSalida AS VARCHAR(4))+' '+TS.Nombre Descripcion"
        v_Query += " FROM RegistroSurtido RS(NOLOCK)"
        v_Query += "   INNER JOIN DocumentoSalida DS(NOLOCK)ON RS.IDDocumentoSalida=DS.IDDocumentoSalida AND RS.IDBodega=DS.IDBodega AND RS.IDCompania=DS.IDCompania"
        v_Query += "   INNER JOIN TipoSalida TS(NOLOCK)ON TS.IDTipoSalida=DS.IDTipoSalida"
        v_Query += " WHERE RS.EtiquetaMaestra IN ( " & o_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple") & ")"
        v_Query += "   AND RS.IDEstadoRegistroSurtido=2 and DS.IDtiposalida in (" & _validaTipoSalidaMultiplesEtiquetas() & ")"

        dlIDDocumentoSalida.DataSource = o_DBNew.ObtienConsulta(v_Query)
        dlIDDocumentoSalida.DataBind()

        o_DBNew.Dispose()
        o_VariablesRF = Nothing
        o_DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Single-label version of the document list. It takes the master label from the text box and
    ''' applies no exit-type filter.
    ''' </summary>
    Private Sub CargaDoctoSalida()
        Dim o_DBNew As New DBNew_Class
        Dim v_Query As String

        v_Query = "  SELECT DISTINCT RS.IDDocumentoSalida,CAST(RS.IDDocumentoSalida AS CHAR(20))+Cast(TS.IDTipoSalida AS VARCHAR(4))+' '+TS.Nombre Descripcion"
        v_Query += " FROM RegistroSurtido RS(NOLOCK)"
        v_Query += "   INNER JOIN DocumentoSalida DS(NOLOCK)ON RS.IDDocumentoSalida=DS.IDDocumentoSalida AND RS.IDBodega=DS.IDBodega AND RS.IDCompania=DS.IDCompania"
        v_Query += "   INNER JOIN TipoSalida TS(NOLOCK)ON TS.IDTipoSalida=DS.IDTipoSalida"
        v_Query += " WHERE RS.EtiquetaMaestra IN ( '" & SqlTexto(txtEtiquetaMaestra.Text.Trim) & "')"
        v_Query += "   AND RS.IDEstadoRegistroSurtido=2"

        dlIDDocumentoSalida.DataSource = o_DBNew.ObtienConsulta(v_Query)
        dlIDDocumentoSalida.DataBind()

        o_DBNew.Dispose()
        o_DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Groups the pending rows of the master label and document by product. Cantidad is the summed
    ''' quantity as text followed by the product's exit unit; for example, rows of 5 and 7 give "12"
    ''' plus the unit code.
    ''' </summary>
    Private Sub CargaDetEtiMaestra()
        Dim o_DBNew As New DBNew_Class
        Dim v_Query As String

        v_Query = "  SELECT DISTINCT RS.IDDocumentoSalida,CAST((P.IDProducto+'/'+P.Nombre)AS CHAR(100))Descripcion,"
        v_Query += "       CAST(sum(RS.CantidadSurtida) AS VARCHAR(18))+' '+UP.IDUnidadMedidaSalida Cantidad,P.IDProducto,P.Nombre"
        v_Query += " FROM RegistroSurtido RS(NOLOCK)"
        v_Query += "   INNER JOIN Producto P(NOLOCK)ON P.IDProducto=RS.IDProducto AND P.IDCompania=RS.IDCompania"
        v_Query += "   INNER JOIN UnidadProducto UP(NOLOCK)ON P.IDUnidadProducto=UP.IDUnidadProducto"
        v_Query += " WHERE RS.EtiquetaMaestra = '" & SqlTexto(txtEtiquetaMaestra.Text.Trim) & "'"
        v_Query += "   AND RS.IDDocumentoSalida = '" & SqlTexto(txtIDDocumentoSalida.Text.Trim) & "'"
        v_Query += "   AND RS.IDEstadoRegistroSurtido = 2"
        v_Query += " Group by  RS.IDDocumentoSalida,P.IDProducto,P.Nombre,UP.IDUnidadMedidaSalida"

        dlDetEtiMaestra.DataSource = o_DBNew.ObtienConsulta(v_Query)
        dlDetEtiMaestra.DataBind()

        o_DBNew.Dispose()
        o_DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Shows what was packed out of this master label. When EmpaqueProducto moves rows, it copies
    ''' the old master label into EtiquetaEmpaque, so filtering EtiquetaEmpaque by the master label
    ''' finds them. States 3, 4, 5 and 7 are the values this page assigns while packing and closing.
    ''' CantidadSurtida is part of the grouping, so moves of different sizes appear on separate
    ''' lines.
    ''' </summary>
    Private Sub CargaDetEmpacado()
        Dim o_DBNew As New DBNew_Class
        Dim v_Query As String = ""

        v_Query = "  SELECT DISTINCT RS.IDDocumentoSalida,CAST((P.IDProducto+'/'+P.Nombre)AS CHAR(100))Descripcion,CAST(sum(RS.CantidadSurtida) AS VARCHAR(18))+' '+UP.IDUnidadMedidaSalida Cantidad, EtiquetaEmpaque,EtiquetaMaestra "
        v_Query += " FROM RegistroSurtido RS(NOLOCK)"
        v_Query += "   INNER JOIN Producto P(NOLOCK)ON P.IDProducto=RS.IDProducto AND P.IDCompania=RS.IDCompania"
        v_Query += "   INNER JOIN UnidadProducto UP(NOLOCK)ON P.IDUnidadProducto=UP.IDUnidadProducto"
        v_Query += " WHERE RS.etiquetaempaque = '" & SqlTexto(txtEtiquetaMaestra.Text.Trim) & "'"
        v_Query += "   AND RS.IDDocumentoSalida = '" & SqlTexto(txtIDDocumentoSalida.Text.Trim) & "'"
        v_Query += "   AND RS.IDEstadoRegistroSurtido in (3,4,5,7)"
        v_Query += "            group by RS.IDDocumentoSalida,P.IDProducto,P.Nombre,RS.CantidadSurtida,UP.IDUnidadMedidaSalida , EtiquetaEmpaque,EtiquetaMaestra "

        DlDetEmpacado.DataSource = o_DBNew.ObtienConsulta(v_Query)
        DlDetEmpacado.DataBind()

        o_DBNew.Dispose()
        o_DBNew = Nothing
    End Sub

#End Region

#Region "Botones que llaman funciones"

    ''' <summary>
    ''' These calls run on postbacks as well, before any click handler. A redirect raised inside
    ''' CargaForm, such as the resume redirect in EtiquetaPendiente, therefore takes effect before
    ''' the button's own handler runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call GoBack()
        Call CargaForm()
    End Sub

    ''' <summary>
    ''' Accepts a master label only if it has rows in state 2, then redirects with that one
    ''' parameter to reach the document step. cmdCerrarEtiqueta_Click also calls it after closing,
    ''' to return to the same master label.
    ''' </summary>
    Protected Sub cmdAceptarEtiqMaestra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarEtiqMaestra.Click

        If Len(txtEtiquetaMaestra.Text.Trim) = 0 Then
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=No se ha especificado la etiqueta maestra.")
        Else
            Dim o_DBNew As New DBNew_Class
            Dim v_Query As String = ""
            Dim v_RowsNum As String = ""

            'Verificamos que la etiqueta maestra tenga algo que empaquetar
            v_Query = "  SELECT Count(*)"
            v_Query += " FROM RegistroSurtido(NOLOCK)"
            v_Query += " WHERE EtiquetaMaestra = '" & SqlTexto(txtEtiquetaMaestra.Text.Trim) & "'"
            v_Query += "   AND IDEstadoRegistroSurtido=2"

            v_RowsNum = o_DBNew.ObtienePrimerDato(v_Query)
            Call o_DBNew.Dispose()

            ' An empty or non-numeric count is treated the same as zero.
            If IsNumeric(v_RowsNum) Then
                If CInt(v_RowsNum) > 0 Then
                    Response.Redirect("ra_EmpaqueSurtido.aspx?EtiquetaMaestra=" & txtEtiquetaMaestra.Text)
                Else
                    Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=No tiene productos para empacar la etiqueta maestra.")
                End If
            Else
                Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=No tiene productos para empacar la etiqueta maestra.")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Validates the scanned packing label through a chain of checks; each failure sets v_Err. On
    ''' success, it redirects with three parameters so CargaForm asks for the product quantity.
    ''' </summary>
    Protected Sub cmdAceptarEtiqEmpaque_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarEtiqEmpaque.Click
        Dim o_DBNew As New DBNew_Class
        Dim v_Query As String
        Dim v_IDBodega As String
        Dim v_Err As String
        Dim v_DatosEtiquetaMaestra As String

        ' Uses the first warehouse row for the user; a missing or non-numeric result is reported
        ' as the user having no warehouse.
        v_IDBodega = o_DBNew.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & SqlTexto(User.Identity.Name) & "'")
        If IsNumeric(v_IDBodega) Then
            'Primero verifica que la etiqueta de empaque se encuentre dentro del IDBodega
            v_Query = "  SELECT EtiquetaEmpaque FROM EtiquetaEmpaque(NOLOCK)"
            v_Query += " WHERE IDBodega = " & v_IDBodega
            v_Query += " AND EtiquetaEmpaque='" & SqlTexto(txtEtiquetaEmpaque.Text) & "'"

            ' The packing label must already exist for the warehouse, and the match is exact after
            ' trimming.
            If txtEtiquetaEmpaque.Text.Trim = o_DBNew.ObtienePrimerDato(v_Query).Trim Then
                'existe la etiqueta de empaque por lo tanto verifico que no esta en algun docto de salida o este cerrada(esten enpaque)
                v_Query = "  SELECT TOP 1 IDDocumentoSalida+'|'+Cast(IDEstadoRegistroSurtido As VarChar(4))+'|'+CAST(ISNULL(CantidadCargada,0)As VarChar(4))"
                v_Query += " FROM RegistroSurtido(NOLOCK)WHERE EtiquetaMaestra='" & SqlTexto(txtEtiquetaEmpaque.Text.Trim) & "'"
                v_DatosEtiquetaMaestra = o_DBNew.ObtienePrimerDato(v_Query)
                ' An empty result means the packing label is unused, so it passes with no further
                ' checks.
                If Not v_DatosEtiquetaMaestra.Trim = "" Then
                    Dim v_IDDocumentoSalida() = v_DatosEtiquetaMaestra.Split("|")
                    v_DatosEtiquetaMaestra = v_IDDocumentoSalida(0)
                    If txtIDDocumentoSalida.Text = v_DatosEtiquetaMaestra Then
                        ' State 3 means the label is still open, so nothing changes. Any other
                        ' state with no loaded quantity reopens the label by resetting all its
                        ' rows to 3; for example "D100|7|0" is reopened. A loaded quantity blocks
                        ' it; for example "D100|7|5" is reported as closed.
                        If CInt(v_IDDocumentoSalida(1)) <> 3 Then
                            If CDbl(v_IDDocumentoSalida(2)) = 0 Then
                                v_Query = "UPDATE RegistroSurtido SET IDEstadoRegistroSurtido=3 WHERE EtiquetaMaestra='" & SqlTexto(txtEtiquetaEmpaque.Text.Trim) & "'"
                                o_DBNew.EjecutaQuery(v_Query)
                            Else
                                v_Err = "La etiqueta de empaque se encuentra cerrada"
                            End If
                        End If
                    Else
                        v_Err = "La etiqueta de empaque " & txtEtiquetaEmpaque.Text.Trim & " ya se encuentra en el documento de salida " & v_DatosEtiquetaMaestra.Trim
                    End If
                End If
            Else
                v_Err = "La etiqueta de empaque " & txtEtiquetaEmpaque.Text.Trim & " no existe para la bodega " & v_IDBodega
            End If
        Else
            v_Err = "No tiene Bodega el usuario " & User.Identity.Name
        End If

        Call o_DBNew.Dispose()
        o_DBNew = Nothing

        ' A VB string compare treats Nothing and "" as equal, so an unset v_Err counts as no
        ' error.
        If v_Err <> Nothing Then
            'Muestra el error 
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=" & v_Err)
        Else
            'regresamos a recuperar la cantidad del producto
            Response.Redirect("ra_EmpaqueSurtido.aspx?EtiquetaMaestra=" & txtEtiquetaMaestra.Text & "&IDDocumentoSalida=" & txtIDDocumentoSalida.Text & "&EtiquetaEmpaque=" & txtEtiquetaEmpaque.Text)
        End If
    End Sub

    Protected Sub cmdAceptarCantProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarCantProducto.Click
        Call AceptarCantProducto()
    End Sub

    ''' <summary>
    ''' Returns True only for a numeric string that has a fractional part after a dot. For example,
    ''' "2.5" splits to "2", which differs from the input, so the result is True. "3" gives False,
    ''' and "abc" gives False because it is not numeric.
    ''' </summary>
    Private Function _ValidaDecimal(_numero As String) As Boolean
        'aqui validamos que no tenga punto decimal y meramente que sea un digito
        If (IsNumeric(_numero)) Then
            If (_numero.Split(".")(0).ToString.Trim = _numero) Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Parses the entry as "quantity*code", or a bare code meaning a quantity of 1. It checks the
    ''' company's rules for quantity, resolves the scanned code to a product pending on the master
    ''' label and document, and hands off to EmpaqueProducto. It then redirects to the quantity form
    ''' or to a message. It runs both from the button and from CargaForm once the user confirms.
    ''' </summary>
    Private Sub AceptarCantProducto()
        Dim objDBNew As New DBNew_Class
        Dim _Datos() As Object
        Dim _NewCantidad As String
        Dim _NewIDProducto As String
        Dim _Err As String
        Dim v_Query As String
        Dim objVariables As New VariablesRF_Class
        Dim objConfiguraCompania As New ConfiguracionCompania_Class

        _Datos = txtCantidadProducto.Text.Split("*")
        ' UBound 0 means there was no asterisk. With more than one asterisk, only the first two
        ' parts are used; for example, "2*A*B" gives quantity 2 and code A.
        If UBound(_Datos) = 0 Then
            _NewCantidad = "1"
            _NewIDProducto = _Datos(0)
        Else
            With objConfiguraCompania
                .IDCompania = CLng(Session("Cia"))
                .SeleccionaProceso()
                ' The company configuration is loaded only when a quantity was typed; bare codes
                ' skip these permission checks.
                If objConfiguraCompania.Err = False Then
                    _NewCantidad = _Datos(0)
                    _NewIDProducto = _Datos(1)
                    If IsNumeric(_NewCantidad) Then
                        ' For example, "3*X" fails when MultipleEmpaque is "NO", and "1.5*X" fails
                        ' when EmpacaFraccion is "NO".
                        If objConfiguraCompania.MultipleEmpaque = "NO" And CDbl(_NewCantidad) > 1 Then
                            _Err = "La compania no tiene permiso para Multiple Empaque"
                        End If
                        If objConfiguraCompania.EmpacaFraccion = "NO" And _ValidaDecimal(_NewCantidad) Then
                            _Err = "La compania no tiene permiso para empacar fracciones"
                        End If
                    Else
                        _Err = "La cantidad debe ser numerica."
                    End If
                Else
                    _Err = objConfiguraCompania.ErrorStr
                End If
            End With
        End If

        ' An empty code, such as the one from "3*", ends in the format error unless a more
        ' specific error was already set.
        If _NewIDProducto <> Nothing And _Err = Nothing Then
            'cantidad de producto
            If IsNumeric(_NewCantidad) Then
                If CDbl(_NewCantidad) > 0 Then
                    'buscamos el IDProducto correcto
                    v_Query = "SELECT IDPRODUCTO FROM PRODUCTO(NOLOCK)WHERE IDCOMPANIA=" & Session("Cia") & " AND (IDPRODUCTO='" & SqlTexto(_NewIDProducto) & "' OR EAN13='" & SqlTexto(_NewIDProducto) & "' OR IDPRODUCTO='" & SqlTexto(_NewIDProducto) & "' OR UPC128='" & SqlTexto(_NewIDProducto) & "')"
                    v_Query += " AND IDPRODUCTO IN (SELECT IDPRODUCTO FROM REGISTROSURTIDO(NOLOCK)WHERE ETIQUETAMAESTRA='" & SqlTexto(objVariables.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")) & "'"
                    v_Query += " AND IDESTADOREGISTROSURTIDO=2 AND IDDOCUMENTOSALIDA='" & SqlTexto(txtIDDocumentoSalida.Text) & "')"
                    _NewIDProducto = objDBNew.ObtienePrimerDato(v_Query)

                    If Trim(_NewIDProducto) <> Nothing Then
                        If objVariables.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque") <> Nothing Then
                            'Hasta aqui donde cargar un registro y devuelvelo a la forma principal
                            txtCantidadProducto.Text = _NewCantidad.ToString & "*" & _NewIDProducto 'Este dato lo usamos para cuando seleccionemos confirmas o no
                            _Err = EmpaqueProducto(_NewIDProducto, CDbl(_NewCantidad))
                        Else
                            _Err = "No se encuentra la etiqueta de empaque"
                        End If
                    Else
                        _Err = "El producto no existe"
                    End If
                Else
                    _Err = "La cantidad debe ser mayo a 0"
                End If
            Else
                _Err = "La cantidad debe ser numerica."
            End If
        Else
            If _Err = Nothing Then _Err = "El formato es incorrecto."
        End If

        objConfiguraCompania = Nothing
        objDBNew.Dispose()
        objDBNew = Nothing
        objVariables = Nothing

        ' Success goes back to the quantity phase without CantidadProducto, so the next product
        ' can be scanned and the totals refresh.
        If _Err = Nothing Then
            Response.Redirect("ra_EmpaqueSurtido.aspx?EtiquetaMaestra=" & txtEtiquetaMaestra.Text & "&IDDocumentoSalida=" & txtIDDocumentoSalida.Text & "&EtiquetaEmpaque=" & txtEtiquetaEmpaque.Text & "&CargaCamion=" & txtCargaCamion.Text & "&IDEstadoRegistroSurtido=" & txtIDEstadoRegistroSurtido.Text)
        Else
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=" & _Err)
        End If
    End Sub

    ''' <summary>
    ''' Moves Cantidad units of IDProducto from the pending rows of the stored master label and
    ''' document onto the packing label. Rows are consumed largest first. A row bigger than what
    ''' remains is split: a new row with the remaining quantity goes onto the packing label, and the
    ''' original keeps the rest. A row no bigger than what remains is relabelled whole. Every move
    ''' is logged through AgregaTransConjunto. Returns the accumulated error text, which is empty or
    ''' Nothing on success.
    ''' </summary>
    Private Function EmpaqueProducto(ByRef IDProducto As String, ByRef Cantidad As Double) As String
        Dim _str As String
        Dim objDBNew As New DBNew_Class
        Dim objVariables As New VariablesRF_Class
        Dim objRegistroSurtido As RegistroSurtido_Class
        Dim objSubRegistroSurtido As RegistroSurtido_Class
        Dim objDetalleEmbarque As DetalleEmbarque_Class
        Dim _Err As String
        Dim ds_RegSur As DataSet
        Dim _CantidadTotal As Double
        Dim _Cantidad As Double = 0
        Dim _ValorEmpacar As Double = 0
        Dim i_IDEstadoRegistroSurtido As Integer = 0

        _str = "  SELECT ISNULL(SUM(CantidadSurtida),0)Cantidad FROM REGISTROSURTIDO(NOLOCK)WHERE ETIQUETAMAESTRA='" & SqlTexto(objVariables.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")) & "'"
        _str += " AND IDESTADOREGISTROSURTIDO=2 AND IDPRODUCTO='" & SqlTexto(IDProducto) & "' AND IDDOCUMENTOSALIDA='" & SqlTexto(objVariables.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
        ' The total pending quantity for this product; zero means nothing of it is left to pack.
        _CantidadTotal = CDbl(objDBNew.ObtienePrimerDato(_str))
        'El query anterior lo cambiamos solo IDConjunto y EtiquetaMaestra en IDEstadoRegistroSurtido pasa de 1 a 2 y estando empaque 3
        If _CantidadTotal > 0 Then
            'Esto por si el producto ya no esta en la etiqueta, le pasemos cantidad mayO
            If _CantidadTotal >= Cantidad Then
                _str = "  SELECT RS.*,CS.CONFIRMAPRODUCTOEMPAQUE FROM REGISTROSURTIDO RS(NOLOCK)"
                _str += "     INNER JOIN DOCUMENTOSALIDA DS(NOLOCK)ON DS.IDDOCUMENTOSALIDA=RS.IDDOCUMENTOSALIDA AND DS.IDCOMPANIA=RS.IDCOMPANIA"
                _str += "     INNER JOIN CONFIGURACIONSURTIDO CS(NOLOCK)ON CS.IDBODEGA=DS.IDBODEGA AND CS.IDCOMPANIA=DS.IDCOMPANIA AND CS.IDTIPOSALIDA=DS.IDTIPOSALIDA"
                _str += " WHERE RS.ETIQUETAMAESTRA='" & SqlTexto(objVariables.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")) & "'"
                _str += "     AND RS.IDESTADOREGISTROSURTIDO=2 AND RS.IDPRODUCTO='" & SqlTexto(IDProducto) & "' AND RS.IDDOCUMENTOSALIDA='" & SqlTexto(objVariables.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
                ' Taking the largest rows first means fewer rows need to be split.
                _str += " ORDER BY RS.CantidadSurtida DESC"
                ds_RegSur = objDBNew.ObtienConsulta(_str)
                If ds_RegSur.Tables(0).Rows.Count > 0 Then
                    _ValorEmpacar = Cantidad
                    For i As Integer = 0 To ds_RegSur.Tables(0).Rows.Count - 1
                        _Cantidad = ds_RegSur.Tables(0).Rows(i).Item("CantidadSurtida").ToString
                        'aqui implementamos si es que NO se puede relacionas las partes de un producto entonces mandamos la bandera para que no sigua adelante
                        If ((_CantidadTotal > _ValorEmpacar Or (ds_RegSur.Tables(0).Rows(i)("CONFIRMAPRODUCTOEMPAQUE").ToString = "SI" And IsNothing(Request("CONFIRMAPRODUCTOEMPAQUE")))) And IsNothing(Request("ConfirmaDatos"))) Then
                            objSubRegistroSurtido = Nothing
                            objRegistroSurtido = Nothing
                            objDBNew.Dispose()
                            objDBNew = Nothing
                            Response.Redirect("ra_EmpaqueSurtido.aspx?EtiquetaMaestra=" & objVariables.ObtieneValor(User.Identity.Name, "EtiquetaMaestra") & "&IDDocumentoSalida=" & objVariables.ObtieneValor(User.Identity.Name, "IDDocumentoSalida") & "&EtiquetaEmpaque=" & objVariables.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque") & "&CargaCamion=" & txtCargaCamion.Text & "&IDEstadoRegistroSurtido=" & txtIDEstadoRegistroSurtido.Text & "&CantidadProducto=" & txtCantidadProducto.Text & "&ConfirmaProductoEmpaque=" & ds_RegSur.Tables(0).Rows(i)("CONFIRMAPRODUCTOEMPAQUE").ToString & "&IDProducto=" & IDProducto & "&CantidadTotal=" & _CantidadTotal.ToString & "&Cantidad=" & Cantidad.ToString)
                        End If
                        objSubRegistroSurtido = New RegistroSurtido_Class
                        objRegistroSurtido = New RegistroSurtido_Class
                        ' The truck-load flag is looked up only once, from the first row's
                        ' shipment detail, and is then carried in the text box and the URLs.
                        If txtCargaCamion.Text = Nothing Then
                            objDetalleEmbarque = New DetalleEmbarque_Class
                            objDetalleEmbarque.IDEmbarque = ds_RegSur.Tables(0).Rows(i).Item("IDEmbarque").ToString
                            objDetalleEmbarque.IDDetalleEmbarque = CLng(ds_RegSur.Tables(0).Rows(i).Item("IDDetalleEmbarque").ToString)
                            objDetalleEmbarque.SeleccionaProceso()
                            txtCargaCamion.Text = objDetalleEmbarque.CargaCamion
                            objDetalleEmbarque = Nothing
                        End If

                        ' The closing state is decided only once and is kept both in the text box
                        ' and in the user variable that cmdCerrarEtiqueta_Click applies when the
                        ' label is closed.
                        If txtIDEstadoRegistroSurtido.Text = Nothing Then
                            'Esto dado el caso de que solo tengamos que empacar un producto se determina el estado de surtido se lo asigna en lo que se cierra la etiqueta,
                            'nada mas para el primer producto todos lo demas estan en estado 3 Empacado
                            'Criterio surtido si se pesa
                            Dim _ObjCriterioSurtido As New CriterioSurtido_Class
                            With _ObjCriterioSurtido
                                .IDCompania = Session("Cia")
                                .IDProducto = IDProducto
                                .SeleccionaProceso()

                                If (_ObjCriterioSurtido.Pesar = "SI") Then
                                    'lo bandeamos como que ya fue pesado y colocado en la tarima
                                    txtIDEstadoRegistroSurtido.Text = 4
                                    objVariables.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", 4)
                                Else
                                    If txtCargaCamion.Text = "SI" Then
                                        'lo bandeamos como que ya fue leido para cargarse en el camion
                                        txtIDEstadoRegistroSurtido.Text = 5
                                        objVariables.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", 5)
                                    Else
                                        'Esto pasa cuando solo se surte una pieza o menor a igual que lo que surtio el operador y solo hay un producto, entonces se asigna por defecto
                                        'para pasarlo a 7
                                        'Aqui lo bandeamos como que esta empacado por defecto 
                                        txtIDEstadoRegistroSurtido.Text = 7
                                        objVariables.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", 7)
                                    End If
                                End If
                            End With

                        End If

                        ' Reloads the row through RegistroSurtido_Class by its document, detail,
                        ' subdetail and timestamp so it can be edited or copied.
                        Dim _IDConjunto As String = ds_RegSur.Tables(0).Rows(i).Item("IDConjunto").ToString
                        objRegistroSurtido.IDDocumentoSalida = ds_RegSur.Tables(0).Rows(i).Item("IDDocumentoSalida").ToString
                        objRegistroSurtido.IDDetalleSalida = ds_RegSur.Tables(0).Rows(i).Item("IDDetalleSalida").ToString
                        objRegistroSurtido.IDSubDetalleSalida = ds_RegSur.Tables(0).Rows(i).Item("IDSubDetalleSalida").ToString
                        objRegistroSurtido.FechaHoraSurtido = CDate(ds_RegSur.Tables(0).Rows(i).Item("FechaHoraSurtido").ToString)
                        objRegistroSurtido.SeleccionaProceso()
                        If objRegistroSurtido.Err = False Then
                            ' Split case: for example, with a row of 8 and 3 still requested, a
                            ' new row of 3 goes onto the packing label in state 3, the original
                            ' drops to 5, and the loop ends because the request is met.
                            If _Cantidad > Cantidad Then
                                objSubRegistroSurtido.Copia(objRegistroSurtido)
                                ' The labels are swapped: EtiquetaEmpaque takes the old master
                                ' label and EtiquetaMaestra becomes the packing label.
                                ' CargaDetEmpacado, EtiquetaPendiente and DatosEtiquetaEmpaque all
                                ' depend on this swap.
                                objSubRegistroSurtido.EtiquetaEmpaque = objRegistroSurtido.EtiquetaMaestra
                                objSubRegistroSurtido.EtiquetaMaestra = objVariables.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")
                                objSubRegistroSurtido.FechaHoraSurtido = Now
                                objSubRegistroSurtido.CantidadSurtida = Cantidad
                                objSubRegistroSurtido.IDUsuario = User.Identity.Name
                                objSubRegistroSurtido.IDEstadoRegistroSurtido = 3
                                objSubRegistroSurtido.Agrega()
                                If objSubRegistroSurtido.Err = False Then
                                    objRegistroSurtido.CantidadSurtida = objRegistroSurtido.CantidadSurtida - Cantidad
                                    objRegistroSurtido.Modifica()
                                    If objRegistroSurtido.Err = False Then
                                        AgregaTransConjunto(_IDConjunto, Cantidad, objRegistroSurtido)
                                    Else
                                        _Err = objRegistroSurtido.ErrorStr
                                    End If
                                    Exit For
                                Else
                                    _Err = objSubRegistroSurtido.ErrorStr
                                End If
                            Else
                                ' Whole-row case: for example, with rows of 5 and 4 and 7
                                ' requested, the row of 5 moves whole leaving 2, then the row of 4
                                ' is split into 2 moved and 2 kept.
                                If _Cantidad <= Cantidad Then
                                    objRegistroSurtido.EtiquetaEmpaque = objRegistroSurtido.EtiquetaMaestra
                                    objRegistroSurtido.EtiquetaMaestra = objVariables.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")
                                    objRegistroSurtido.IDUsuario = User.Identity.Name
                                    objRegistroSurtido.IDEstadoRegistroSurtido = 3
                                    objRegistroSurtido.CantidadSurtida = _Cantidad
                                    objRegistroSurtido.Modifica()
                                    AgregaTransConjunto(_IDConjunto, _Cantidad, objRegistroSurtido)
                                End If
                            End If
                            ' Errors are appended, so one problem with a row does not hide an
                            ' earlier one.
                            _Err = _Err & objRegistroSurtido.ErrorStr
                        Else
                            _Err = objRegistroSurtido.ErrorStr
                            Exit For
                        End If
                        ' Subtracts what this row supplied; the split branch has already left the
                        ' loop before reaching here.
                        Cantidad = Cantidad - _Cantidad
                        If Cantidad <= 0 Then Exit For
                        objSubRegistroSurtido = Nothing
                        objRegistroSurtido = Nothing
                    Next
                Else
                    _Err = "La etiqueta maestra no contiene producto para empacar."
                End If
            Else
                _Err = "La cantidad es mayor a la del surtido."
            End If
        Else
            _Err = "Este producto no requiere ser empacado."
        End If

        objSubRegistroSurtido = Nothing
        objRegistroSurtido = Nothing
        objVariables = Nothing
        objDBNew.Dispose()
        objDBNew = Nothing

        Return _Err
    End Function

    ''' <summary>
    ''' Logs a packing transaction built from the Conjunto record, with the quantity, the document
    ''' keys and the packing label as container. If adding the transaction fails, the error text is
    ''' written into the Conjunto's Nota2 instead of being passed back; every path returns True.
    ''' </summary>
    Private Function AgregaTransConjunto(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef _registroSurtido As RegistroSurtido_Class) As Boolean
        Dim objConjunto As New Conjunto_Class
        Dim objTransConjunto As New TransConjunto_Class
        Dim objVariables As New VariablesRF_Class
        Dim objDBNew As New DBNew_Class

        objConjunto.IDConjunto = _IDConjunto
        objConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        objTransConjunto.CopiaConjunto(objConjunto)
        objTransConjunto.FechaHora = Date.Now
        objTransConjunto.IDUsuario = User.Identity.Name
        objTransConjunto.IDTipoTransaccion = 66
        objTransConjunto.IDRol = 1
        objTransConjunto.Cantidad = _Cantidad
        objTransConjunto.IDDocumentoSalida = _registroSurtido.IDDocumentoSalida
        objTransConjunto.IDDetalleSalida = _registroSurtido.IDDetalleSalida
        objTransConjunto.IDSubdetalleSalida = _registroSurtido.IDSubDetalleSalida
        objTransConjunto.IDContenedor = objVariables.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")
        objTransConjunto.Agrega()
        If objTransConjunto.Err = True Then
            objConjunto.Nota2 = "Error Empaque: " & objTransConjunto.ErrorStr
            objConjunto.Modifica()
        End If

        objVariables = Nothing
        objConjunto = Nothing
        objTransConjunto = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Totals the pieces and weight of everything whose EtiquetaMaestra is the packing label.
    ''' Weight is quantity times product weight, with a missing weight counted as 0, rounded to 2
    ''' decimals. For example, 3 units at 1.25 and 2 at 0.5 give 5 pieces and 4.75. An aggregate
    ''' without GROUP BY returns a single row, so the loop fills the labels once. With no rows, the
    ''' sums are empty, which the close handler treats as an empty label.
    ''' </summary>
    Private Sub DatosEtiquetaEmpaque()
        Dim objDBNew As New DBNew_Class
        Dim v_Query As String
        Dim ds_RegSurt As DataTable
        Dim objVariables As New VariablesRF_Class

        v_Query = "  SELECT SUM(RS.CANTIDADSURTIDA)CANTIDAD,CAST(SUM(RS.CANTIDADSURTIDA*ISNULL(P.PESO,0))AS NUMERIC(16,2))PESO "
        v_Query += " FROM REGISTROSURTIDO RS(NOLOCK)"
        v_Query += "     INNER JOIN PRODUCTO P(NOLOCK)ON P.IDPRODUCTO=RS.IDPRODUCTO AND P.IDCOMPANIA=RS.IDCOMPANIA"
        v_Query += " WHERE RS.ETIQUETAMAESTRA='" & SqlTexto(objVariables.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")) & "'"

        ds_RegSurt = objDBNew.ObtienConsulta(v_Query).Tables(0)
        If ds_RegSurt.Rows.Count > 0 Then
            For Each dr As DataRow In ds_RegSurt.Rows
                lblEtiquetaMaestra.Text = txtEtiquetaMaestra.Text
                lblEtiquetaEmpaque.Text = txtEtiquetaEmpaque.Text
                lblPeso.Text = dr.Item("PESO").ToString
                lblPiezas.Text = dr.Item("CANTIDAD").ToString
                Exit For
            Next
        End If

        objDBNew.Dispose()
        objDBNew = Nothing
        objVariables = Nothing

    End Sub

    ''' <summary>
    ''' Looks for any open (state 3) row by this user in the session company. It rebuilds the step-3
    ''' URL by swapping the fields back: the row's EtiquetaEmpaque holds the original master label
    ''' and its EtiquetaMaestra holds the packing label. With several matches, the last row read
    ''' decides.
    ''' </summary>
    Private Sub EtiquetaPendiente()
        Dim objDBNew As New DBNew_Class
        Dim v_Query As String
        Dim ds_RegSurt As DataTable
        Dim v_NewPag As String

        v_Query = "  SELECT TOP 1 * FROM REGISTROSURTIDO(NOLOCK)"
        v_Query += " WHERE IDESTADOREGISTROSURTIDO=3 AND IDUsuario='" & SqlTexto(User.Identity.Name) & "'"
        v_Query += " AND IDCompania=" & Session("Cia")

        ds_RegSurt = objDBNew.ObtienConsulta(v_Query).Tables(0)
        If ds_RegSurt.Rows.Count > 0 Then
            For Each dr As DataRow In ds_RegSurt.Rows
                'Hay etiquetas sin cerrar
                v_NewPag = "ra_EmpaqueSurtido.aspx?EtiquetaMaestra=" & dr.Item("EtiquetaEmpaque").ToString & _
                          "&IDDocumentoSalida=" & dr.Item("IDDocumentoSalida").ToString & _
                          "&EtiquetaEmpaque=" & dr.Item("EtiquetaMaestra").ToString
            Next
        End If

        objDBNew.Dispose()
        objDBNew = Nothing

        If v_NewPag <> Nothing Then Response.Redirect(v_NewPag)

    End Sub

    ''' <summary>
    ''' Asks GeneraEtiqueta_Class for the packing list of the packing label, using the user's first
    ''' warehouse row and the session company.
    ''' </summary>
    Private Sub ListaDeEmpaque()
        Dim objGeneraEitqueta As New GeneraEtiqueta_Class
        Dim objDBNew As New DBNew_Class
        Dim _IDBodega As Long
        Dim _IDCompania As Long = Session("Cia")
        Dim _IDUsuario As String = User.Identity.Name

        _IDBodega = CLng(objDBNew.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & SqlTexto(User.Identity.Name) & "'"))

        objGeneraEitqueta.ListaDeEmpaque(_IDBodega, _IDCompania, _IDUsuario, txtEtiquetaEmpaque.Text, 1, 1)

        objDBNew.Dispose()
        objGeneraEitqueta = Nothing
    End Sub

    ''' <summary>
    ''' Generates a packing label for the user's warehouse. The stored EtiquetaMaestra value is
    ''' passed when it is numeric, and 1 is passed otherwise. A generation error is shown as a
    ''' message.
    ''' </summary>
    Private Sub GeneraEtiqueta()
        Dim objGeneraEitqueta As New GeneraEtiqueta_Class
        Dim objDBNew As New DBNew_Class
        Dim _IDBodega As Long
        Dim _IDCompania As Long = Session("Cia")
        Dim _IDUsuario As String = User.Identity.Name
        Dim _NewEtiqueta As Long

        Dim objVariables As New VariablesRF_Class
        _IDBodega = CLng(objDBNew.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & SqlTexto(User.Identity.Name) & "'"))

        If IsNumeric(objVariables.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")) = False Then
            'solo lo hacemos si el valor de la variable etiquetamaestra no este llenado
            _NewEtiqueta = 1
        Else
            ' Assigning the stored text to a Long converts it; for example "12" becomes 12, and
            ' Fix then drops any fraction.
            _NewEtiqueta = objVariables.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")
        End If
        objGeneraEitqueta.EtiquetaEmpaque(_IDBodega, _IDCompania, _IDUsuario, Fix(_NewEtiqueta))

        objDBNew.Dispose()
        If objGeneraEitqueta.Err = True Then
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=" & objGeneraEitqueta.ErrorStr)
        End If

        objGeneraEitqueta = Nothing
        objVariables = Nothing
    End Sub

    Protected Sub cmdImprimeEtiEmpaque_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdImprimeEtiEmpaque.Click
        'Genera un folio y solicita la etiqueta de empaque
        Call GeneraEtiqueta()
        ' Clears the master-label box after generation.
        txtEtiquetaMaestra.Text = Nothing
    End Sub

    Protected Sub cmdAceptarCantidadMenor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarCantidadMenor.Click
        ' Resends every value plus ConfirmaDatos=1, which CargaForm routes straight into
        ' AceptarCantProducto without asking again.
        Response.Redirect("ra_EmpaqueSurtido.aspx?EtiquetaMaestra=" & txtEtiquetaMaestra.Text & "&IDDocumentoSalida=" & txtIDDocumentoSalida.Text & "&EtiquetaEmpaque=" & txtEtiquetaEmpaque.Text & "&CargaCamion=" & txtCargaCamion.Text & "&IDEstadoRegistroSurtido=" & txtIDEstadoRegistroSurtido.Text & "&CantidadProducto=" & txtCantidadProducto.Text & "&ConfirmaDatos=1")
    End Sub

    Protected Sub cmdVistaEtiMaestra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdVistaEtiMaestra.Click
        ' The Vista parameter puts CargaForm into view mode for this master label and document.
        Response.Redirect("ra_EmpaqueSurtido.aspx?EtiquetaMaestra=" & txtEtiquetaMaestra.Text & "&IDDocumentoSalida=" & txtIDDocumentoSalida.Text & "&Vista=1")
    End Sub

    ''' <summary>
    ''' Closes the packing label. lblPiezas was filled by DatosEtiquetaEmpaque during this same
    ''' request's Page_Load, so an empty or zero count stops here. It then takes the earliest open
    ''' row, determines the truck-load flag and closing state if they are still unknown, sets every
    ''' row of the packing label to that state, and queues the label for loading. Finally, it prints
    ''' the packing list and returns to the master-label check.
    ''' </summary>
    Protected Sub cmdCerrarEtiqueta_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCerrarEtiqueta.Click
        'verificamos que si se empaco algo
        If Not IsNumeric(lblPiezas.Text) Then
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=La etiqueta de empaque esta vacia")
        Else
            If CDbl(lblPiezas.Text) <= 0 Then
                Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=La etiqueta de empaque esta vacia")
            End If
        End If
        Dim _objVariables As New VariablesRF_Class
        Dim _Err As String
        Dim _ObjDetalleEmbarque As DetalleEmbarque_Class
        Dim _objRegistroSurtido As RegistroSurtido_Class
        Dim objDBNew As New DBNew_Class
        Dim dr As DataTable
        Dim Row As DataRow
        Dim v_Query As String

        ' Only the earliest open row is read; the update below applies to all rows carrying the
        ' packing label.
        v_Query = "  SELECT TOP 1 * FROM REGISTROSURTIDO(NOLOCK)WHERE ETIQUETAMAESTRA='" & SqlTexto(_objVariables.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")) & "'"
        v_Query += " AND IDESTADOREGISTROSURTIDO=3 AND IDDOCUMENTOSALIDA='" & SqlTexto(_objVariables.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
        v_Query += " ORDER BY FechaHoraSurtido "

        dr = objDBNew.ObtienConsulta(v_Query).Tables(0)

        If dr.Rows.Count > 0 Then
            For Each Row In dr.Rows
                'Buscamos el estado de carga carga camion
                If txtCargaCamion.Text = Nothing Then
                    _ObjDetalleEmbarque = New DetalleEmbarque_Class
                    _ObjDetalleEmbarque.IDEmbarque = Row.Item("IDEmbarque").ToString
                    _ObjDetalleEmbarque.IDDetalleEmbarque = CLng(Row.Item("IDDetalleEmbarque").ToString)
                    _ObjDetalleEmbarque.SeleccionaProceso()
                    txtCargaCamion.Text = _ObjDetalleEmbarque.CargaCamion
                    _ObjDetalleEmbarque = Nothing
                End If
                'Buscamos el estado de surtido
                If txtIDEstadoRegistroSurtido.Text = Nothing Then
                    'Buscamos si el producto se pesa
                    Dim _ObjCriterioSurtido As New CriterioSurtido_Class
                    With _ObjCriterioSurtido
                        .IDCompania = Session("Cia")
                        .IDProducto = Row("IDProducto").ToString
                        .SeleccionaProceso()

                        If (_ObjCriterioSurtido.Pesar = "SI") Then
                            'lo bandeamos como que ya fue pesado y colocado en la tarima
                            _objVariables.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", 4)
                            txtIDEstadoRegistroSurtido.Text = 4
                        Else
                            If txtCargaCamion.Text = "SI" Then
                                'lo bandeamos como que ya fue leido para cargarse en el camion
                                _objVariables.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", 5)
                                txtIDEstadoRegistroSurtido.Text = 5
                            Else
                                'Aqui lo bandeamos como que esta empacado
                                _objVariables.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", 7)
                                txtIDEstadoRegistroSurtido.Text = 7
                            End If
                        End If
                    End With
                End If
                'cerramos la etiqueta
                _objRegistroSurtido = New RegistroSurtido_Class
                _objRegistroSurtido.EtiquetaMaestra = _objVariables.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")
                _objRegistroSurtido.IDCompania = Session("Cia")
                _objRegistroSurtido.IDBodega = CLng(Row.Item("IDBodega").ToString)
                'Aqui cerramos la etiqueta que esta en el registro surtido, los cerramos por la etiquetamaestra y su IDBodega
                _objRegistroSurtido.IDEstadoRegistroSurtido = CInt(_objVariables.ObtieneValor(User.Identity.Name, "IDEstadoRegistroSurtido"))
                _objRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.EstadoRegistroSurtidoXEtiqueta)
                If _objRegistroSurtido.Err = False Then
                    ' Registers the now closed packing label for truck loading.
                    General_Module.InsertaEtiquetaMaestraCarga(_objRegistroSurtido.EtiquetaMaestra)
                Else
                    _Err = _objRegistroSurtido.ErrorStr
                End If
                Exit For
            Next
        Else
            'Aqui si no se surtio nada y se quiere cerrar la etiqueta
            objDBNew.Dispose()
            objDBNew = Nothing
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=La etiqueta de empaque esta vacia")
        End If
        objDBNew.Dispose()
        objDBNew = Nothing
        _objRegistroSurtido = Nothing
        _ObjDetalleEmbarque = Nothing
        _objVariables = Nothing

        If _Err = Nothing Then
            ' After the packing list, cmdAceptarEtiqMaestra_Click redirects back to the document
            ' step for the same master label, or shows a message if nothing of it remains pending.
            Call ListaDeEmpaque()
            cmdAceptarEtiqMaestra_Click(sender, e)
            Response.Redirect("ra_EmpaqueSurtido.aspx")
        Else
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=" & _Err)
        End If
    End Sub

    ''' <summary>
    ''' Blocks cancelling once rows from this master label are open (state 3) on a packing label;
    ''' otherwise it restarts the page with no parameters.
    ''' </summary>
    Protected Sub cmdCancelarCantProducto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarCantProducto.Click
        Dim o_DBNew As New DBNew_Class
        Dim v_Query As String
        Dim o_VariablesRF As New VariablesRF_Class

        v_Query = "  SELECT RS.IDEstadoRegistroSurtido"
        v_Query += " FROM RegistroSurtido RS(NOLOCK)"
        v_Query += " WHERE RS.etiquetaempaque = '" & SqlTexto(o_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")) & "'"
        v_Query += "   AND RS.IDDocumentoSalida = '" & SqlTexto(o_VariablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
        v_Query += "   AND RS.IDEstadoRegistroSurtido =3"
        If o_DBNew.ObtienConsulta(v_Query).Tables(0).Rows.Count > 0 Then
            o_DBNew.Dispose()
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=El empaque ya ha iniciado y no ha sido cerrado")
        Else
            o_DBNew.Dispose()
            Response.Redirect("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido.aspx")
        End If
        o_VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Adds a scanned master label to the multiple-label list once it is confirmed to have state-2
    ''' rows. It switches the user to multiple-label mode and redirects to the document step, which
    ''' lists documents across every collected label.
    ''' </summary>
    Protected Sub cmdAgregaEtiqMaestra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAgregaEtiqMaestra.Click

        If Len(txtEtiquetaMaestra.Text.Trim) = 0 Then
            Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=No se ha especificado la etiqueta maestra.")
        Else
            Dim o_DBNew As New DBNew_Class
            Dim v_Query As String = ""
            Dim v_RowsNum As String = ""
            Dim o_VariablesRF As New VariablesRF_Class

            'Verificamos que la etiqueta maestra tenga algo que empaquetar
            v_Query = "  SELECT Count(*)"
            v_Query += " FROM RegistroSurtido(NOLOCK)"
            v_Query += " WHERE EtiquetaMaestra = '" & SqlTexto(txtEtiquetaMaestra.Text.Trim) & "'"
            v_Query += "   AND IDEstadoRegistroSurtido=2"

            v_RowsNum = o_DBNew.ObtienePrimerDato(v_Query)
            Call o_DBNew.Dispose()
            If IsNumeric(v_RowsNum) Then
                If CInt(v_RowsNum) > 0 Then
                    Dim _EtiquetaMaestras As String
                    ' The first time, the list is empty and _EtiquetaMaestras stays Nothing, so
                    ' storing B2 gives just 'B2'. With 'A1' already stored, the result is
                    ' 'A1','B2'.
                    If o_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple") <> Nothing Then
                        _EtiquetaMaestras = o_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple") & ","
                    End If
                    o_VariablesRF.Escribe(User.Identity.Name, "EmpaqueMultipleEtiqueta", "SI")
                    o_VariablesRF.Escribe(User.Identity.Name, "EtiquetaMaestraMultiple", _EtiquetaMaestras & "'" & SqlTexto(txtEtiquetaMaestra.Text) & "'")
                    Response.Redirect("ra_EmpaqueSurtido.aspx?EtiquetaMaestra=" & txtEtiquetaMaestra.Text)
                Else
                    Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=No tiene productos para empacar la etiqueta maestra.")
                End If
            Else
                Response.Redirect("ra_EmpaqueSurtido.aspx?Mensaje=No tiene productos para empacar la etiqueta maestra.")
            End If
            o_VariablesRF = Nothing

        End If

    End Sub

#End Region


End Class
