' Runs a packing station that reads a scale's weight and applies it to a packing label, prints box
' or detail labels, and can undo a packing. Page_Load checks the session role and, on the first
' request only, fills the company and warehouse from the session. cmdBasculas_Click must run next:
' it loads the warehouse's scales, restores the user's saved scale and reveals the label field and
' action buttons. After that, cmdAplicaFiltro shows the weight and the grid, cmdEmpaque saves the
' weight and prints, and cmdDeshacerEmpaque reverses a label. All of these handlers share state
' only through the page's text boxes and combos across postbacks.
Imports System.Data.SqlClient
Imports LORSANIX.General_Module

Public Class emp_EmpaqueBascula
    Inherits System.Web.UI.Page

    '-----------------------------------------------------------------------------
    ' Valida que el usuario actual tenga permisos para acceso a la opción
    '-----------------------------------------------------------------------------
    Private Sub ValidaPermisos()
        ' A session with no role is sent to the invalid-access page; Response.Redirect with one
        ' argument ends the response, so Page_Load does not go on to fill the form.
        If Session("Rol") = Nothing Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
    End Sub

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ValidaPermisos()

        ' The defaults are set on the first request only, so later postbacks keep the warehouse
        ' and label the user has entered.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            InicializaForma()
        End If
    End Sub

    ''' <summary>
    ''' Restores the scale this user last chose, which ddlBascula_SelectedIndexChanged stores under
    ''' the key "IDBascula". It must run after the scale combo has been filled, or there is no item
    ''' for SelectedValue to match.
    ''' </summary>
    Private Sub Bascula()
        Dim Configuraciones As VariablesPC_Class
        Configuraciones = New VariablesPC_Class

        If IsNumeric(txtIDBodega.Text) Then
            Dim IdBascula As String = Configuraciones.ObtieneValor(User.Identity.Name, "IDBascula")

            ' When no value is stored for the user, the combo keeps its default selection.
            If IdBascula <> Nothing Then
                ddlBascula.SelectedValue = IdBascula
            End If
        End If
        Configuraciones = Nothing
    End Sub

    Private Sub InicializaForma()
        txtIDCompania.Text = Session("Cia") 'Compañía Default
        txtNombreCompania.Text = Session("CiaDesc")
        ' Warehouse 1 is only a starting value; cmdBasculas_Click validates it and then locks the
        ' field.
        txtIDBodega.Text = 1 'Bodega Default
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The weight is read before the grid is rebound, so both show the same scale and filter.
        CargaPesoBascula()
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Reverses a packing label. For each picking record whose EtiquetaMaestra equals the entered
    ''' label, it writes a type 76 log row through a separate database transaction. If every row
    ''' saves, it reads the shipment and packed quantity, then runs an update batch that sets state
    ''' 2 and moves EtiquetaEmpaque back into EtiquetaMaestra. The log transaction is committed only
    ''' when that batch returns 'EXITO'. When no records match the label, nothing is changed and no
    ''' message is shown.
    ''' </summary>
    Private Sub cmdDeshacerEmpaque_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeshacerEmpaque.ServerClick
        Dim myDB As New DBNew_Class
        Dim ds As DataSet
        Dim SQLQuery As String

        Dim _IDEmbarque As String = Nothing
        Dim CantidadEmpaque As String = Nothing

        Dim myEmpaque As New Empaque_Class

        Dim resQuery_desempaque As String

        Dim myTrans As New TransConjunto_Class
        Dim query_transconjunto As String = Nothing
        Dim myConjunto As New Conjunto_Class
        Dim myTransDB As Object
        Dim resQuery_transconjunto As New Boolean
        ' Starts true and turns false at the first failed log insert. This decides whether the
        ' unpack batch runs at all.
        resQuery_transconjunto = True

        Try
            ' Single quotes in the typed label are doubled so that the label stays inside the SQL
            ' string literal.
            query_transconjunto = "Select * from registrosurtido where etiquetamaestra = '" & Replace(txtEtiquetaEmpaque.Text.Trim(), "'", "''") & "'"
            ds = myDB.ObtienConsulta(query_transconjunto)

            If (ds.Tables(0).Rows.Count > 0) Then
                ' The command from this transactional object is handed to myTrans, so each Agrega
                ' call goes through the work that myTransDB later commits or rolls back as one
                ' unit.
                myTransDB = TipoTransaccionDB("strConnSQL")
                myTrans.Comando = myTransDB.Cmd

                ' One log row is written per matching picking record. The same myConjunto is
                ' reloaded by key on each pass before CopiaConjunto copies it into the log.
                For Each myRow As DataRow In ds.Tables(0).Rows
                    myConjunto.IDConjunto = myRow("IDConjunto").ToString
                    myConjunto.SeleccionaProceso(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaLlave)

                    myTrans.CopiaConjunto(myConjunto)
                    myTrans.IDRol = Session("Rol")
                    myTrans.FechaHora = Date.Now
                    myTrans.IDUsuario = User.Identity.Name
                    myTrans.IDTipoTransaccion = 76 '"TTDD"
                    myTrans.Observacion = "Desempaque de la EtiquetaEmpaque " + txtEtiquetaEmpaque.Text.Trim()
                    myTrans.Agrega()
                    ' The loop stops at the first failure. Rows already added are discarded by the
                    ' Rollback further down.
                    If myTrans.Err Then
                        resQuery_transconjunto = False
                        Exit For
                    End If
                Next

                ' The reversal log rows are committed only after the unpack batch succeeds, and
                ' rolled back when it fails.
                If resQuery_transconjunto = True Then
                    ' The shipment and quantity are read before the update. The update overwrites
                    ' EtiquetaMaestra with the old EtiquetaEmpaque value, and after that these
                    ' rows would no longer match the label.
                    SQLQuery = "Select IDEmbarque From RegistroSurtido Where IDCompania = '" & Replace(txtIDCompania.Text.Trim, "'", "''") & "'" & System.Environment.NewLine
                    SQLQuery += "and IDBodega = '" & Replace(txtIDBodega.Text.Trim, "'", "''") & "' and EtiquetaMaestra = '" & Replace(txtEtiquetaEmpaque.Text.Trim(), "'", "''") & "'" & System.Environment.NewLine
                    _IDEmbarque = myDB.ObtienePrimerDato(SQLQuery)

                    ' isnull turns a missing quantity into 0, so the history call gets a number,
                    ' not a null.
                    SQLQuery = "Select isnull(CantidadEmpaque,0) From EtiquetaEmpaque" + System.Environment.NewLine
                    SQLQuery += "Where IDBodega = '" & Replace(txtIDBodega.Text.Trim, "'", "''") & "' and EtiquetaEmpaque = '" & Replace(txtEtiquetaEmpaque.Text.Trim(), "'", "''") & "'" & System.Environment.NewLine
                    CantidadEmpaque = myDB.ObtienePrimerDato(SQLQuery)


                    ' The batch runs in its own server-side transaction. On success it selects
                    ' 'EXITO' and commits. On failure it selects the server's error message and
                    ' rolls back, so the value read back is either 'EXITO' or the error text.
                    SQLQuery = "  BEGIN TRANSACTION BEGIN TRY "
                    SQLQuery += "     UPDATE REGISTROSURTIDO "
                    SQLQuery += "     SET IDESTADOREGISTROSURTIDO = 2, ETIQUETAMAESTRA = ETIQUETAEMPAQUE, ETIQUETAEMPAQUE = NULL"
                    SQLQuery += "     WHERE ETIQUETAMAESTRA='" & Replace(txtEtiquetaEmpaque.Text.Trim(), "'", "''") & "'"
                    SQLQuery += "      SELECT 'EXITO'"
                    SQLQuery += vbTab & vbTab & "COMMIT"
                    SQLQuery += vbTab & "END TRY"
                    SQLQuery += vbTab & "BEGIN CATCH"
                    SQLQuery += "     SELECT ERROR_MESSAGE() As Mensaje;"
                    SQLQuery += "     ROLLBACK TRANSACTION"
                    SQLQuery += " END CATCH"

                    resQuery_desempaque = myDB.ObtienePrimerDato(SQLQuery)


                    ' Any result other than 'EXITO' rolls back the reversal log, so the log and
                    ' the picking records change together or not at all.
                    If resQuery_desempaque = "EXITO" Then
                        myTransDB.Commit()

                        ' History is written after both commits, and its errors are swallowed. A
                        ' failed history entry therefore neither undoes the unpack nor hides the
                        ' success message.
                        Try
                            myEmpaque.RegistraHistEtiquetaEmpaque(_IDEmbarque, User.Identity.Name, txtEtiquetaEmpaque.Text.Trim(), CantidadEmpaque, 0, 0, "", "DESEMPAQUE")
                        Catch ex As Exception

                        End Try

                        DisplayMsg(Me, "Empaque", "Exito en deshacer la etiqueta de empaque " + txtEtiquetaEmpaque.Text.Trim())
                    Else
                        myTransDB.Rollback()
                        DisplayError(Me, "No se pudo deshacer la etiqueta de empaque " + txtEtiquetaEmpaque.Text.Trim() + System.Environment.NewLine + " Error: " + resQuery_desempaque)
                    End If
                Else
                    ' One of the log inserts failed, so the unpack batch was never sent; only the
                    ' log work is rolled back.
                    myTransDB.Rollback()
                    DisplayError(Me, myTrans.ErrorStr)
                End If
            End If

        Catch ex As Exception
            DisplayError(Me, ex.Message)
        Finally
            myDB = Nothing
            myEmpaque = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves a weighing for the entered label. It reads the selected scale and loads the packing
    ''' label. It sets the label's quantity, shipment and warehouse from the CuentaEnEmpaque count,
    ''' adds the scale and weight, and saves it. It then sets the state and weight of every picking
    ''' record under the label from the shipment's truck-load flag, and prints. Each failing step
    ''' shows its own error, and the steps after it are skipped.
    ''' </summary>
    Private Sub cmdEmpaque_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmpaque.ServerClick
        '------------------------------------------------------
        ' Descripcion:  Guarda el EtiquetaEmpaque
        '------------------------------------------------------
        Dim myRegistroSurtido As New RegistroSurtido_Class
        Dim myEtiquetaEmpaque As New EtiquetaEmpaque_Class
        Dim _IDEtiquetaEmpaque As String

        _IDEtiquetaEmpaque = txtEtiquetaEmpaque.Text.Trim()

        Dim myBascula As LORSANIX.Bascula_Class
        myBascula = New LORSANIX.Bascula_Class
        ' txtIDBodega was confirmed numeric and disabled in cmdBasculas_Click, so this conversion
        ' relies on that step having run.
        myBascula.IDBodega = CInt(txtIDBodega.Text.Trim())
        myBascula.IDBascula = ddlBascula.SelectedValue
        myBascula.SeleccionaProceso()

        If Not myBascula.Err Then
            ' Weighing goes ahead only for the detail label type with a detail label chosen in
            ' ddlIDEtiquetaEmpaqueDetalle; otherwise the "no valid IDEtiqueta" message is shown.
            If (ddlTipoEtiqueta.SelectedValue = "Etiqueta Detalle" And ddlIDEtiquetaEmpaqueDetalle.SelectedValue <> Nothing) Then
                txtPeso.Text = myBascula.Peso.ToString() + "KG"
                myEtiquetaEmpaque.EtiquetaEmpaque = _IDEtiquetaEmpaque
                myEtiquetaEmpaque.SeleccionaProceso()
                If Not myEtiquetaEmpaque.Err Then

                    myRegistroSurtido.EtiquetaMaestra = _IDEtiquetaEmpaque
                    myEtiquetaEmpaque.EtiquetaEmpaque = _IDEtiquetaEmpaque

                    Dim partidasLot As DataSet
                    ' Only the first row of the count is used. With no rows, the label keeps the
                    ' quantity, shipment and warehouse that SeleccionaProceso loaded.
                    partidasLot = myRegistroSurtido.Selecciona(LORSANIX.RegistroSurtido_Class.TipoConsulta.CuentaEnEmpaque)
                    If Not myRegistroSurtido.Err Then
                        If partidasLot.Tables(0).Rows.Count > 0 Then
                            myEtiquetaEmpaque.CantidadEmpaque = partidasLot.Tables(0).Rows(0)("Cantidad")
                            myEtiquetaEmpaque.IDEmbarque = partidasLot.Tables(0).Rows(0)("IDEmbarque")
                            myEtiquetaEmpaque.IDBodega = partidasLot.Tables(0).Rows(0)("IDBodega")
                        End If
                    End If

                    myEtiquetaEmpaque.IDBascula = myBascula.IDBascula
                    myEtiquetaEmpaque.Peso = myBascula.Peso
                    myEtiquetaEmpaque.Modifica()

                    If Not myEtiquetaEmpaque.Err Then

                        Dim CargaCamion As String = _ObtieneCargaCamion(_IDEtiquetaEmpaque)
                        ' Any value other than SI or NO, including no row in state 4 for this
                        ' label, is reported as the packing label not being found.
                        If CargaCamion = "SI" Or CargaCamion = "NO" Then
                            myRegistroSurtido.EtiquetaMaestra = _IDEtiquetaEmpaque
                            Dim _idestadoregistrosurtido As Integer
                            If CargaCamion = "SI" Then
                                _idestadoregistrosurtido = 5 'Camion SI
                            Else
                                _idestadoregistrosurtido = 7 'Camion NO
                            End If

                            myRegistroSurtido.EtiquetaMaestra = (_IDEtiquetaEmpaque)
                            myRegistroSurtido.Peso = myBascula.Peso
                            myRegistroSurtido.IDEstadoRegistroSurtido = _idestadoregistrosurtido
                            ' The update is made by label, so every picking record under this
                            ' EtiquetaMaestra gets the same weight and the state 5 or 7 chosen
                            ' above.
                            myRegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.EstadoRegistroSurtidoXEtiqueta)

                            ' The selected label type decides which printing routine runs. Each
                            ' routine shows its own success or error message.
                            If (ddlTipoEtiqueta.SelectedValue = "Etiqueta Caja") Then
                                GeneraEtiqueta(myRegistroSurtido)
                            ElseIf (ddlTipoEtiqueta.SelectedValue = "Etiqueta Detalle") Then
                                GeneraEtiquetaDetalle()
                            End If

                            ' The grid is refreshed only when the picking record update reported
                            ' no error; the printing result does not affect this check.
                            If Not myRegistroSurtido.Err Then
                                'Refresca el Grid para ver el LOTE Insertado
                                refreshGrid()
                            Else
                                DisplayError(Me, myRegistroSurtido.ErrorStr)
                            End If
                        Else
                            DisplayError(Me, "No se encuentra la Etiqueta Empaque")
                        End If
                    Else
                        DisplayError(Me, myEtiquetaEmpaque.ErrorStr)
                    End If
                Else
                    DisplayError(Me, myEtiquetaEmpaque.ErrorStr)
                End If
            Else
                DisplayError(Me, "No se encintró IDEtiqueta válido.")
            End If
        Else
            DisplayError(Me, myBascula.ErrorStr)
        End If

        myBascula = Nothing
        myRegistroSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Returns the CARGACAMION flag of the shipment detail linked to one picking record in state 4
    ''' under the given master label. TOP 1 takes one joined row, and NOLOCK reads without taking
    ''' shared locks. The caller acts only on the values SI and NO.
    ''' </summary>
    Private Function _ObtieneCargaCamion(_EtiquetaMaestra As String) As String
        Dim myDB As New DBNew_Class
        Dim SQLQuery As String
        Dim CargaCamion As String

        SQLQuery = "SELECT TOP 1 CARGACAMION "
        SQLQuery += " FROM DETALLEEMBARQUE DE(NOLOCK) "
        SQLQuery += "     INNER JOIN REGISTROSURTIDO RS(NOLOCK)ON DE.IDEMBARQUE=RS.IDEMBARQUE AND DE.IDDETALLEEMBARQUE=RS.IDDETALLEEMBARQUE"
        SQLQuery += " WHERE RS.ETIQUETAMAESTRA='" + Replace(_EtiquetaMaestra, "'", "''") + "'"
        SQLQuery += "     AND RS.IDESTADOREGISTROSURTIDO=4"
        CargaCamion = myDB.ObtienePrimerDato(SQLQuery)
        myDB.Dispose()

        Return CargaCamion
    End Function

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer count is DGDatos.Items.Count, which holds only the data rows bound on
                ' the current page, not the whole result.
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString

        End Select
    End Sub

    ''' <summary>
    ''' Rebinds the grid with the picking records in state 4 that match the entered label, warehouse
    ''' and company. A field that compares equal to Nothing, which in Visual Basic includes an empty
    ''' string, is left out of the filter.
    ''' </summary>
    Private Sub refreshGrid()
        Dim ds As DataSet
        Dim myRegistroSurtido As New LORSANIX.RegistroSurtido_Class

        If txtEtiquetaEmpaque.Text <> Nothing Then
            myRegistroSurtido.EtiquetaMaestra = Trim(txtEtiquetaEmpaque.Text)
        End If

        If txtIDBodega.Text <> Nothing Then
            myRegistroSurtido.IDBodega = Trim(txtIDBodega.Text)
        End If

        If txtIDCompania.Text <> Nothing Then
            myRegistroSurtido.IDCompania = Trim(txtIDCompania.Text)
        End If

        ' State 4 is the same state that _ObtieneCargaCamion requires, so the grid lists the
        ' records the Empaque button will act on.
        myRegistroSurtido.IDEstadoRegistroSurtido = 4

        ds = myRegistroSurtido.SeleccionaBuscaPorDoctoSalida()
        If myRegistroSurtido.Err Then
            DisplayError(Me, myRegistroSurtido.ErrorStr)
        Else

            DGDatos.DataSource = ds

            Try
                DGDatos.DataBind()
            Catch exc As Exception
                ' A bind that fails, for instance when CurrentPageIndex is past the last page of a
                ' smaller result, is retried from the first page before the error is shown.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()

                DisplayError(Me, exc.Message)
            End Try

        End If

        'Actualiza el DataGrid
        If DGDatos.Items.Count < 1 Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If


        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        myRegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' For each grid row, copies the text of cell 10 into the TextBox in cell 20. Controls(1) must
    ''' be that TextBox in the template, or the CType cast throws.
    ''' </summary>
    Private Sub RecorreGrid()


        For i As Long = 0 To DGDatos.Items.Count - 1
            CType(DGDatos.Items(i).Cells(20).Controls(1), TextBox).Text = DGDatos.Items(i).Cells(10).Text
        Next


    End Sub

    ''' <summary>
    ''' Shows the current weight of the selected scale in txtPeso with a "KG" suffix. When the read
    ''' reports an error, the previous text is left as it was.
    ''' </summary>
    Private Sub CargaPesoBascula()
        Dim _PesoBascula As Bascula_Class
        _PesoBascula = New Bascula_Class
        _PesoBascula.IDBodega = CInt(txtIDBodega.Text.Trim())
        _PesoBascula.IDBascula = CInt(ddlBascula.SelectedValue)
        _PesoBascula.SeleccionaProceso()
        If Not _PesoBascula.Err Then
            txtPeso.Text = _PesoBascula.Peso.ToString() + "KG"
        End If
        _PesoBascula = Nothing
    End Sub

    ''' <summary>
    ''' Prints a box label from the first row of the DatosPorGenerarEtiquetaDeEmpaque query for the
    ''' given picking record. Null columns are passed as Nothing, except IDAnden, which is passed as
    ''' the text "NULL". The success or error message depends only on _myGenera.Err.
    ''' </summary>
    Private Sub GeneraEtiqueta(ByRef _registroSurtido As RegistroSurtido_Class)

        Dim _myGenera As LORSANIX.GeneraEtiqueta_Class
        _myGenera = New LORSANIX.GeneraEtiqueta_Class

        Dim _IDBodega As Long
        Dim _IDCompania As Long
        Dim _NombreCompania As String
        Dim _Usuario As String
        Dim zplcode As String

        Dim _DatosGenera As Boolean = False
        Dim _NumeroCajas As Integer

        Dim myDocumentoSalida As DataSet

        ' The warehouse and company text is converted to Long here; text that is not numeric
        ' throws.
        _IDBodega = txtIDBodega.Text
        _IDCompania = txtIDCompania.Text
        _NombreCompania = txtNombreCompania.Text.Trim()
        _Usuario = User.Identity.Name
        _DatosGenera = False

        'Se realiza la consulta para obtener los datos del documento de salida para realizar el calculo del peso promedio
        myDocumentoSalida = _registroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DatosPorGenerarEtiquetaDeEmpaque)

        If Not _registroSurtido.Err Then
            ' When the query returns no rows, no print call is made.
            If myDocumentoSalida.Tables(0).Rows.Count > 0 Then
                _DatosGenera = True

                _myGenera.ReimprimeEtiquetaEmpaque(_IDBodega, _IDCompania, _NombreCompania, _Usuario,
                    myDocumentoSalida.Tables(0).Rows(0)("IDDocumentoSalida"),
                    txtEtiquetaEmpaque.Text, IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("IDDestino"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("IDDestino")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("NombreDestino"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("NombreDestino")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("EtiquetaEmpaque"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("EtiquetaEmpaque")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("IDTipoSalida"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("IDTipoSalida")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("IDAnden"), "NULL", myDocumentoSalida.Tables(0).Rows(0)("IDAnden")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("CalleNumero"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("CalleNumero")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("ColoniaPoblacion"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("ColoniaPoblacion")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("DelegacionMunicipio"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("DelegacionMunicipio")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("EstadoFederativo"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("EstadoFederativo")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("CodigoPostal"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("CodigoPostal")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("PesoTeorico"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("PesoTeorico")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("PesoBascula"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("PesoBascula")),
                    _NumeroCajas + 1, 1, IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("NombreTipoSalida"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("NombreTipoSalida")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("FechaHora"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("FechaHora")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("Telefono"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("Telefono")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("RFC"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("RFC")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("NombreBascula"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("NombreBascula")),
                    zplcode, _DatosGenera, IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("IDEmbarque"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("IDEmbarque")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("Observacion"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("Observacion")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("Nota1"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("Nota1")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("Nota2"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("Nota2")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("FacturaCliente"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("FacturaCliente")),
                    IIf(myDocumentoSalida.Tables(0).Rows(0).IsNull("UsuarioSurtio"), Nothing, myDocumentoSalida.Tables(0).Rows(0)("UsuarioSurtio")),
                    Nothing,
                    0,
                    0)

            End If

        End If

        If Not _myGenera.Err Then
            DisplayMsg(Me, "Impresion etiqueta empaque", "Generacion de etiqueta empaque completado con exito")
        Else

            DisplayError(Me, _myGenera.ErrorStr)

        End If


        _myGenera = Nothing
    End Sub

    ''' <summary>
    ''' Prints detail labels for the entered packing label. It splits the detail lines into pages of
    ''' LineasDetalle lines, builds each page with EtiquetaEmpaqueDetalle into the shared ZPLCode,
    ''' and sends the result once to the printer. If any page fails to build, the loop stops and the
    ''' error from myGenEtiq is shown instead.
    ''' </summary>
    Private Sub GeneraEtiquetaDetalle()
        Dim myDetalleEtiquetaEmpaque As DataTable
        Dim _linasEtiqueta As Integer
        Dim ZPLCode As String
        Dim skip As Integer
        Dim myGenEtiq As New GeneraEtiqueta_Class


        skip = 0
        ZPLCode = Nothing

        If (ddlIDEtiquetaEmpaqueDetalle.SelectedValue <> Nothing) Then


            myDetalleEtiquetaEmpaque = DetalleSurtidoEtiqueta().Tables(0)

            If myDetalleEtiquetaEmpaque.Rows.Count > 0 Then
                Dim totalLineas As Integer = myDetalleEtiquetaEmpaque.Rows.Count
                _linasEtiqueta = LineasPorEtiqueta()
                If _linasEtiqueta <= 0 Then
                    DisplayError(Me, "La etiqueta seleccionada no tiene líneas de detalle configuradas.")
                    Exit Sub
                End If

                ' Each label holds a fixed number of lines: 23 lines at 10 per label gives
                ' Math.Ceiling(2.3) = 3 labels, read with skip 0, 10 and 20. A LineasDetalle of 0
                ' is reported above and nothing is printed.
                Dim totalEtiquetas As Integer = Math.Ceiling(totalLineas / _linasEtiqueta)

                For i As Integer = 1 To totalEtiquetas

                    ' skip is the number of detail lines already placed on earlier labels, and it
                    ' advances by one label's worth after each successful page.
                    If Not myGenEtiq.EtiquetaEmpaqueDetalle(ZPLCode, txtEtiquetaEmpaque.Text.Trim(), skip, CInt(ddlIDEtiquetaEmpaqueDetalle.SelectedValue)) Then Exit For
                    skip += _linasEtiqueta
                Next
                If Not myGenEtiq.Err Then
                    myGenEtiq.ImprimeEtiquetaEmpaqueDetalle(ZPLCode, User.Identity.Name, txtEtiquetaEmpaque.Text.Trim())
                    DisplayMsg(Me, "Impresion etiqueta detalle", "Impresión de etiqueta detalle realizado correctamente.")
                Else
                    DisplayError(Me, myGenEtiq.ErrorStr)
                End If
            Else
                DisplayError(Me, "Falta información para la etiqueta empaque " + txtEtiquetaEmpaque.Text)
            End If
        Else
            DisplayError(Me, "Selecciona un IDEtiqueta válido.")
        End If

    End Sub

    ''' <summary>
    ''' Reads the number of detail lines that the selected label layout holds; isnull makes a
    ''' missing setting 0. The CInt conversion keeps the value put into the query numeric.
    ''' </summary>
    Private Function LineasPorEtiqueta() As Integer
        Dim Valor As Integer
        Dim myDB As DBNew_Class
        myDB = New DBNew_Class
        Dim SQLQuery As String

        SQLQuery = " select isnull(LineasDetalle,0) Lineas from Etiqueta where idetiqueta=" + CInt(ddlIDEtiquetaEmpaqueDetalle.SelectedValue).ToString()

        Valor = myDB.ObtienePrimerDato(SQLQuery)

        Return Valor
    End Function

    ''' <summary>
    ''' Gets the detail lines for the entered packing label from GeneraEtiqueta_Class.
    ''' GeneraEtiquetaDetalle reads Tables(0) of the returned set and uses its row count to work out
    ''' the number of labels.
    ''' </summary>
    Private Function DetalleSurtidoEtiqueta() As DataSet
        Dim myDB As New GeneraEtiqueta_Class
        Dim ds As DataSet
        Dim myDB2 As New DBNew_Class
        ds = myDB.DetalleSurtidoEtiqueta(txtEtiquetaEmpaque.Text.Trim())

        ' ds_return refers to the same DataSet object as ds.
        Dim ds_return As DataSet = ds
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        myDB2.Dispose()
        myDB2 = Nothing

        Return ds_return
    End Function

    ''' <summary>
    ''' Fills the detail label combo with the Etiqueta rows of IDTipoEtiqueta 12, using IDEtiqueta
    ''' as the value and Nombre as the text. When the query returns no rows, the combo is left
    ''' unbound.
    ''' </summary>
    Private Sub MostrarEtiquetaEmpaqueDetalle()
        Dim SQLQuery As String
        Dim myDB As DBNew_Class
        Dim myGen As GeneraEtiqueta_Class
        Dim myDatosEtiq As DataSet

        myDB = New DBNew_Class()
        myGen = New GeneraEtiqueta_Class

        SQLQuery = " select IDEtiqueta,Nombre from etiqueta where IDTipoEtiqueta=" + CStr(12)
        myDatosEtiq = myDB.ObtienConsulta(SQLQuery)

        If (myDatosEtiq.Tables(0).Rows.Count > 0) Then
            ddlIDEtiquetaEmpaqueDetalle.DataSource = myDatosEtiq
            ddlIDEtiquetaEmpaqueDetalle.DataValueField = "IDEtiqueta"
            ddlIDEtiquetaEmpaqueDetalle.DataTextField = "Nombre"
            ddlIDEtiquetaEmpaqueDetalle.DataBind()
        End If

        If Not myDatosEtiq Is Nothing Then
            myDatosEtiq.Dispose()
            myDatosEtiq = Nothing
        End If

        myDB.Dispose()
    End Sub

    Private Sub ddlTipoEtiqueta_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlTipoEtiqueta.SelectedIndexChanged
        ' The detail layout combo and its caption are shown only for the detail label type. Any
        ' other value leaves their visibility unchanged.
        If ddlTipoEtiqueta.SelectedValue = "Etiqueta Caja" Then
            ddlIDEtiquetaEmpaqueDetalle.Visible = False
            lblIDEtiquetaEmpaqueDetalle.Visible = False
        ElseIf ddlTipoEtiqueta.SelectedValue = "Etiqueta Detalle" Then
            ddlIDEtiquetaEmpaqueDetalle.Visible = True
            lblIDEtiquetaEmpaqueDetalle.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the new scale's weight and saves the choice for this user, so that Bascula() can
    ''' preselect it the next time the scales are loaded.
    ''' </summary>
    Private Sub ddlBascula_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlBascula.SelectedIndexChanged
        Dim myConfig As VariablesPC_Class
        myConfig = New VariablesPC_Class

        CargaPesoBascula()

        myConfig.Escribe(User.Identity.Name, "IDBascula", ddlBascula.SelectedValue)

    End Sub

    ''' <summary>
    ''' Starts a session at the station. The warehouse must be numeric. The scale combo is filled
    ''' before Bascula() restores the saved scale, and then the warehouse is locked. Locking it
    ''' means the later CInt conversions of txtIDBodega see the validated value. The label field,
    ''' the action buttons and the detail label list are turned on only when the scales load without
    ''' error.
    ''' </summary>
    Private Sub cmdBasculas_Click(sender As Object, e As EventArgs) Handles cmdBasculas.Click
        Dim myBascula As LORSANIX.Bascula_Class
        myBascula = New LORSANIX.Bascula_Class

        If IsNumeric(txtIDBodega.Text) Then
            myBascula.IDBodega = CInt(txtIDBodega.Text.Trim())
            myBascula.CargaComboDB(ddlBascula)

            If Not myBascula.Err Then
                Bascula()
                txtIDBodega.Enabled = False
                txtEtiquetaEmpaque.Enabled = True

                cmdEmpaque.Visible = True
                cmdDeshacerEmpaque.Visible = True
                cmdAplicaFiltro.Visible = True

                MostrarEtiquetaEmpaqueDetalle()

            Else
                DisplayError(Me, myBascula.ErrorStr)
            End If
        Else
            DisplayError(Me, "La bodega debe ser numerica")
        End If
        myBascula = Nothing

    End Sub
End Class
