' Prints detail labels for a packing master label. The user enters the master label and presses
' the filter button, which checks the picking records under that label and shows them grouped in
' the grid. The print button then generates one or more detail labels from them and sends them to
' the selected printer. On first load the page fills in the user's first warehouse, the session
' company and the printer list for that warehouse. The warehouse must come first because the
' printer list reads the warehouse box. Each filter disables printing, and printing is enabled
' again only when validation passes.
Option Strict On
Option Explicit On 

Imports System.Web.UI.WebControls


Public Class emp_ImpresionEmpaqueDetalle
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        '        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not Me.Page.IsPostBack Then
            ' Must run before CargaComboImpresora, which converts txtIDBodega.Text with CInt. If
            ' the user has no warehouse rows, the box keeps whatever text it already held.
            _usuarioBodega()
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            CargaComboImpresora()
        End If
    End Sub

    Private Sub InicializaForma()

        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Passed ByVal, so the shipment id that ValidaEmbarqueTerminado looks up never comes back
        ' here and this stays Nothing.
        Dim _IDEmbarque As String = Nothing
        Try
            cmdImprimir.Disabled = True
            If ValidaEmbarqueTerminado(_IDEmbarque) = True Then
                refreshGrid()
                cmdImprimir.Disabled = False
            End If
        Catch ex As Exception
            Common_Class.DisplayError(Me, "Error. " & ex.Message, False)
        End Try
    End Sub

    Private Sub cmdImprimir_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimir.ServerClick
        Try
            ' An empty grid means no successful filter has been applied to this label, so there is
            ' nothing to print.
            If DGDatos.Items.Count > 0 Then
                GeneraEtiqueta()
            End If
        Catch ex As Exception
            Common_Class.DisplayError(Me, "Error. " & ex.Message, False)
        End Try
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data items, so Items.Count holds every row bound
                ' on the current page.
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString
        End Select
    End Sub

    '#########################################################################################
    '                               Funciones propias




    Private Function ValidaEmbarqueTerminado(ByVal _IDEmbarque As String) As Boolean
        ' Returns True only when the label has picking records and a count finds no record whose
        ' EtiquetaMaestra is one of this label's packs in state 2. Quotes in the label are doubled
        ' so the text stays inside the SQL literal.
        Dim _DB As New DBNew_Class
        Dim strSQL As String
        ValidaEmbarqueTerminado = False

        strSQL = "SELECT Top 1 IDEmbarque FROM RegistroSurtido(NOLOCK)WHERE EtiquetaMaestra='" & txtEtiquetaEmpaque.Text.Replace("'", "''") & "'"
        _IDEmbarque = _DB.ObtienePrimerDato(strSQL)

        Dim _IDDetalleEmbarque As Long
        strSQL = "SELECT Top 1 IDDetalleEmbarque FROM RegistroSurtido(NOLOCK)WHERE EtiquetaMaestra='" & txtEtiquetaEmpaque.Text.Replace("'", "''") & "'"
        ' Val turns an empty or non-numeric result into 0 before CLng.
        _IDDetalleEmbarque = CLng(Val(_DB.ObtienePrimerDato(strSQL)))
        If _IDEmbarque.Trim <> "" Then
            strSQL = "  SELECT COUNT(*)FROM RegistroSurtido(NOLOCK)WHERE EtiquetaMaestra IN ("
            strSQL = strSQL & " SELECT EtiquetaEmpaque FROM RegistroSurtido(NOLOCK)"
            strSQL = strSQL & " WHERE EtiquetaMaestra='" & txtEtiquetaEmpaque.Text.Replace("'", "''") & "'"
            strSQL = strSQL & "     AND IDEstadoRegistroSurtido=2)"
            If CInt(_DB.ObtienePrimerDato(strSQL)) = 0 Then
                ValidaEmbarqueTerminado = True
                cmdImprimir.Disabled = False
            End If

            ' The shipment state check runs whether or not the count test passed. Its error is
            ' displayed but does not change the return value.
            Dim ST As New SurteTarea_Class
            ST.VerificaEstadoEmbarqueEmpaque(_IDEmbarque, _IDDetalleEmbarque)

            If ST.Err Then
                Common_Class.DisplayError(Me, ST.ErrorStr, False)
            End If

            ST = Nothing
        Else
            Common_Class.DisplayError(Me, "No Existen registros para la Etiqueta de Empaque.", False)
        End If

        _DB.Dispose()
        _DB = Nothing
    End Function

    Private Sub refreshGrid()
        Dim db As New DBNew_Class
        Dim rs As DataSet = Nothing
        Dim strSQL As String

        ' Groups on every descriptive column and sums CantidadSurtida. Several picking records for
        ' the same document line, lot, dock and weight therefore collapse into one grid row.
        strSQL = "  select RS.IDDocumentosalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida,RS.IDProducto,P.Nombre NombreProducto,RS.IDCompania,C.Nombre NombreCompania, B.IDBodega, B.Nombre NombreBodega," & vbCrLf
        strSQL = strSQL & "  RS.IDEmbarque,sum(RS.cantidadsurtida) CantidadSurtida,RS.EtiquetaMaestra,RS.IDEstadoCalidad,RS.IDTipoLote, RS.Lote,RS.IDAnden,RS.Peso" & vbCrLf
        strSQL = strSQL & "  from registrosurtido RS  inner join Bodega B on B.IDBodega=RS.IDBodega" & vbCrLf
        strSQL = strSQL & "  inner join Compania C on C.IDCompania=RS.IDCompania" & vbCrLf
        strSQL = strSQL & "   inner join Producto P on P.IDCompania=RS.IDCompania and P.IDProducto=RS.IDProducto" & vbCrLf
        strSQL = strSQL & " where etiquetamaestra='" & txtEtiquetaEmpaque.Text.Replace("'", "''") & "' " & vbCrLf
        strSQL = strSQL & "  group by RS.IDDocumentosalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida,RS.IDProducto,P.Nombre ,RS.IDCompania,C.Nombre , B.IDBodega, B.Nombre," & vbCrLf
        strSQL = strSQL & "  RS.IDEmbarque,RS.EtiquetaMaestra,RS.IDEstadoCalidad,RS.IDTipoLote, RS.Lote,RS.IDAnden,RS.Peso" & vbCrLf

        DGDatos.DataSource = db.ObtienConsulta(strSQL)
        Try
            DGDatos.DataBind()
        Catch ex As Exception
            ' A failed bind, such as a page index beyond the new result's page count, is retried
            ' from page 0, and the message is still shown.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, ex.Message, False)
        End Try
        ' An empty result is rebound with no source, so the grid shows no stale rows from an
        ' earlier label.
        If DGDatos.Items.Count < 1 Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
        If rs Is Nothing = False Then
            rs.Dispose()
            rs = Nothing
        End If
        db.Dispose()
        db = Nothing
    End Sub

    Private Function _ValidaEtiqueta() As Boolean
        Dim IDEtiqueta As Integer

        If IsNumeric(txtIDEtiquetaEmpaque.Text.Trim) Then
            IDEtiqueta = CInt(txtIDEtiquetaEmpaque.Text)
        End If
    End Function

    Private Function DetalleSurtidoEtiqueta() As DataSet
        Dim Objeto As New GeneraEtiqueta_Class
        Dim DB As New DBNew_Class
        ' The detail rows are fetched by the trimmed master label text, which is the same key the
        ' grid query uses.
        Dim DS As DataSet = Objeto.DetalleSurtidoEtiqueta(txtEtiquetaEmpaque.Text.Trim)
        DetalleSurtidoEtiqueta = DS

        If DS Is Nothing = False Then
            DS.Dispose()
            DS = Nothing
        End If

        DB.Dispose()
        DB = Nothing
    End Function

    Private Sub GeneraEtiqueta()
        Dim LsError As String = Nothing
        Dim Row As DataRow
        Dim IDEtiqueta As Integer = 0
        Dim LineasPorEtiqueta As Integer = 0
        Dim i As Integer

        Dim OGeneraEtiqueta As New GeneraEtiqueta_Class

        ' VB compares Nothing as an empty string, so only a blank ID is rejected here. A
        ' non-numeric ID reaches CInt below and throws, and cmdImprimir_ServerClick catches and
        ' displays the error.
        If txtIDEtiquetaEmpaque.Text.Trim <> Nothing Then
            OGeneraEtiqueta.IDImpresora = ddlIDImpresora.SelectedValue
            Dim DT As DataTable = DetalleSurtidoEtiqueta.Tables(0)
            If DT.Rows.Count > 0 Then
                Dim NoLineas As Integer = DT.Rows.Count
                ' Me. selects the function, because the local variable of the same name would
                ' otherwise shadow it.
                LineasPorEtiqueta = Me.LineasPorEtiqueta()
                ' VB's / divides in floating point. For example, 7 rows at 3 lines per label give
                ' Ceiling(2.33) = 3 labels.
                Dim NoEtiquetas As Integer = CInt(Math.Ceiling(NoLineas / LineasPorEtiqueta))
                For j As Integer = 1 To NoEtiquetas
                    ' IDEtiqueta carries the starting row offset for each label: 0, 3 and 6 in the
                    ' example. The loop stops at the first label that fails.
                    If OGeneraEtiqueta.EtiquetaEmpaqueDetalle(LsError, txtEtiquetaEmpaque.Text.Trim, IDEtiqueta, CInt(txtIDEtiquetaEmpaque.Text)) = False Then
                        Exit For
                    Else
                        IDEtiqueta = IDEtiqueta + LineasPorEtiqueta
                    End If
                Next
                ' Printing and the success message happen only if the label generator reported no
                ' error.
                If OGeneraEtiqueta.Err = False Then
                    OGeneraEtiqueta.ImprimeEtiquetaEmpaqueDetalle(LsError, lblUsuario.Text, txtEtiquetaEmpaque.Text)
                    Common_Class.DisplayMsg(Me, "Impresion de Etiqueta Detalle", "Impresión de etiqueta detalle realizado correctamente.", False)
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, "Impresion de Etiqueta Detalle", "Selecciona un IDEtiqueta válido.", False)
        End If
    End Sub

    Private Function LineasPorEtiqueta() As Integer
        Dim DB As New DBNew_Class
        ' CStr(CInt(...)) lets only an integer into the SQL text. When LineasDetalle is NULL,
        ' isnull returns 0; the division in GeneraEtiqueta then gives Infinity, CInt overflows,
        ' and the print handler reports the exception.
        Dim strSQL As String = " select isnull(LineasDetalle,0) Lineas from Etiqueta where idetiqueta=" & CStr(CInt(txtIDEtiquetaEmpaque.Text))
        Return CInt(DB.ObtienePrimerDato(strSQL))
    End Function

    Private Sub CargaComboImpresora()
        Dim Obj As New Impresora_Class
        ' Printers are filtered by the warehouse that _usuarioBodega placed in the box on first
        ' load.
        Obj.IDBodega = CInt(txtIDBodega.Text)
        Obj.CargaComboDB(Me.ddlIDImpresora)
    End Sub

    Private Function _usuarioBodega() As Boolean
        Dim objeto As New UsuarioBodegaCompania_Class
        Dim strUsuario As String

        strUsuario = User.Identity.Name
        objeto.IDUsuario = strUsuario


        Dim DS As DataSet = objeto.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If objeto.Err = False Then
            ' Only the first warehouse row is used, even if the user is assigned several.
            If DS.Tables(0).Rows.Count > 0 Then
                txtIDBodega.Text = CStr(DS.Tables(0).Rows(0).Item("IDBodega"))
                txtNombreBodega.Text = CStr(DS.Tables(0).Rows(0).Item("Nombre"))
            End If
        End If

        If DS Is Nothing = False Then
            DS.Dispose()
            DS = Nothing
        End If
    End Function


End Class
