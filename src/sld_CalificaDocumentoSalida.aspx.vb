' Lists a warehouse's outgoing documents awaiting shipment and lets the user set each one's
' priority. On first load the search-field dropdown is filled. Applying the filter with a numeric
' warehouse ID queries the documents, binds them to the grid and copies each row's stored priority
' into its textbox. Accepting saves every numeric priority typed in the grid, then reloads the
' grid. Both grid loops rely on the same column layout: the textbox in cell 0 at control index 1,
' the document ID in cell 1 and the priority in cell 2.
Imports System.Web.UI.WebControls

Partial Public Class sld_CalificaDocumentoSalida
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Filling the dropdown only on first load keeps the user's chosen search field across
        ' postbacks.
        If Not IsPostBack Then
            Call IniciaCamposGrid()
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim objConsulta As New DocumentoSalida_Class
        ' The values ComboBusqueda2 puts in ddlBusqueda are what the Case labels in refreshGrid
        ' compare against.
        Call objConsulta.ComboBusqueda2(Me.ddlBusqueda)
        If objConsulta.Err Then
            Call Common_Class.DisplayError(Me, objConsulta.ErrorStr, False)
        End If
        objConsulta = Nothing
    End Sub

    Private Sub refreshGrid()

        Dim ObjDocumento As New DocumentoSalida_Class
        Dim Ds As DataSet

        ObjDocumento.CampoOrdena = "IDDocumentoSalida"
        ' CLng fails on non-numeric text, so both callers check txtBodegaID with IsNumeric first.
        ObjDocumento.IDCompania = CLng(Session("Cia"))
        ObjDocumento.IDBodega = CLng(txtBodegaID.Text)
        ObjDocumento.ArmaEmbarqueAutomatico = "NO"

        ' VB compares a String with Nothing as with "", so an empty search box adds no filter.
        If txtBusqueda.Text <> Nothing Then
            Select Case ddlBusqueda.SelectedValue
                Case "IDDocumentoSalida"
                    ObjDocumento.IDDocumentoSalida = txtBusqueda.Text
                Case "DocumentoReferencia"
                    ObjDocumento.DocumentoReferencia = txtBusqueda.Text
                Case "IDTipoSalida"
                    ' Non-numeric text for a numeric field is ignored, so "abc" under IDTipoSalida
                    ' runs the query without that filter.
                    If IsNumeric(txtBusqueda.Text) Then
                        ObjDocumento.IDTipoSalida = CLng(txtBusqueda.Text)
                    End If
                Case "IDDestino"
                    ObjDocumento.IDDestino = txtBusqueda.Text
                Case "IDZona"
                    If IsNumeric(txtBusqueda.Text) Then
                        ObjDocumento.IDZona = CLng(txtBusqueda.Text)
                    End If
            End Select
        End If

        ' Company, warehouse and ArmaEmbarqueAutomatico "NO" always apply, sorted by
        ' IDDocumentoSalida.
        Ds = ObjDocumento.Selecciona(DocumentoSalida_Class.TipoConsulta.PorEmbarcarPrimeroCalificarDocumento)

        If ObjDocumento.Err Then
            Call Common_Class.DisplayError(Me, ObjDocumento.ErrorStr, False)
        Else
            DGDatos.DataSource = Ds
            Try
                DGDatos.DataBind()
                Call RecorreGrid()
            Catch ex As Exception
                ' A bind can fail when the page index is past the new page count; binding again
                ' from page 0 and then filling the priority boxes.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Try
                    Call RecorreGrid()
                Catch exGrid As Exception
                    Call Common_Class.DisplayError(Me, exGrid.Message, False)
                End Try
            End Try
        End If
        ObjDocumento = Nothing

        ' The DataSet is disposed whether or not the query reported an error.
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
    End Sub


    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If IsNumeric(txtBodegaID.Text) Then
            Call refreshGrid()
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim i As Integer
        Dim ObjDocumento As DocumentoSalida_Class
        Dim TextBoxPrioridad As TextBox

        For i = 0 To DGDatos.Items.Count - 1
            ' The textbox is read from the same position that RecorreGrid fills.
            TextBoxPrioridad = DGDatos.Items(i).Cells(0).Controls(1)
            ' Rows whose box is empty or non-numeric are skipped, so their stored priority is left
            ' as it was.
            If IsNumeric(TextBoxPrioridad.Text) Then
                ObjDocumento = New DocumentoSalida_Class
                ObjDocumento.IDDocumentoSalida = DGDatos.Items(i).Cells(1).Text
                ' The document is looked up by the ID from cell 1 before the typed priority is
                ' assigned and saved with Modifica.
                ObjDocumento.SeleccionaProceso()
                ObjDocumento.IDPrioridad = CInt(TextBoxPrioridad.Text)
                ObjDocumento.Modifica()
                If ObjDocumento.Err Then
                    Call Common_Class.DisplayError(Me, ObjDocumento.ErrorStr, False)
                    ' Rows before the failing one are already saved, and the grid still reloads
                    ' below when the warehouse is numeric.
                    Exit For
                End If
                ObjDocumento = Nothing
            End If

        Next
        ' Reloading shows the saved priorities.
        If IsNumeric(txtBodegaID.Text) Then
            Call refreshGrid()
        End If
    End Sub

    Private Sub RecorreGrid()
        Dim TextBoxPrioridad As TextBox
        Dim i As Long


        ' A row whose cell 2 shows "3" gets "3" in its box.
        For i = 0 To DGDatos.Items.Count - 1
            TextBoxPrioridad = DGDatos.Items(i).Cells(0).Controls(1)

            ' The DataGrid renders an empty cell as "&nbsp;", so this keeps a document with no
            ' priority from getting that markup in its box.
            If DGDatos.Items(i).Cells(2).Text <> "&nbsp;" Then
                TextBoxPrioridad.Text = DGDatos.Items(i).Cells(2).Text
            End If
        Next

    End Sub

End Class
