' Exports selected documents as XML files built from templates stored in configuration tables. On
' first load the page fills the configuration dropdown and lists documents with that
' configuration's listing query; cmdAplicar_Click re-runs the listing with optional date bounds.
' cmdEjecuta_Click calls creaXML for each checked grid row. creaXML assembles the text from
' header, section, table and field rows, writes it to a configured folder, optionally uploads it
' over FTP, optionally deletes it, and then sets IDEstadoInterfaz=2 on the source row. The
' ErrorFTP field is the only state shared between these steps: a failed upload sets it and stops
' the loop.
Imports System.IO
Imports System.Drawing.Image
Imports System.Text
Imports System.Security.Cryptography
Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Public Class ifz_ExportacionArchivoXML
    Inherits System.Web.UI.Page

    Dim IDDocumentoIngreso As String = ""
    Dim IDDocumentoSalida As String = ""
    Dim IDTipoIngresoImportacion As String
    Dim IDTipoSalidaImportacion As String
    ''' <summary>
    ''' Only creaXML sets this, when an upload fails. cmdEjecuta_Click reads it to stop processing
    ''' and to skip the success message. It starts False on every request because each request gets
    ''' a new page instance.
    ''' </summary>
    Dim ErrorFTP As Boolean = False


    ''' <summary>
    ''' Returns True only when both boxes hold numeric text and the user's warehouse/company
    ''' assignment lookup returns the same warehouse ID as the one typed. Non-numeric input skips
    ''' the query and keeps the default False.
    ''' </summary>
    Private Function BodegaUsuarioCompania() As Boolean

        BodegaUsuarioCompania = False

        If IsNumeric(txtIDBodega.Text) AndAlso IsNumeric(txtIDCompania.Text) Then

            Dim _Class As New DBNew_Class
            Dim sQuery As String
            sQuery = "  SELECT IDBodega "
            sQuery = sQuery & " FROM UsuarioBodegaCompania(NOLOCK)"
            sQuery = sQuery & " WHERE IDBodega=" & txtIDBodega.Text
            sQuery = sQuery & "    AND IDCompania=" & txtIDCompania.Text
            ' Apostrophes in the login name are doubled so it stays inside the SQL string literal.
            sQuery = sQuery & "    AND IDUsuario='" & Replace(User.Identity.Name, "'", "''") & "'"

            If txtIDBodega.Text = _Class.ObtienePrimerDato(sQuery) Then
                BodegaUsuarioCompania = True
            End If
            _Class.Dispose()
            _Class = Nothing

        End If

    End Function
    ''' <summary>
    ''' An empty warehouse box counts as allowed. Otherwise the user must be assigned to that
    ''' warehouse. On refusal a message is shown and False is returned, and every caller then stops
    ''' before querying.
    ''' </summary>
    Private Function BodegaPermitida() As Boolean

        If txtIDBodega.Text.Trim() = "" OrElse BodegaUsuarioCompania() Then Return True
        Common_Class.DisplayMsg(Me, "Error", "No tiene permisos sobre la bodega seleccionada.", False)
        Return False

    End Function
    Private Function VerificaTipoDocumento() As Boolean

        Return True

    End Function
    ''' <summary>
    ''' Returns the input unchanged when it is null, empty, or only digits that fit in a Long.
    ''' NumberStyles.None rejects signs, spaces and separators. So "12" stays "12", while "-3", "1
    ''' 2" or a value too long for a Long become "". This keeps placeholder substitution to plain
    ''' digits.
    ''' </summary>
    Private Shared Function ValorNumerico(ByVal valor As String) As String

        Dim numero As Long
        If String.IsNullOrEmpty(valor) OrElse Long.TryParse(valor, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, numero) Then
            Return valor
        End If
        Return ""

    End Function
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim _DS As New DataSet
        Dim _Class As New DBNew_Class
        Dim sQuery As String

        If Page.IsPostBack = False Then

            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
            fecdel.ID = "fecdel"
            fecal.ID = "fecal"

            ' The button's onclick runs the client-side _datosCompletos check first and returns
            ' its result.
            cmdEjecuta.Attributes.Add("onclick", "return _datosCompletos();" + ClientScript.GetPostBackEventReference(cmdEjecuta, ""))

            sQuery = "SELECT IDConfiguracionImportacionXML as ID, Nombre FROM ConfiguracionImportacionXML ORDER BY Nombre"
            _DS = _Class.ObtienConsulta(sQuery)
            ' The dropdown is bound only when configurations exist.
            If _DS.Tables(0).Rows.Count > 0 Then
                DDLTipoDocumento.DataSource = _DS.Tables(0)
                DDLTipoDocumento.DataValueField = "ID"
                DDLTipoDocumento.DataTextField = "Nombre"
                DDLTipoDocumento.DataBind()
            End If

            _DS.Dispose()
            _Class.Dispose()

            _DS = Nothing
            _Class = Nothing

            ' Invoked directly so the grid already lists documents for the first configuration
            ' when the page first opens.
            DDLTipoDocumento_SelectedIndexChanged(Nothing, EventArgs.Empty)
        End If

    End Sub

    Protected Sub cmdEjecuta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEjecuta.Click


        Dim I As Integer

        Dim iddoc As String

        If Not BodegaPermitida() Then Exit Sub

        ' Rows are processed in grid order. Documents exported before an FTP failure are not
        ' undone.
        For I = 0 To DGDatos.Items.Count - 1
            ' The selection CheckBox is taken as control index 1 of the last column. A different
            ' template layout makes this cast throw.
            If CType(DGDatos.Items(I).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked = True Then

                ' The first cell's text is the document key that creaXML uses in its filters and
                ' file name.
                iddoc = DGDatos.Items(I).Cells(0).Text

                creaXML(iddoc)

                If ErrorFTP Then
                    Exit For
                End If

            End If
        Next

        ' Re-lists the documents with the current date filters so the grid reflects the status
        ' updates made by creaXML.
        cmdAplicar_Click(Nothing, EventArgs.Empty)
        If Not ErrorFTP Then
            Common_Class.DisplayMsg(Me, "Error", "Se generaron los XML con exito.", False)
        End If


    End Sub

    ''' <summary>
    ''' Nests four configuration levels. A header/footer row gives the outer text. Ordered sections
    ''' emit TagAbre/TagCierra one tab deep. Each section's tables run a SELECT whose rows become
    ''' record elements two tabs deep. Each field's value sits between its AbreTag/CierraTag three
    ''' tabs deep.
    ''' </summary>
    Public Sub creaXML(ByVal iddoc As String)

        Dim _DS As New DataSet
        Dim _DScabecera As New DataSet
        Dim _DSDetalle As New DataSet
        Dim _DSCampos As New DataSet
        Dim _DScampos2 As New DataSet
        Dim _Class As New DBNew_Class
        Dim _Class2 As New DBNew_Class
        Dim sQuery, sCampos, contenido As String
        Dim i, j, k, l As Integer
        Dim _Interfaz As New Interfaz_Class
        ' _Class uses the default connection and _Class2 the interface connection, which is where
        ' listing, Interfaz-based tables and the status update run.
        _Class2.TipoDB = "strConnInterfaz"

        sQuery = "SELECT Tabla, Condicion, headerText, footerText, campoLlave, Nombre FROM ConfiguracionImportacionXML WHERE IDConfiguracionImportacionXML=" & DDLTipoDocumento.SelectedValue

        _DS = _Class.ObtienConsulta(sQuery)

        If _DS.Tables(0).Rows.Count > 0 Then

            contenido = _DS.Tables(0).Rows(0)("headerText") & Chr(13) & Chr(10)

            sQuery = "SELECT IDDetalleImportacionXML, TagAbre, TagCierra FROM DetalleImportacionXML WHERE IDConfiguracionImportacionXML=" & DDLTipoDocumento.SelectedValue & " ORDER BY Orden"

            _DScabecera = _Class.ObtienConsulta(sQuery)

            For i = 0 To _DScabecera.Tables(0).Rows.Count - 1

                contenido = contenido & vbTab & _DScabecera.Tables(0).Rows(i)("TagAbre") & Chr(13) & Chr(10)

                sQuery = "SELECT IDCamposImportacionXMLTabla, Tabla, Condicion, AbreTag, CierraTag, CampoLlave, Base FROM CamposImportacionXML WHERE IDDetalleImportacionXML=" & _DScabecera.Tables(0).Rows(i)("IDDetalleImportacionXML")

                _DSDetalle = _Class.ObtienConsulta(sQuery)

                For j = 0 To _DSDetalle.Tables(0).Rows.Count - 1

                    ' The Orden order of the fields fixes the column positions in the generated
                    ' SELECT, and Item(k) later relies on those positions.
                    sQuery = "SELECT Campo, AbreTag, CierraTag FROM DetalleCamposImportacionXML WHERE IDCampoImportacionXML = " & _DSDetalle.Tables(0).Rows(j)("IDCamposImportacionXMLTabla") & " ORDER BY Orden"

                    _DSCampos = _Class.ObtienConsulta(sQuery)

                    ' For fields A and B on table T this builds "SELECT A,B FROM T".
                    sCampos = "SELECT "

                    For k = 0 To _DSCampos.Tables(0).Rows.Count - 1
                        If k > 0 Then
                            sCampos = sCampos & ","
                        End If
                        sCampos = sCampos & _DSCampos.Tables(0).Rows(k)("Campo")
                    Next

                    sCampos = sCampos & " FROM " & _DSDetalle.Tables(0).Rows(j)("Tabla")

                    ' CampoLlave "NO" means no per-document filter. Otherwise the key equals
                    ' iddoc. Condicion is joined with AND, so it must already begin with WHERE.
                    ' Example: Condicion "WHERE x=1", CampoLlave "IDDoc", iddoc "7" gives "...
                    ' WHERE x=1 AND IDDoc='7'".
                    If _DSDetalle.Tables(0).Rows(j)("CampoLlave") <> "NO" Then
                        If _DSDetalle.Tables(0).Rows(j)("Condicion").ToString <> "" Then
                            sCampos = sCampos & " " & _DSDetalle.Tables(0).Rows(j)("Condicion") & " AND " & _DSDetalle.Tables(0).Rows(j)("CampoLlave") & "='" & Replace(iddoc, "'", "''") & "'"
                        Else
                            sCampos = sCampos & " WHERE " & _DSDetalle.Tables(0).Rows(j)("CampoLlave") & "='" & Replace(iddoc, "'", "''") & "'"
                        End If
                    Else
                        If _DSDetalle.Tables(0).Rows(j)("Condicion") <> "" Then
                            sCampos = sCampos & " " & _DSDetalle.Tables(0).Rows(j)("Condicion")
                        End If
                    End If

                    sCampos = sCampos.Replace("$ID_BODEGA", ValorNumerico(txtIDBodega.Text))
                    sCampos = sCampos.Replace("$ID_COMPANIA", ValorNumerico(txtIDCompania.Text))

                    ' Base selects which connection runs the generated SELECT: "WMS" uses the
                    ' default one and "Interfaz" the interface one.
                    If _DSDetalle.Tables(0).Rows(j)("Base") = "WMS" Then
                        _DScampos2 = _Class.ObtienConsulta(sCampos)
                    ElseIf _DSDetalle.Tables(0).Rows(j)("Base") = "Interfaz" Then
                        _DScampos2 = _Class2.ObtienConsulta(sCampos)
                    End If

                    ' With no data rows, each field is still written once as an empty tag pair,
                    ' without the record's AbreTag/CierraTag wrapper.
                    If _DScampos2.Tables(0).Rows.Count <= 0 Then

                        For k = 0 To _DSCampos.Tables(0).Rows.Count - 1
                            contenido = contenido & vbTab & vbTab & _DSCampos.Tables(0).Rows(k)("AbreTag")
                            contenido = contenido & _DSCampos.Tables(0).Rows(k)("CierraTag") & Chr(13) & Chr(10)
                        Next

                    Else

                        ' Each result row becomes one record element containing every field in
                        ' configured order.
                        For l = 0 To _DScampos2.Tables(0).Rows.Count - 1

                            contenido = contenido & vbTab & vbTab & _DSDetalle.Tables(0).Rows(j)("AbreTag") & Chr(13) & Chr(10)

                            For k = 0 To _DSCampos.Tables(0).Rows.Count - 1

                                contenido = contenido & vbTab & vbTab & vbTab & _DSCampos.Tables(0).Rows(k)("AbreTag")

                                ' SecurityElement.Escape turns <, >, &, " and ' into entities, so
                                ' data values cannot break the markup.
                                contenido = contenido & System.Security.SecurityElement.Escape("" & _DScampos2.Tables(0).Rows(l).Item(k))

                                contenido = contenido & _DSCampos.Tables(0).Rows(k)("CierraTag") & Chr(13) & Chr(10)

                            Next

                            contenido = contenido & vbTab & vbTab & _DSDetalle.Tables(0).Rows(j)("CierraTag") & Chr(13) & Chr(10)

                        Next

                    End If

                    _DSCampos.Dispose()
                    _DScampos2.Dispose()

                Next

                contenido = contenido & vbTab & _DScabecera.Tables(0).Rows(i)("TagCierra") & Chr(13) & Chr(10)

                _DSDetalle.Dispose()

            Next

            contenido = contenido & _DS.Tables(0).Rows(0)("footerText")

            If contenido Is Nothing Then
                contenido = ""
            End If

            ' The file name is the configuration name with spaces replaced by underscores, plus
            ' the document key, with slashes replaced so the name stays inside the target folder.
            ' Name "Ingreso Bodega" and key "A/1" give "Ingreso_Bodega_A_1".
            sCampos = _DS.Tables(0).Rows(0)("Nombre").ToString.Replace(" ", "_") & "_" & iddoc
            sCampos = sCampos.Replace("/", "_")
            sCampos = sCampos.Replace("\", "_")

            ' rutaXML is prefixed directly, so the configured path must end with a directory
            ' separator.
            sQuery = _Interfaz._ValorConfiguracionInterfaz("rutaXML", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion) & sCampos & ".xml"

            ' The file is overwritten rather than appended, and Encoding.Unicode writes UTF-16
            ' with a byte-order mark.
            Dim escritor As New StreamWriter(sQuery, False, System.Text.Encoding.Unicode)
            escritor.Write(contenido)
            escritor.Close()

            ' Upload happens only when enviaXML-FTP is exactly "1". serverFTP is concatenated with
            ' the file name, so it must end with "/".
            If _Interfaz._ValorConfiguracionInterfaz("enviaXML-FTP", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion) = "1" Then

                Try

                    Dim request As System.Net.FtpWebRequest = CType(System.Net.WebRequest.Create(_Interfaz._ValorConfiguracionInterfaz("serverFTP", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion) & sCampos & ".xml"), System.Net.FtpWebRequest)

                    request.Credentials = New System.Net.NetworkCredential(_Interfaz._ValorConfiguracionInterfaz("userFTP", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion), _Interfaz._ValorConfiguracionInterfaz("passFTP", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion))

                    request.Method = Net.WebRequestMethods.Ftp.UploadFile

                    ' The file is read back from disk, so the upload carries exactly the bytes
                    ' just written.
                    Dim fileContents As Byte() = IO.File.ReadAllBytes(sQuery)

                    Dim requestStream As IO.Stream = request.GetRequestStream()

                    Try

                        requestStream.Write(fileContents, 0, fileContents.Length)

                    Finally

                        ' Runs in Finally so the FTP stream is closed even when Write throws.
                        requestStream.Close()

                        requestStream.Dispose()

                    End Try

                Catch ex As Exception

                    ' Any failure while creating the request, reading the file or uploading ends
                    ' here. Exiting skips deletion and the status update, so the local file
                    ' remains and the document keeps its status for a retry.
                    ErrorFTP = True

                    Common_Class.DisplayMsg(Me, "Error", "Error al subir los documentos vía ftp", False)

                    Exit Sub

                End Try

            End If

            ' Local deletion happens only after a successful upload or when upload is off, and
            ' only when borrarXML is "1".
            If _Interfaz._ValorConfiguracionInterfaz("borrarXML", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion) = "1" Then

                My.Computer.FileSystem.DeleteFile(sQuery)

            End If

            ' Removes " m" from the configured table name, which drops an alias such as
            ' "DocIngreso m" to "DocIngreso", then marks the document with IDEstadoInterfaz=2 in
            ' the interface database.
            sQuery = "UPDATE " & _DS.Tables(0).Rows(0)("Tabla").ToString.Replace(" m", "") & " SET IDEstadoInterfaz=2 WHERE " & _DS.Tables(0).Rows(0)("campoLlave") & " = '" & Replace(iddoc, "'", "''") & "'"

            sQuery = _Class2.EjecutaQuery(sQuery)

            _DScabecera.Dispose()

        Else

            ' Reached when the selected configuration ID has no row.
            Common_Class.DisplayMsg(Me, "Error", "No existe una configuración para el tipo de documento seleccionado.", False)

        End If

        _DS.Dispose()
        _Class.Dispose()
        _Class2.Dispose()


    End Sub

    Protected Sub txtIDBodega_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIDBodega.TextChanged


    End Sub

    ''' <summary>
    ''' Re-lists documents for the chosen configuration without date bounds, after the warehouse
    ''' permission check.
    ''' </summary>
    Protected Sub DDLTipoDocumento_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDLTipoDocumento.SelectedIndexChanged

        If Not BodegaPermitida() Then Exit Sub

        Dim _DS As New DataSet
        Dim _Class As New DBNew_Class
        Dim sQuery As String
        sQuery = "SELECT QueryListado FROM ConfiguracionImportacionXML WHERE IDConfiguracionImportacionXML=" & DDLTipoDocumento.SelectedValue
        _DS = _Class.ObtienConsulta(sQuery)
        If _DS.Tables(0).Rows.Count > 0 Then
            sQuery = CType(_DS.Tables(0).Rows(0).Item(0), String)
            sQuery = sQuery.Replace("$ID_BODEGA", ValorNumerico(txtIDBodega.Text))
            sQuery = sQuery.Replace("$ID_COMPANIA", ValorNumerico(txtIDCompania.Text))

            ' The listing query is read from the default database but executed on the interface
            ' connection.
            _Class.TipoDB = "strConnInterfaz"
            _DS = _Class.ObtienConsulta(sQuery)


            DGDatos.DataSource = _DS
            DGDatos.DataBind()

        End If

        _DS.Dispose()
        _Class.Dispose()

    End Sub

    ''' <summary>
    ''' Same listing as the dropdown handler, plus optional date bounds on the CampoFiltro3 column.
    ''' </summary>
    Protected Sub cmdAplicar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicar.Click

        If Not BodegaPermitida() Then Exit Sub


        Dim _DS As New DataSet
        Dim _Class As New DBNew_Class
        Dim sQuery As String
        sQuery = "SELECT QueryListado, CampoFiltro1, CampoFiltro2, CampoFiltro3 FROM ConfiguracionImportacionXML WHERE IDConfiguracionImportacionXML=" & DDLTipoDocumento.SelectedValue
        _DS = _Class.ObtienConsulta(sQuery)
        If _DS.Tables(0).Rows.Count > 0 Then
            sQuery = CType(_DS.Tables(0).Rows(0).Item(0), String)
            sQuery = sQuery.Replace("$ID_BODEGA", ValorNumerico(txtIDBodega.Text))
            sQuery = sQuery.Replace("$ID_COMPANIA", ValorNumerico(txtIDCompania.Text))

            Dim sDate() As String

            ' A date is used only when it is longer than seven characters and splits on "/" into
            ' at least three parts. Day/month/year parts are reordered into a year-month-day
            ' literal. The bound is appended with AND, so QueryListado must already contain a
            ' WHERE.
            If fecdel.Text.Length > 7 AndAlso fecdel.Text.Split("/"c).Length > 2 Then
                sDate = fecdel.Text.Split("/")
                sQuery = sQuery & " AND " & _DS.Tables(0).Rows(0).Item(3) & ">='" & Replace(sDate(2), "'", "''") & "-" & Replace(sDate(1), "'", "''") & "-" & Replace(sDate(0), "'", "''") & "'"
            End If

            ' The upper bound is inclusive and uses the same CampoFiltro3 column as the lower
            ' bound.
            If fecal.Text.Length > 7 AndAlso fecal.Text.Split("/"c).Length > 2 Then
                sDate = fecal.Text.Split("/")
                sQuery = sQuery & " AND " & _DS.Tables(0).Rows(0).Item(3) & "<='" & Replace(sDate(2), "'", "''") & "-" & Replace(sDate(1), "'", "''") & "-" & Replace(sDate(0), "'", "''") & "'"
            End If

            _Class.TipoDB = "strConnInterfaz"
            _DS = _Class.ObtienConsulta(sQuery)


            DGDatos.DataSource = _DS
            DGDatos.DataBind()

        End If

        _DS.Dispose()
        _Class.Dispose()

    End Sub

End Class
