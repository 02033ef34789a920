' Code-behind for a web page that prints pre-receipt labels for a pending receiving document in a
' chosen warehouse. The filter button checks the warehouse and document, loads the printer list,
' and fills a drop-down with the document's pending lines. Picking a line refreshes its imported
' quantity, lots and count of labels already printed. Accept checks the requested label count
' against the allowed limit, registers the pre-receipt to obtain a starting folio, builds one
' label text per folio and sends the file to the selected printer. Every request first passes the
' permission check in Page_Load.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient

Public Class ent_PreingresoDoctoIngreso
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, before anything else in Page_Load. On a postback it first calls
    ''' EliminaCookie, then checks the user name and the Session "Rol" value with Valida, and sends
    ''' the user to the invalid-access page when that check fails.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim myLogin As New Seguridad_Class
        If Page.IsPostBack Then myLogin.EliminaCookie(Page)
        If Not myLogin.Valida(User.Identity.Name, Session("Rol"), 1, 2, 36) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        myLogin = Nothing
    End Sub

    ''' <summary>
    ''' Both inputs must be present before any lookup: the warehouse text must be numeric, and the
    ''' search text must not be empty (in VB an empty string equals Nothing). The printer list is
    ''' loaded before the filter, so it follows the warehouse that was just entered.
    ''' </summary>
    Private Sub cmdAplicaFiltro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.Click
        If IsNumeric(txtIDBodega.Text) Then
            If txtBusqueda.Text <> Nothing Then
                CargaComboImpresora()
                AplicaFiltro()
            Else
                Common_Class.DisplayMsg(Me, "Mensaje del proceso", "Debe indicar un documento de ingreso", False)
                Exit Sub
            End If
        Else
            Common_Class.DisplayMsg(Me, "Mensaje del proceso", "Debe seleccionar la bodega", False)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Reads only the first row returned for the document. The document's PreIngreso column must be
    ''' exactly "SI" before its pending lines are loaded. A null dataset, a dataset with no table
    ''' and a table with no rows all show the same not-found message.
    ''' </summary>
    Private Sub AplicaFiltro()
        Dim _DocumentoIngreso As New DocumentoIngreso_Class
        Dim _DetalleIngreso As New DetalleIngreso_Class
        Dim ds As DataSet

        _DocumentoIngreso.IDBodega = txtIDBodega.Text
        _DocumentoIngreso.IDCompania = Session("Cia")
        ' Single quotes are stripped and the text is trimmed before it is used as the document
        ' key.
        _DocumentoIngreso.IDDocumentoIngreso = txtBusqueda.Text.Replace("'", "").Trim
        ds = _DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConAnden)
        If Not _DocumentoIngreso.Err Then
            If Not ds Is Nothing Then
                If ds.Tables.Count > 0 Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        If CStr(ds.Tables(0).Rows(0)("PreIngreso")) = "SI" Then
                            ' The document ID from the database row, not the typed search text, is
                            ' stored in txtDocto. Every later handler reads the document from
                            ' txtDocto.
                            txtDocto.Text = CStr(ds.Tables(0).Rows(0)("IDDocumentoIngreso"))
                            _DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
                            _DetalleIngreso.CampoOrdena = "IDDocumentoIngreso, IDDetalleIngreso"
                            _DetalleIngreso.TipoOrdena = "ASC"
                            ds = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPendientes)
                            If Not _DetalleIngreso.Err Then
                                If Not CargaComboDetalle(ds, _DetalleIngreso) Then
                                    Common_Class.DisplayError(Me, "No existen productos pendientes por recibir.", False)
                                End If
                            Else
                                Common_Class.DisplayError(Me, _DetalleIngreso.ErrorStr, False)
                            End If
                        Else
                            Common_Class.DisplayError(Me, "El preingreso para este DocumentoIngreso no esta permitido.", False)
                        End If
                    Else
                        Common_Class.DisplayMsg(Me, "Mensaje del proceso", "No se encontro el documento de ingreso", False)
                    End If
                Else
                    Common_Class.DisplayMsg(Me, "Mensaje del proceso", "No se encontro el documento de ingreso", False)
                End If
            Else
                Common_Class.DisplayMsg(Me, "Mensaje del proceso", "No se encontro el documento de ingreso", False)
            End If
        Else
            Common_Class.DisplayError(Me, _DocumentoIngreso.ErrorStr, False)
        End If

        ds = Nothing
        _DetalleIngreso = Nothing
        _DocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the line drop-down so that each item shows "line product name" and has the line ID
    ''' as its value. It returns True only when at least one row was loaded.
    ''' </summary>
    Private Function CargaComboDetalle(ByRef ds As DataSet, ByRef _DetalleIngreso As DetalleIngreso_Class) As Boolean
        Dim regs As Integer
        CargaComboDetalle = False

        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    ddlDetalleIngreso.Items.Clear()
                    For regs = 0 To ds.Tables(0).Rows.Count - 1
                        ' The first row becomes the selected item after the list is rebuilt, so
                        ' its imported quantity, lots and printed-label count fill the text boxes.
                        ' Without this they would not match the shown selection until the user
                        ' changes it.
                        If regs = 0 Then
                            ' The line ID must be set before CuentaPorCondicion runs, so the label
                            ' count is taken for this line.
                            _DetalleIngreso.IDDetalleIngreso = ds.Tables(0).Rows(regs)("IDDetalleIngreso")
                            txtEtiquetasImpresas.Text = _DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaEtiquetasPreingreso)
                            txtCantidadImportada.Text = IIf(ds.Tables(0).Rows(regs).IsNull("CantidadImportada"), Nothing, ds.Tables(0).Rows(regs)("CantidadImportada").ToString)
                            txtLoteProveedor.Text = IIf(ds.Tables(0).Rows(regs).IsNull("LoteProveedor"), Nothing, ds.Tables(0).Rows(regs)("LoteProveedor"))
                            txtLoteFabricante.Text = IIf(ds.Tables(0).Rows(regs).IsNull("LoteFabricante"), Nothing, ds.Tables(0).Rows(regs)("LoteFabricante"))
                        End If
                        ddlDetalleIngreso.Items.Add(ds.Tables(0).Rows(regs)("IDDetalleIngreso").ToString + " " + ds.Tables(0).Rows(regs)("IDProducto") + " " + ds.Tables(0).Rows(regs)("NombreProducto"))
                        ddlDetalleIngreso.Items(ddlDetalleIngreso.Items.Count - 1).Value = ds.Tables(0).Rows(regs)("IDDetalleIngreso").ToString
                    Next
                    CargaComboDetalle = True
                End If
            End If
        End If

    End Function

    Private Sub CargaComboImpresora()
        Dim _Impresora As New Impresora_Class

        If IsNumeric(txtIDBodega.Text) Then
            _Impresora.IDBodega = txtIDBodega.Text
            _Impresora.CargaComboDB(ddlIDImpresora)
        End If

        _Impresora = Nothing
    End Sub

    ''' <summary>
    ''' Both the document and the selected line ID are set on the query, and row 0 is then treated
    ''' as that line. Its printed-label count, imported quantity and lots are copied into the text
    ''' boxes. A null lot or quantity clears the matching box.
    ''' </summary>
    Private Sub ddlDetalleIngreso_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlDetalleIngreso.SelectedIndexChanged
        Dim _DetalleIngreso As New DetalleIngreso_Class
        Dim ds As DataSet

        _DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        _DetalleIngreso.IDDetalleIngreso = ddlDetalleIngreso.SelectedValue
        _DetalleIngreso.CampoOrdena = "IDDocumentoIngreso, IDDetalleIngreso"
        _DetalleIngreso.TipoOrdena = "ASC"
        ds = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPendientes)
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    txtEtiquetasImpresas.Text = _DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaEtiquetasPreingreso)
                    txtCantidadImportada.Text = IIf(ds.Tables(0).Rows(0).IsNull("CantidadImportada"), Nothing, ds.Tables(0).Rows(0)("CantidadImportada").ToString)
                    txtLoteProveedor.Text = IIf(ds.Tables(0).Rows(0).IsNull("LoteProveedor"), Nothing, ds.Tables(0).Rows(0)("LoteProveedor"))
                    txtLoteFabricante.Text = IIf(ds.Tables(0).Rows(0).IsNull("LoteFabricante"), Nothing, ds.Tables(0).Rows(0)("LoteFabricante"))
                End If
            End If
        End If

        ds = Nothing
        _DetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Registers and prints the requested number of labels for the selected line, but only if that
    ''' number fits within the line's remaining allowance.
    ''' </summary>
    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Dim _Preingreso As New Preingreso_Class
        Dim _CadenaEtiqueta As String
        Dim _CadenaArchivo As String = ""
        Dim retval As Boolean
        Dim i As Long = 0
        Dim _DBNew As New DBNew_Class
        Dim _PorcientoRecibo As Double = 0
        Dim _CantidadentoRecibo As Double = 0
        Dim _Sql As String = ""
        Dim _DetalleIngreso As New DetalleIngreso_Class
        Dim dsDetalle As DataSet
        Dim _CantidadImportada As Long = 0
        Dim _EtiquetasImpresas As Long = 0
        Dim _LineaEncontrada As Boolean = False
        If IsNumeric(txtCantidad.Text) Then
            _DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
            _DetalleIngreso.IDDetalleIngreso = ddlDetalleIngreso.SelectedValue
            _DetalleIngreso.CampoOrdena = "IDDocumentoIngreso, IDDetalleIngreso"
            _DetalleIngreso.TipoOrdena = "ASC"
            ' The pending lines are read again here instead of trusting the text boxes, so the
            ' limit uses current database values. _LineaEncontrada stays False if the selected
            ' line is no longer pending, and the request is then refused.
            dsDetalle = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPendientes)
            If Not _DetalleIngreso.Err AndAlso Not dsDetalle Is Nothing Then
                If dsDetalle.Tables.Count > 0 Then
                    For Each row As DataRow In dsDetalle.Tables(0).Rows
                        If row("IDDetalleIngreso").ToString = ddlDetalleIngreso.SelectedValue Then
                            If Not row.IsNull("CantidadImportada") Then
                                _CantidadImportada = CLng(row("CantidadImportada"))
                            End If
                            _EtiquetasImpresas = CLng(_DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaEtiquetasPreingreso))
                            _LineaEncontrada = True
                            Exit For
                        End If
                    Next
                End If
            End If
            dsDetalle = Nothing
            _DetalleIngreso = Nothing
            '++ Agregado 12/04/2011
            _Sql = "SELECT PorcentajeReciboAdicional FROM ConfiguracionIngreso CI"
            _Sql &= ControlChars.Tab & "INNER JOIN DocumentoIngreso DI on CI.IDTipoIngreso = DI.IDTipoIngreso"
            _Sql &= ControlChars.Tab & ControlChars.Tab & "       AND CI.IDBodega = DI.IDBodega AND DI.IDCompania = CI.IDCompania"
            _Sql &= " WHERE DI.IDDocumentoIngreso = '" & txtDocto.Text.Replace("'", "''") & "'"
            ' PorcentajeReciboAdicional is read from the receiving configuration that matches the
            ' document's receipt type, warehouse and company.
            _PorcientoRecibo = _DBNew.ObtienePrimerDato(_Sql)
            _CantidadentoRecibo = (_CantidadImportada * _PorcientoRecibo) / 100
            ' The allowance is the imported quantity plus the extra percentage, minus labels
            ' already printed. Example: imported 100, percentage 10, so the extra is 10; with 30
            ' labels printed, up to 80 are accepted and 81 shows the exceed message. Zero or
            ' negative quantities are refused.
            If _LineaEncontrada AndAlso CLng(txtCantidad.Text) > 0 AndAlso ((_CantidadImportada + _CantidadentoRecibo) - _EtiquetasImpresas) >= CLng(txtCantidad.Text) Then
                '-- Fin de agregado 12/04/2011
                _Preingreso.IDCompania = Session("Cia")
                _Preingreso.IDDocumentoIngreso = txtDocto.Text
                _Preingreso.IDDetalleIngreso = ddlDetalleIngreso.SelectedValue
                ' Agrega reserves the labels. The starting folio it sets in FolioInicial numbers
                ' the labels built below.
                _Preingreso.Agrega(txtCantidad.Text)

                If Not _Preingreso.Err Then
                    ' Builds one label template for the starting folio. The loop copies it once
                    ' per folio and swaps the "REPLACE(folio)" marker for each number. Example:
                    ' folio 500 and quantity 3 give labels numbered 500, 501 and 502.
                    retval = Imprimir(_Preingreso.FolioInicial, 1, _CadenaEtiqueta, ".txt")

                    For i = _Preingreso.FolioInicial To _Preingreso.FolioInicial + CInt(txtCantidad.Text) - 1
                        _CadenaArchivo += _CadenaEtiqueta.Replace("REPLACE(" & _Preingreso.FolioInicial & ")", i.ToString)
                    Next

                    ' The file is sent only if the template was built. Clearing the quantity and
                    ' running the filter again refreshes the lines and the printed-label counts.
                    If retval Then
                        GeneraArchivo(".txt", _CadenaArchivo, 1)
                        txtCantidad.Text = Nothing
                        cmdAplicaFiltro_Click(sender, e)
                    End If

                Else
                    Common_Class.DisplayError(Me, _Preingreso.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayMsg(Me, "Mensaje del proceso", "Excede el numero de etiquetas.", False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Mensaje del proceso", "La cantidad debe ser numerica.", False)
        End If

        _Preingreso = Nothing
    End Sub

    ''' <summary>
    ''' Fills _CadenaEtiqueta by reference with the label text that GeneraEtiqueta_Class.Conjunto
    ''' builds from the warehouse, Session company, receipt type, set ID and the user name shown on
    ''' the page. It shows the class's error and returns False when Err is set.
    ''' </summary>
    Private Function Imprimir(ByVal _IDConjunto As String, ByVal _IDTipoIngreso As Integer, ByRef _CadenaEtiqueta As String, ByRef _Extension As String) As Boolean
        Dim _GeneraEtiqueta As New GeneraEtiqueta_Class
        Dim _IDBodega As Long
        Dim _Cia As Long
        Dim _IDUsuario As String

        _IDBodega = txtIDBodega.Text
        _Cia = Session("Cia")
        _IDUsuario = lblUsuario.Text.Trim

        _GeneraEtiqueta.Conjunto(_IDBodega, _Cia, _IDTipoIngreso, _IDConjunto, _IDUsuario, 2, _CadenaEtiqueta, _Extension, True)
        If _GeneraEtiqueta.Err Then
            Common_Class.DisplayError(Me, _GeneraEtiqueta.ErrorStr, False)
            Imprimir = False
            Exit Function
        End If

        Imprimir = True
    End Function

    ''' <summary>
    ''' Hands the finished label text to GeneraEtiqueta_Class.GeneraArchivo as a set-type label with
    ''' sequence number 0. It shows the error and returns False when Err is set.
    ''' </summary>
    Private Function GeneraArchivo(ByVal _Extension As String, ByVal _CadenaEtiqueta As String, Optional ByVal iNumeroArchivo As Integer = 1) As Boolean
        Dim _GeneraEtiqueta As New GeneraEtiqueta_Class
        Dim _IDUsuario As String
        Dim _Consecutivo As Integer

        _IDUsuario = lblUsuario.Text.Trim
        _Consecutivo = 0

        ' The printer is assigned only when the drop-down has a selected value. Otherwise
        ' IDImpresora keeps whatever value the class starts with.
        If ddlIDImpresora.SelectedValue <> Nothing Then
            _GeneraEtiqueta.IDImpresora = ddlIDImpresora.SelectedValue
        End If

        _GeneraEtiqueta.GeneraArchivo(_IDUsuario, _Consecutivo, GeneraEtiqueta_Class.TipoEtiqueta.Conjunto, _
        _Extension, _CadenaEtiqueta, iNumeroArchivo)
        If _GeneraEtiqueta.Err Then
            Common_Class.DisplayError(Me, _GeneraEtiqueta.ErrorStr, False)
            GeneraArchivo = False
            Exit Function
        End If

        GeneraArchivo = True
    End Function

End Class
