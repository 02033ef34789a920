' Code-behind for a page that looks up a packing master label, checks it, lists its packages in a
' grid, and prints a label or packing list for each row where the user typed a label count. The
' filter button runs ValidaEmbarqueTerminado and, only if it passes, refreshGrid and enables both
' print buttons. The two print handlers share one rule: _ValidaNumerosEtiquetas must accept the
' typed counts. Then RecorreGrid or ImprimeListaEmpaque walks the grid rows in order and hands
' each filled row to GeneraEtiqueta_Class. Company, warehouse and user are carried in page text
' boxes seeded from Session and the signed-in identity.
Option Explicit On
''' <summary>
''' The page declares no fields, so state between postbacks lives only in its controls' view state
''' and in Session.
''' </summary>
Public Class emp_ImpresionEmpaque
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Variables "


#End Region

    ''' <summary>
    ''' Runs the setup only on the first request, so values a user changed in the header boxes
    ''' survive later postbacks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
        End If
    End Sub
    ''' <summary>
    ''' The company comes from Session; the warehouse is always preset to 1, and refreshGrid and
    ''' GeneraEtiqueta use that box as the warehouse.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        txtIDBodega.Text = 1
    End Sub
    ''' <summary>
    ''' Handles the filter button, which gates printing on a successful check of the typed master
    ''' label.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Both print buttons are disabled first, so any failed check leaves printing off until a
        ' later filter succeeds.
        cmdImprimir.Disabled = True
        cmdImprimirListaEmpaque.Disabled = True
        Dim IDEmbarque As String
        ' IDEmbarque is passed ByVal, so the shipment ID looked up inside is not returned here;
        ' only the Boolean result is used.
        Dim Res As Boolean = ValidaEmbarqueTerminado(IDEmbarque)
        If Res Then
            refreshGrid()
            cmdImprimir.Disabled = False
            cmdImprimirListaEmpaque.Disabled = False
        End If
    End Sub
    ''' <summary>
    ''' Prints labels only when the grid holds rows; RecorreGrid then decides which rows get
    ''' printed.
    ''' </summary>
    Private Sub cmdImprimir_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImprimir.ServerClick
        If DGDatos.Items.Count > 0 Then
            RecorreGrid()
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count is the number of rows shown on the
    ''' grid, which is the current page when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString
        End Select

    End Sub
    ''' <summary>
    ''' Returns True only when the master label has a shipment and the state check below finds no
    ''' rows; otherwise returns False and may show a message.
    ''' </summary>
    Private Function ValidaEmbarqueTerminado(ByVal _IDEmbarque As String) As Boolean
        Dim DB As New DBNew_Class
        Dim strSQL As String
        ValidaEmbarqueTerminado = False
        ' Single quotes are doubled so the typed label stays inside the SQL string literal.
        strSQL = "SELECT Top 1 IDEmbarque FROM RegistroSurtido(NOLOCK)WHERE EtiquetaMaestra='" & Replace(txtEtiquetaEmpaque.Text, "'", "''") & "'"
        _IDEmbarque = DB.ObtienePrimerDato(strSQL)
        strSQL = "SELECT Top 1 IDDetalleEmbarque FROM RegistroSurtido(NOLOCK)WHERE EtiquetaMaestra='" & Replace(txtEtiquetaEmpaque.Text, "'", "''") & "'"
        Dim lIDDetalleEmbarque As Long
        ' Val turns an empty or non-numeric result into 0, so a missing detail ID reaches the
        ' state check as 0.
        lIDDetalleEmbarque = Val(DB.ObtienePrimerDato(strSQL))
        If Not _IDEmbarque.Trim = "" Then
            ' Collects the package labels under this master label whose row is in state 2, then
            ' counts the rows that use any of those packages as their master label.
            strSQL = "  SELECT COUNT(*)FROM RegistroSurtido(NOLOCK)WHERE EtiquetaMaestra IN ("
            strSQL += " SELECT EtiquetaEmpaque FROM RegistroSurtido(NOLOCK)"
            strSQL += " WHERE EtiquetaMaestra='" & Replace(txtEtiquetaEmpaque.Text, "'", "''") & "'"
            strSQL += "     AND IDEstadoRegistroSurtido=2)"
            ' A count of 0 means no such rows exist, which is the only case that returns True.
            If CInt(DB.ObtienePrimerDato(strSQL)) = 0 Then
                ValidaEmbarqueTerminado = True
                ' The image button is also enabled by the caller after a True result; enabling it
                ' here has the same effect.
                cmdImprimir.Disabled = False
            End If
            Dim SurteTarea As New SurteTarea_Class
            ' The shipment state check runs whether or not the count passed; its error is shown
            ' but does not change the returned value.
            SurteTarea.VerificaEstadoEmbarqueEmpaque(_IDEmbarque, lIDDetalleEmbarque)
            If SurteTarea.Err Then
                Common_Class.DisplayError(Me, SurteTarea.ErrorStr, False)
            End If
            SurteTarea = Nothing
        Else
            Common_Class.DisplayError(Me, "No Existen registros para la Etiqueta de Empaque.", False)
        End If
        DB.Dispose()
        DB = Nothing
    End Function
    ''' <summary>
    ''' Builds one aggregated query for the master label and binds it to DGDatos; the column order
    ''' of the result and the grid's cell positions must stay in step with RecorreGrid.
    ''' </summary>
    Private Sub refreshGrid()
        Dim DB As New DBNew_Class
        Dim rs As DataSet
        Dim strSQL As String
        Dim sEtiqueta As String = Replace(txtEtiquetaEmpaque.Text, "'", "''")
        ' PESOTEORICO sums quantity times product weight, with a missing weight counted as 1; for
        ' example, 3 units of weight 2.5 plus 4 units with no weight give 7.5 + 4 = 11.5.
        strSQL = "  SELECT RS.ETIQUETAMAESTRA,RS.IDDOCUMENTOSALIDA,D.IDDESTINO,D.NOMBRE NOMBREDESTINO,COUNT(*)NOPRODUCTOS,RS.ETIQUETAEMPAQUE," & vbCrLf
        strSQL += "     DS.IDTIPOSALIDA,DE.IDANDEN,D.CALLENUMERO,D.COLONIAPOBLACION,D.DELEGACIONMUNICIPIO,D.ESTADOFEDERATIVO,D.CODIGOPOSTAL," & vbCrLf
        strSQL += "     ISNULL(SUM(RS.CANTIDADSURTIDA*ISNULL(P.PESO,1)),0)PESOTEORICO,ISNULL(EE.PESO,0)PESOBASCULA,TS.NOMBRE NOMBRETIPOSALIDA," & vbCrLf
        strSQL += "     D.TELEFONO1 TELEFONO,D.RFC,MAX(RS.FechaHoraSurtido)FECHAHORA,BS.Nombre NOMBREBASCULA,DE.IDEMBARQUE,MAX(DetS.Observacion)OBSERVACION," & vbCrLf
        strSQL += "     MAX(DetS.Nota1)NOTA1,MAX(DetS.Nota2)NOTA2,MAX(DetS.FacturaCliente)FACTURACLIENTE," & vbCrLf
        ' USUARIOSURTIO takes the user of the first matching transaction of type 5 or 42 over the
        ' sets recorded under this master label.
        strSQL += "     (SELECT TOP 1 IDUSUARIO FROM TRANSCONJUNTO(NOLOCK)WHERE IDTIPOTRANSACCION IN(5,42) AND IDCONJUNTO IN(SELECT RS.IDCONJUNTO FROM REGISTROSURTIDO RS(NOLOCK)WHERE ETIQUETAMAESTRA='" & sEtiqueta & "'))USUARIOSURTIO," & vbCrLf
        strSQL += "     MAX(RS.IDPRODUCTO)IDPRODUCTO,SUM(RS.CANTIDADSURTIDA)CANTIDAD" & vbCrLf
        strSQL += " FROM REGISTROSURTIDO RS(NOLOCK)" & vbCrLf
        strSQL += " " & vbTab & "INNER JOIN DOCUMENTOSALIDA DS(NOLOCK)ON DS.IDDOCUMENTOSALIDA=RS.IDDOCUMENTOSALIDA AND DS.IDCOMPANIA=RS.IDCOMPANIA AND DS.IDBODEGA=RS.IDBODEGA" & vbCrLf
        strSQL += " " & vbTab & "INNER JOIN DETALLEEMBARQUE DE(NOLOCK)ON DE.IDEMBARQUE=RS.IDEMBARQUE AND DE.IDDETALLEEMBARQUE=RS.IDDETALLEEMBARQUE " & vbCrLf
        strSQL += "     INNER JOIN DETALLESALIDA DetS(NOLOCK)ON DetS.IDDocumentoSalida=RS.IDDocumentoSalida AND DetS.IDDetalleSalida=RS.IDDetalleSalida AND DetS.IDSubDetalleSalida=RS.IDSubDetalleSalida" & vbCrLf
        strSQL += " " & vbTab & "INNER JOIN DESTINO D(NOLOCK)ON D.IDDESTINO=DS.IDDESTINO" & vbCrLf
        strSQL += "     INNER JOIN PRODUCTO P(NOLOCK)ON P.IDPRODUCTO=RS.IDPRODUCTO AND P.IDCOMPANIA=RS.IDCOMPANIA" & vbCrLf
        strSQL += "     INNER JOIN TIPOSALIDA TS(NOLOCK) ON TS.IDTIPOSALIDA=DS.IDTIPOSALIDA" & vbCrLf
        strSQL += "    " & vbTab & "INNER JOIN ETIQUETAEMPAQUE EE(NOLOCK) ON EE.ETIQUETAEMPAQUE=RS.ETIQUETAMAESTRA" & vbCrLf
        strSQL += "     LEFT JOIN BASCULA BS(NOLOCK) ON BS.IDBASCULA=EE.IDBASCULA AND BS.IDBODEGA=RS.IDBODEGA" & vbCrLf
        ' Selects every row whose package label appears under the typed master label, so each
        ' package's full contents are listed.
        strSQL += " WHERE RS.ETIQUETAEMPAQUE IN (SELECT RS.ETIQUETAEMPAQUE FROM REGISTROSURTIDO RS(NOLOCK) " & vbCrLf
        strSQL += " " & vbTab & "WHERE ETIQUETAMAESTRA='" & sEtiqueta & "') " & vbCrLf
        ' A String compared with Nothing is compared with the empty string, so the filter is added
        ' only when the box has text; Val gives 0 for non-numeric text.
        If txtIDBodega.Text <> Nothing Then
            strSQL += "     AND RS.IDBODEGA=" & Val(txtIDBodega.Text) & vbCrLf
        End If
        If txtIDCompania.Text <> Nothing Then
            strSQL += "     AND RS.IDCOMPANIA=" & Val(txtIDCompania.Text) & vbCrLf
        End If
        strSQL += " GROUP BY RS.ETIQUETAMAESTRA,RS.IDDOCUMENTOSALIDA,D.IDDESTINO,D.NOMBRE,RS.ETIQUETAEMPAQUE," & vbCrLf
        strSQL += "     DS.IDTIPOSALIDA,DE.IDANDEN,D.CALLENUMERO,D.COLONIAPOBLACION,D.DELEGACIONMUNICIPIO,D.ESTADOFEDERATIVO,D.CODIGOPOSTAL," & vbCrLf
        ' ISNULL(EE.PESO,0) is grouped as the same expression so the scale weight can be selected
        ' without aggregation.
        strSQL += "     ISNULL(EE.PESO,0), TS.NOMBRE,D.TELEFONO1,D.RFC,BS.Nombre,DE.IDEMBARQUE" & vbCrLf
        ' This ordering fixes the grid row order, which is also the order RecorreGrid and
        ' ImprimeListaEmpaque use to number and print rows.
        strSQL += " ORDER BY RS.IDDOCUMENTOSALIDA ASC, RS.ETIQUETAEMPAQUE ASC, RS.ETIQUETAMAESTRA ASC" & vbCrLf

        DGDatos.DataSource = DB.ObtienConsulta(strSQL)
        ' If binding fails, for example because the stored page index is past the new data, the
        ' grid goes back to page 0, is rebound and the message is shown.
        Try
            DGDatos.DataBind()
        Catch ex As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, ex.Message, False)
        End Try

        ' With no rows the grid is rebound to Nothing, so no earlier result stays visible.
        If DGDatos.Items.Count < 1 Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If

        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        DB.Dispose()
        DB = Nothing
    End Sub
    ''' <summary>
    ''' Sends one label job per grid row whose count box has text, reading row values by cell
    ''' position.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim cuantosRegistros As String
        Dim i As Long
        Dim IDDocumentoSalida, EtiquetaMaestra, IDDestino, NombreDestino, EtiquetaEmpaque, IDTipoSalida As String
        Dim IDAnden, CalleNumero, ColoniaPoblacion, DelegacionMunicipio As String
        Dim EstadoFederativo, CodigoPostal, PesoTeorico, PesoBascula As String
        Dim NumeroEtiquetas As TextBox
        Dim errorStr As String
        Dim LineaEtiqueta As String
        Dim Imprime As Boolean = False
        Dim folioSalida As Integer
        Dim NombreTipoSalida As String
        Dim FechaHora As Date
        Dim Telefono, RFC, NombreBascula, _Observacion, _Nota1, _Nota2, _FacturaCliente, _UsuarioSurtio, sIDEmbarque, _IDProducto As String
        Dim _Cantidad As Double
        ' The count of filled rows comes back through a ByRef Integer parameter into a String
        ' variable, hence the CDbl below.
        If _ValidaNumerosEtiquetas(errorStr, cuantosRegistros) Then
            For i = 0 To DGDatos.Items.Count - 1
                'Evalua si la caja de texto existe
                NumeroEtiquetas = CType(DGDatos.Items(CInt(i)).FindControl("txtGrid"), TextBox)
                If NumeroEtiquetas.Text <> Nothing Then
                    ' folioSalida counts filled rows only, so skipped rows do not advance it.
                    folioSalida += 1
                    IDDocumentoSalida = DGDatos.Items(CInt(i)).Cells(0).Text
                    EtiquetaMaestra = DGDatos.Items(CInt(i)).Cells(1).Text
                    IDDestino = DGDatos.Items(CInt(i)).Cells(2).Text
                    NombreDestino = DGDatos.Items(CInt(i)).Cells(3).Text
                    EtiquetaEmpaque = DGDatos.Items(CInt(i)).Cells(5).Text
                    IDTipoSalida = DGDatos.Items(CInt(i)).Cells(6).Text
                    IDAnden = DGDatos.Items(CInt(i)).Cells(7).Text
                    CalleNumero = DGDatos.Items(CInt(i)).Cells(8).Text
                    ColoniaPoblacion = DGDatos.Items(CInt(i)).Cells(9).Text
                    DelegacionMunicipio = DGDatos.Items(CInt(i)).Cells(10).Text
                    EstadoFederativo = DGDatos.Items(CInt(i)).Cells(11).Text
                    CodigoPostal = DGDatos.Items(CInt(i)).Cells(12).Text
                    PesoTeorico = DGDatos.Items(CInt(i)).Cells(13).Text
                    PesoBascula = DGDatos.Items(CInt(i)).Cells(14).Text
                    NombreTipoSalida = DGDatos.Items(CInt(i)).Cells(15).Text
                    ' The DataGrid renders an empty cell as "&nbsp;". Mapping it to Nothing gives
                    ' the default Date here and an empty phone below.
                    FechaHora = CDate(IIf(DGDatos.Items(CInt(i)).Cells(16).Text = "&nbsp;", Nothing, DGDatos.Items(CInt(i)).Cells(16).Text))
                    Telefono = CStr(IIf(DGDatos.Items(CInt(i)).Cells(17).Text = "&nbsp;", Nothing, DGDatos.Items(CInt(i)).Cells(17).Text))
                    RFC = DGDatos.Items(CInt(i)).Cells(18).Text
                    NombreBascula = DGDatos.Items(CInt(i)).Cells(19).Text
                    sIDEmbarque = DGDatos.Items(CInt(i)).Cells(20).Text
                    _Observacion = DGDatos.Items(CInt(i)).Cells(21).Text
                    _Nota1 = DGDatos.Items(CInt(i)).Cells(22).Text
                    _Nota2 = DGDatos.Items(CInt(i)).Cells(23).Text
                    _FacturaCliente = DGDatos.Items(CInt(i)).Cells(24).Text
                    _UsuarioSurtio = DGDatos.Items(CInt(i)).Cells(25).Text
                    _IDProducto = DGDatos.Items(CInt(i)).Cells(26).Text
                    _Cantidad = DGDatos.Items(CInt(i)).Cells(27).Text
                    ' Imprime is set only on the last filled row; for example, with rows 1 and 3
                    ' filled, cuantosRegistros is 2, row 1 gets folio 1 and False, and row 3 gets
                    ' folio 2 and True.
                    If folioSalida = CDbl(cuantosRegistros) Then
                        Imprime = True
                    End If
                    ' LineaEtiqueta is passed ByRef, so each call sees the text built by earlier
                    ' rows; i + 1 is the 1-based grid position, not the folio.
                    GeneraEtiqueta(IDDocumentoSalida, EtiquetaMaestra, IDDestino, NombreDestino, EtiquetaEmpaque, IDTipoSalida, IDAnden, CalleNumero, ColoniaPoblacion, DelegacionMunicipio, EstadoFederativo, CodigoPostal, PesoTeorico, PesoBascula, i + 1, NumeroEtiquetas.Text, NombreTipoSalida, FechaHora, Telefono, RFC, NombreBascula, LineaEtiqueta, Imprime, sIDEmbarque, _Observacion, _Nota1, _Nota2, _FacturaCliente, _UsuarioSurtio, _IDProducto, _Cantidad)
                    ' Separates the text of one row from the next.
                    LineaEtiqueta += vbCrLf
                End If
            Next
        Else
            Common_Class.DisplayError(Me, errorStr, False)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when at least one count box has text and every filled box is numeric, with
    ''' cuantosRegistros set to the number of filled boxes; empty boxes are skipped.
    ''' </summary>
    Private Function _ValidaNumerosEtiquetas(ByRef _errorStr As String, ByRef cuantosRegistros As Integer) As Boolean
        Dim i As Long
        Dim NumeroEtiquetas As TextBox
        Dim EncontroDato As Boolean = False
        cuantosRegistros = 0
        For i = 0 To DGDatos.Items.Count - 1
            NumeroEtiquetas = CType(DGDatos.Items(CInt(i)).FindControl("txtGrid"), TextBox)
            If NumeroEtiquetas.Text <> Nothing Then
                If IsNumeric(NumeroEtiquetas.Text) Then
                    cuantosRegistros += 1
                    EncontroDato = True
                Else
                    EncontroDato = False
                    _errorStr = "El numéro de etiquetas debe contener un valor numérico"
                    Return EncontroDato
                End If
            End If
        Next
        ' Reached with False only when no box had text, so the message asks for counts instead of
        ' naming bad input.
        If Not EncontroDato Then
            _errorStr = "Debe asignar el numéro de etiquetas a imprimir"
        End If
        Return EncontroDato
    End Function
    ''' <summary>
    ''' Sends one row to GeneraEtiqueta_Class, adding warehouse, company, user and the optional
    ''' reprint folio from the page, and shows a result message for each call.
    ''' </summary>
    Private Sub GeneraEtiqueta(ByVal _IDDocumentoSalida As String, ByVal _EtiquetaMaestra As String, ByVal _IDDestino As String, ByVal _NombreDestino As String, ByVal _EtiquetaEmpaque As String, ByVal _IDTipoSalida As String, ByVal _IDAnden As String, ByVal _CalleNumero As String, ByVal _ColoniaPoblacion As String, ByVal _DelegacionMunicipio As String, ByVal _EstadoFederativo As String, ByVal _CodigoPostal As String, ByVal _PesoTeorico As String, ByVal _PesoBascula As String, ByVal _NumeroEtiqueta As Integer, ByVal _NumeroEtiquetas As Integer, ByVal _NombreTipoSalida As String, ByVal _FechaHora As Date, ByVal _Telefono As String, ByVal _RFC As String, ByVal _NombreBascula As String, ByRef CadenaEtiqueta As String, ByVal Imprime As Boolean, ByRef _IDEmbarque As String, ByRef _Observacion As String, ByRef _Nota1 As String, ByRef _Nota2 As String, ByRef _FacturaCliente As String, ByRef _UsuarioSurtio As String, ByRef _IDProducto As String, ByRef _Cantidad As Double)
        Dim Etiqueta As New GeneraEtiqueta_Class
        Dim iBodega As Long = txtIDBodega.Text
        Dim lIDCompania As Long = txtIDCompania.Text
        Dim sNombreCompania As String = txtNombreCompania.Text.Trim
        Dim sUsuario As String = lblUsuario.Text.Trim
        Dim folioReimpresion As Integer = 0
        ' A reprint folio is used only when that box holds a number; otherwise 0 is passed.
        If IsNumeric(txtIDEtiquetaEmpaqueReimpresion.Text.Trim) Then
            folioReimpresion = txtIDEtiquetaEmpaqueReimpresion.Text
        End If
        Etiqueta.ReimprimeEtiquetaEmpaque(iBodega, lIDCompania, sNombreCompania, sUsuario, _IDDocumentoSalida, _EtiquetaMaestra, _IDDestino, _NombreDestino, _EtiquetaEmpaque, _IDTipoSalida, _IDAnden, _CalleNumero, _ColoniaPoblacion, _DelegacionMunicipio, _EstadoFederativo, _CodigoPostal, _PesoTeorico, _PesoBascula, _NumeroEtiqueta, _NumeroEtiquetas, _NombreTipoSalida, _FechaHora, _Telefono, _RFC, _NombreBascula, CadenaEtiqueta, Imprime, _IDEmbarque, _Observacion, _Nota1, _Nota2, _FacturaCliente, _UsuarioSurtio, _IDProducto, _Cantidad, folioReimpresion)
        If Not Etiqueta.Err Then
            Common_Class.DisplayMsg(Me, "Impresion etiqueta empaque", "Generacion de etiqueta empaque completado con exito", False)
        Else
            Common_Class.DisplayError(Me, Etiqueta.ErrorStr, False)
        End If
        Etiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Unlike the label path, the warehouse here is the first one the database lists for the
    ''' signed-in user, not the page's warehouse box, and the company comes straight from Session.
    ''' </summary>
    Private Sub ListaDeEmpaque(ByVal _EtiquetaEmpaque As String, ByVal _lNumeroEtiquetas As Long, ByVal _numeroArchivo As Integer)
        Dim Etiqueta As New GeneraEtiqueta_Class
        Dim DB As New DBNew_Class
        Dim iBodega, lIDCompania As Long
        Dim sUsuario As String
        lIDCompania = Session("Cia")
        sUsuario = User.Identity.Name
        iBodega = DB.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & Replace(User.Identity.Name, "'", "''") & "'")
        Etiqueta.ListaDeEmpaque(iBodega, lIDCompania, sUsuario, _EtiquetaEmpaque, _lNumeroEtiquetas, _numeroArchivo)
        DB.Dispose()
        Etiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Uses the same count validation as label printing, then sends each filled row's label and
    ''' count with a running sequence number that starts at 1.
    ''' </summary>
    Private Sub ImprimeListaEmpaque()
        Dim i As Long
        Dim EtiquetaEmpaque As String
        Dim NumeroEtiquetas As TextBox
        Dim errorStr As String
        Dim folioEnviado As Integer = 0
        Dim cuantosRegistros As String
        If _ValidaNumerosEtiquetas(errorStr, cuantosRegistros) Then
            For i = 0 To DGDatos.Items.Count - 1
                NumeroEtiquetas = CType(DGDatos.Items(CInt(i)).FindControl("txtGrid"), TextBox)
                If NumeroEtiquetas.Text <> Nothing Then
                    folioEnviado += 1
                    'Evalua si la caja de texto existe
                    EtiquetaEmpaque = DGDatos.Items(CInt(i)).Cells(1).Text
                    ListaDeEmpaque(EtiquetaEmpaque, NumeroEtiquetas.Text, folioEnviado)
                End If
            Next
        Else
            Common_Class.DisplayError(Me, errorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Prints packing lists only when the grid holds rows.
    ''' </summary>
    Private Sub cmdImprimirListaEmpaque_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImprimirListaEmpaque.ServerClick
        If DGDatos.Items.Count > 0 Then
            ' When the ModuloPackingList setting is "SI", Session("PackingList") is set only for
            ' the length of the print call and then cleared, so only code running during that call
            ' sees it.
            If CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("ModuloPackingList").GetValue(0)) = "SI" Then
                Session("PackingList") = "SI"
                ImprimeListaEmpaque()
                Session("PackingList") = Nothing
            Else
                ImprimeListaEmpaque()
            End If

        End If
    End Sub
End Class
