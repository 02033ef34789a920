' Lets a user load the packing labels of one shipment and edit the box number stored on each
' label. Every request first passes the permission check, and the first request also fills the
' company from the session. The load button checks the header fields and calls refreshGrid, which
' binds the query result; RecorreGrid then copies each row's current box number from cell 6 into
' the editable TextBox in cell 7. The save button reads those TextBoxes back against cell 6,
' updates only the labels that changed, logs each change and rebinds. All three routines rely on
' the same grid cell positions.
Imports System.Data
Imports System.Math
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls

Public Class ent_EtiquetaEmpaqueEdicion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Seeds each editable TextBox with the stored value so the user edits from the current box
    ''' number. The TextBox is taken as the second control of cell 7, so the column template must
    ''' keep that order. An empty stored value, which the DataGrid renders as "&amp;nbsp;", becomes
    ''' an empty box.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim txt As TextBox
        For I As Long = 0 To Me.DGDatos.Items.Count - 1
            txt = CType(Me.DGDatos.Items(I).Cells(7).Controls(1), TextBox)
            txt.Text = Me.DGDatos.Items(I).Cells(6).Text()
            If txt.Text = "&nbsp;" Then
                txt.Text = ""
            End If
        Next
    End Sub

    Private Sub refreshGrid()
        Dim ds As DataSet
        Dim MyDB As New DBNew_Class
        Dim Q As String = Nothing

        Try
            ' Lists the packing labels of the shipment whose fill records are in state 5 or 7. The
            ' GROUP BY gives one row per document and label, and the rows are sorted by box
            ' number, so labels still without one come first.
            Q = "Select rs.IDDocumentoSalida,ds.IDTipoSalida 'ID',ts.Nombre 'TipoSalida',d.Nombre,e.EtiquetaEmpaque,e.Peso,e.CantidadEmpaque 'Caja' From RegistroSurtido rs" & vbCrLf
            Q += "INNER JOIN EtiquetaEmpaque e on rs.IDBodega = e.IDBodega and rs.EtiquetaMaestra = e.EtiquetaEmpaque" & vbCrLf
            Q += "INNER JOIN DocumentoSalida ds on ds.IDBodega = rs.IDBodega and ds.IDCompania = rs.IDCompania and ds.IDDocumentoSalida = rs.IDDocumentoSalida" & vbCrLf
            Q += "INNER JOIN Destino d on ds.IDDestino = d.IDDestino" & vbCrLf
            Q += "INNER JOIN TipoSalida ts on ts.IDTipoSalida = ds.IDTipoSalida" & vbCrLf
            Q += "Where rs.IDEstadoRegistroSurtido in (5,7)" & vbCrLf
            ' Quotes in the user input are doubled so the text stays inside the SQL literal; e.g.
            ' O'B becomes 'O''B'.
            Q += "and rs.IDEmbarque = '" & txtIDEmbarque.Text.Trim.Replace("'", "''") & "'" & vbCrLf
            ' An empty label box compares equal to Nothing in VB, so the label filter is added
            ' only when text was typed; otherwise this line adds just a line break.
            Q += IIf(Me.txtEtiquetaEmpaque.Text <> Nothing, "and rs.EtiquetaMaestra = '" & txtEtiquetaEmpaque.Text.Trim.Replace("'", "''") & "'", "") & vbCrLf
            Q += "group by rs.IDDocumentoSalida,ds.IDTipoSalida,ts.Nombre,d.Nombre,e.EtiquetaEmpaque,e.Peso,e.CantidadEmpaque" & vbCrLf
            Q += "Order By e.CantidadEmpaque" & vbCrLf

            ds = MyDB.ObtienConsulta(Q)
            Me.DGDatos.DataSource = ds
            Me.DGDatos.DataBind()
            ' RecorreGrid runs only when rows exist; with none, the bound grid is simply empty.
            If ds.Tables(0).Rows.Count > 0 Then
                RecorreGrid()
            End If


        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message)
        Finally
            ds = Nothing
            MyDB = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Company code and name come from session values; any exception is discarded, so the page
    ''' still renders.
    ''' </summary>
    Private Sub Inicializa()
        Try

            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on every request before any other work. If Seguridad_Class.Valida rejects the user name
    ''' and session role for this page's fixed arguments, the browser is sent to the invalid-access
    ''' page, and Response.Redirect ends the current response.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        '---------------------------------------------------------------------------------------------
        ' Validamos Permiso sobre la actual Pagina
        '---------------------------------------------------------------------------------------------
        If Page.IsPostBack Then Seguridad.EliminaCookie(Page)

        If Not Seguridad.Valida(User.Identity.Name, _
                                Session("Rol"), _
                                1, 2, 19, 1) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")

        Seguridad = Nothing

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' The user label and company fields are set only on the first request; on postbacks they
        ' keep their view-state values.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()

        End If

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            ' The footer is bound after all data items, so Items.Count here equals the number of
            ' rows shown, e.g. "Registros: 12".
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString

        End Select
    End Sub
    Private Function modificar() As Boolean
        Dim txt As TextBox
        modificar = True
        Dim MyDB As New DBNew_Class

        For I As Long = 0 To Me.DGDatos.Items.Count - 1
            Try
                txt = CType(DGDatos.Items(I).Cells(11).Controls(1), TextBox)

            Catch ex As Exception
                Common_Class.DisplayError(Me, ex.Message)
                modificar = False
            End Try
        Next
        refreshGrid()
    End Function
    Private Function creaHistorico() As Boolean
        creaHistorico = False
        Dim MyDB As New DBNew_Class
        Dim Q As String = Nothing
        Dim ds As DataSet
        Dim Mensaje As String

        Try
            Q = "BEGIN TRANSACTION BEGIN TRY " & vbCrLf
            Q += "INSERT INTO HistDesgloseIngresoFactura" & vbCrLf
            Q += "SELECT * FROM DesgloseIngresoFactura where IDRecepciontransporte = '" & txtIDEmbarque.Text.Trim.Replace("'", "''") & "'" & vbCrLf
            Q += "SELECT 'EXITO' As Mensaje" & vbCrLf
            Q += "COMMIT" & vbCrLf
            Q += "END TRY" & vbCrLf
            Q += "BEGIN CATCH" & vbCrLf
            Q += "SELECT ERROR_MESSAGE() As Mensaje;" & vbCrLf
            Q += "ROLLBACK TRANSACTION" & vbCrLf
            Q += "END CATCH" & vbCrLf

            ds = MyDB.ObtienConsulta(Q)

            If ds.Tables(0).Rows.Count > 0 Then
                Mensaje = ds.Tables(0).Rows(0).Item("Mensaje").ToString
                If Mensaje = "EXITO" Then
                    creaHistorico = True
                Else
                    creaHistorico = False
                    Common_Class.DisplayError(Me, Mensaje)
                End If

            Else
                creaHistorico = False
                Common_Class.DisplayError(Me, MyDB.errorClase)
            End If


        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message)
            creaHistorico = False
        End Try

    End Function
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged

    End Sub

    Private Sub cmdCargaGrid_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCargaGrid.ServerClick
        'Valores para inserts
        Dim MyPCVariables As New VariablesPC_Class
        Dim MyDB As New DBNew_Class

        Try
            ' Empty text compares equal to Nothing in VB, so each required field stops the load
            ' with its own message before any query runs.
            If txtIDCompania.Text.Trim = Nothing Then
                Common_Class.DisplayError(Me, "Debe indicar la Compania")
                Exit Sub
            End If
            ' The warehouse is not used by the grid query, but saving later uses it as the update
            ' filter.
            If txtIDBodega.Text = Nothing Then
                Common_Class.DisplayError(Me, "Debe indicar la Bodega")
                Exit Sub
            End If
            If txtIDEmbarque.Text = Nothing Then
                Common_Class.DisplayError(Me, "Debe indicar el IDEmbarque")
                Exit Sub
            End If


            refreshGrid()

        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message)
            Exit Sub
        Finally
        End Try
    End Sub

    Private Sub cmdGuardar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGuardar.ServerClick
        Dim Q As String = Nothing
        Dim MyDB As New DBNew_Class

        Dim txt As TextBox
        Dim registros As Int64 = Me.DGDatos.Items.Count
        Dim i As Int64

        Dim NoEmpaque As String = Nothing
        Dim registroLlenos As Boolean = True, huboCambios As Boolean = False
        Dim anterior As Integer = 0, cantidad As Integer = 0
        Dim MyHistory As New Empaque_Class

        Try
            'Recorremos grid para ver si todos tienen numeros de caja
            For i = 0 To registros - 1
                txt = CType(DGDatos.Items(i).Cells(7).Controls(1), TextBox)

                If txt.Text = "&nbsp;" Then txt.Text = ""
                ' The first empty or non-numeric box ends the check. Because no update has run
                ' yet, a single bad row means nothing is saved.
                If txt.Text = Nothing OrElse Not IsNumeric(txt.Text.Trim) Then
                    registroLlenos = False
                    Exit For
                End If
            Next

            'Si todos los registros estan llenos, entonces proceso de actualizacion
            If registroLlenos Then
                For i = 0 To registros - 1
                    txt = CType(DGDatos.Items(i).Cells(7).Controls(1), TextBox)
                    anterior = 0
                    ' The stored value in cell 6 is the baseline. "&nbsp;" means there is no box
                    ' number yet, so anterior stays 0 and the row counts as changed whatever was
                    ' typed.
                    If DGDatos.Items(i).Cells(6).Text() <> "&nbsp;" Then anterior = CInt(DGDatos.Items(i).Cells(6).Text())
                    NoEmpaque = DGDatos.Items(i).Cells(4).Text()

                    ' Example: cell 6 shows 3 and the box holds 5, so the label's CantidadEmpaque
                    ' is set to 5 and cantidad rises by one. If the box still holds 3, the row is
                    ' skipped.
                    If DGDatos.Items(i).Cells(6).Text() = "&nbsp;" OrElse CInt(txt.Text.Trim) <> anterior Then
                        huboCambios = True
                        'Actualizamos etiqueta de empaque del DocSalEmpaque
                        Q = "Update EtiquetaEmpaque Set" & vbCrLf
                        Q += "CantidadEmpaque = '" & txt.Text.Trim.Replace("'", "''") & "'" & vbCrLf
                        ' The label text from cell 4, together with the warehouse typed in the
                        ' header, identifies the row to update.
                        Q += "Where IDBodega = '" & txtIDBodega.Text.Trim.Replace("'", "''") & "' and EtiquetaEmpaque = '" & NoEmpaque.Replace("'", "''") & "'" & vbCrLf

                        MyDB.EjecutaQuery(Q)
                        Try
                            ' History is written after the update, and any exception from it is
                            ' ignored, so a logging failure neither stops later rows nor undoes
                            ' this update.
                            MyHistory.RegistraHistEtiquetaEmpaque(txtIDEmbarque.Text.Trim, User.Identity.Name, NoEmpaque, CInt(txt.Text.Trim), CStr(0), 0, "", "UPDATE")
                        Catch ex As Exception
                            'Como estamos en proceso de construcion, lo capturamos
                        End Try
                        cantidad += 1
                    End If
                Next


            Else
                huboCambios = False
                Common_Class.DisplayError(Me, "Debe indicar un numero de caja para todos los registros.")
            End If

            ' The grid is rebound only after real changes, which reseeds each TextBox from the
            ' newly stored values.
            If huboCambios Then
                Common_Class.DisplayMsg(Me, "Empaque", "Proceso terminado correctamente. " & cantidad & " cajas fueron actualizadas.")
                refreshGrid()
            Else
                Common_Class.DisplayError(Me, "Ningun dato fue afectado.")
            End If


        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message)

        Finally
            MyDB = Nothing

        End Try
    End Sub

End Class
