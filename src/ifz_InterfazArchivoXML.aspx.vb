' Imports an uploaded XML file as an entry or exit document for the warehouse and company chosen
' on the page. The click handler saves the upload to a temporary folder, and ImportaXMLInterfaz
' picks mapping sets by document type. For most cases ScriptImportacion turns rows of
' ConfiguracionInterfazXML (ordered by Posicion) into INSERT statements, wrapped in one T-SQL
' transaction and run on the interface connection. One exit case instead fills object lists and
' hands them to Interfaz.AgregaDocumentoSalidaImportacion. The page fields for document and type
' IDs are written while the header statement is built, then read by the detail statements and by
' VerificaTipoDocumento, so the header must always be built first.
Imports System.IO
Imports System.Xml

Partial Class ifz_InterfazArchivoXML
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Document ID filled either from the XML or from a generated folio while the header INSERT is
    ''' built. It is then used as the parent key of every detail INSERT and in the success message.
    ''' </summary>
    Dim IDDocumentoIngreso As String = ""
    Dim IDDocumentoSalida As String = ""
    ''' <summary>
    ''' Type value read from the XML during the header build, checked later against the configured
    ''' import types. It stays Nothing when the header mapping has no IDTipoIngreso or IDTipoSalida
    ''' row.
    ''' </summary>
    Dim IDTipoIngresoImportacion As String
    Dim IDTipoSalidaImportacion As String

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted T-SQL literal, for example
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function TextoSQL(ByVal Valor As String) As String
        TextoSQL = Replace(Valor, "'", "''")
    End Function
    ''' <summary>
    ''' Formats numbers with the invariant culture, so the SQL text always uses a period as decimal
    ''' separator whatever the server culture is. Empty or non-numeric text becomes the literal
    ''' NULL, and a comparison such as IDBodega=NULL matches no row, so the lookups below return
    ''' nothing.
    ''' </summary>
    Private Function NumeroSQL(ByVal Valor As String) As String
        If IsNumeric(Valor) Then
            NumeroSQL = CDbl(Valor).ToString(Globalization.CultureInfo.InvariantCulture)
        Else
            NumeroSQL = "NULL"
        End If
    End Function

    ''' <summary>
    ''' True only when the warehouse text is numeric and the permission table has a row for that
    ''' warehouse, company and logged-in user. The first value returned must equal the warehouse
    ''' text as typed. Without a match the type list is not refilled.
    ''' </summary>
    Private Function BodegaUsuarioCompania() As Boolean
        BodegaUsuarioCompania = False
        If IsNumeric(txtIDBodega.Text) Then
            Dim clsDBN As New DBNew_Class
            Dim Cad As String
            Cad = "  SELECT IDBodega "
            Cad &= " FROM UsuarioBodegaCompania(NOLOCK)"
            Cad &= " WHERE IDBodega=" & NumeroSQL(txtIDBodega.Text)
            Cad &= "    AND IDCompania=" & NumeroSQL(txtIDCompania.Text)
            Cad &= "    AND IDUsuario='" & TextoSQL(User.Identity.Name) & "'"
            If txtIDBodega.Text = clsDBN.ObtienePrimerDato(Cad) Then
                BodegaUsuarioCompania = True
            End If
            clsDBN.Dispose()
            clsDBN = Nothing
        End If
    End Function
    ''' <summary>
    ''' Chooses the check by document type: "1" checks entry import types and "2" checks exit import
    ''' types. Any other value leaves the function at its default of False, so the import is
    ''' rejected.
    ''' </summary>
    Private Function VerificaTipoDocumento() As Boolean
        Dim TipoDocumento As String
        TipoDocumento = DDLTipoDocumento.SelectedValue
        ' Si el documento a importar(DETALLE) es para un ingreso por importación
        ' No es compatible con el encabezado.
        If TipoDocumento = "1" Then
            ' Validamos que el Tipo de ingreso exista para el Tipo de Documento
            VerificaTipoDocumento = VerificaTipoIngresoImportacion()
        ElseIf TipoDocumento = "2" Then
            ' Validamos que el Tipo de ingreso exista para el Tipo de Documento
            VerificaTipoDocumento = VerificaTipoSalidaImportacion()
        End If
    End Function
    ''' <summary>
    ''' Reads IDTipoSalidaImportacion for the warehouse, company and selected exit type. It is
    ''' treated as a comma-separated list and matched against the type captured from the XML. For
    ''' example, a configured "3,7" and an XML type "7" split into {"3","7"} and match. Elements are
    ''' not trimmed, so "3, 7" gives " 7", which would not match. An empty or missing configuration
    ''' returns False.
    ''' </summary>
    Private Function VerificaTipoSalidaImportacion() As Boolean
        Dim clsDBN As New DBNew_Class
        Dim Cad As String
        Dim dato As String
        Dim arrTipo As Object
        Dim i As Integer
        VerificaTipoSalidaImportacion = False
        'Trae el TipoSalidaImportacion según la configuración
        Cad = "  SELECT IDTipoSalidaImportacion"
        Cad &= " FROM ConfiguracionSurtido(NOLOCK)"
        Cad &= " WHERE IDBodega=" & NumeroSQL(txtIDBodega.Text)
        Cad &= "    AND IDCompania=" & NumeroSQL(txtIDCompania.Text)
        ' The combo holds exit types when the document type is 2, because LlenaComboTipoIngreso
        ' binds it from TipoSalida in that case, so its value is used as IDTipoSalida here.
        Cad &= "    AND IDTipoSalida = " & NumeroSQL(DDLTipoIngreso.SelectedValue.ToString)
        dato = clsDBN.ObtienePrimerDato(Cad)
        If Len(dato) > 0 Then
            arrTipo = Split(dato, ",")
            For i = LBound(arrTipo) To UBound(arrTipo)
                If arrTipo(i) = IDTipoSalidaImportacion Then
                    VerificaTipoSalidaImportacion = True
                End If
            Next
        End If
        clsDBN.Dispose()
        clsDBN = Nothing
    End Function
    ''' <summary>
    ''' Entry-side twin of VerificaTipoSalidaImportacion. It reads the comma-separated list from
    ''' ConfiguracionIngreso and matches it against IDTipoIngresoImportacion. That field holds a
    ''' value only after ScriptImportacion has processed an IDTipoIngreso mapping row.
    ''' </summary>
    Private Function VerificaTipoIngresoImportacion() As Boolean
        Dim clsDBN As New DBNew_Class
        Dim Cad As String
        Dim dato As String
        Dim arrTipo As Object
        Dim i As Integer
        VerificaTipoIngresoImportacion = False
        'Trae el TipoIngresoImportacion según la configuración
        Cad = "  SELECT IDTipoIngresoImportacion"
        Cad &= " FROM ConfiguracionIngreso(NOLOCK)"
        Cad &= " WHERE IDBodega=" & NumeroSQL(txtIDBodega.Text)
        Cad &= "    AND IDCompania=" & NumeroSQL(txtIDCompania.Text)
        Cad &= "    AND IDTipoIngreso = " & NumeroSQL(DDLTipoIngreso.SelectedValue.ToString)
        dato = clsDBN.ObtienePrimerDato(Cad)
        If Len(dato) > 0 Then
            arrTipo = Split(dato, ",")
            For i = LBound(arrTipo) To UBound(arrTipo)
                If arrTipo(i) = IDTipoIngresoImportacion Then
                    VerificaTipoIngresoImportacion = True
                End If
            Next
        End If
        clsDBN.Dispose()
        clsDBN = Nothing
    End Function

    ''' <summary>
    ''' Refills the type combo with the entry or exit types configured for this warehouse and
    ''' company. This happens only when the user is allowed on that warehouse and company.
    ''' </summary>
    Private Sub LlenaComboTipoIngreso()
        Dim dtsIngreso As DataSet
        Dim clsDBN As DBNew_Class
        Dim Cad As String
        If BodegaUsuarioCompania() Then
            dtsIngreso = New DataSet
            clsDBN = New DBNew_Class
            ' Both queries alias the ID column as Tipo, so the same DataValueField and
            ' DataTextField work for entry and exit types. SelectedValue is a string compared with
            ' the integers 1 and 2 through conversion.
            Select Case DDLTipoDocumento.SelectedValue
                Case 1 ' Ingreso por importación DOCUMENTO DE INGRESO

                    Cad = "  SELECT TI.IDTipoIngreso Tipo,TI.Nombre"
                    Cad &= " FROM TipoIngreso TI(NOLOCK)"
                    Cad &= "	INNER JOIN ConfiguracionIngreso CI(NOLOCK)ON TI.IDTipoIngreso=CI.IDTipoIngreso"
                    Cad &= " WHERE CI.IDBodega = " & NumeroSQL(txtIDBodega.Text)
                    Cad &= "	AND CI.IDCompania = " & NumeroSQL(txtIDCompania.Text)

                Case 2 ' Ingreso por importación DOCUMENTO DE SALIDA
                    ' Tipo de Salida para VENTAS
                    Cad = "  SELECT TS.IDTipoSalida Tipo,TS.Nombre"
                    Cad &= " FROM TipoSalida TS(NOLOCK)"
                    Cad &= "    INNER JOIN ConfiguracionSurtido CS(NOLOCK)On TS.IDTipoSalida=CS.IDTipoSalida"
                    Cad &= " WHERE CS.IDBodega = " & NumeroSQL(txtIDBodega.Text)
                    Cad &= "	AND CS.IDCompania = " & NumeroSQL(txtIDCompania.Text)

                Case Else
            End Select
            dtsIngreso = clsDBN.ObtienConsulta(Cad)
            ' When the query returns no rows the combo is not rebound and keeps whatever items it
            ' already had.
            If dtsIngreso.Tables(0).Rows.Count > 0 Then
                DDLTipoIngreso.DataSource = dtsIngreso.Tables(0)
                DDLTipoIngreso.DataValueField = "Tipo"
                DDLTipoIngreso.DataTextField = "Nombre"
                DDLTipoIngreso.DataBind()
            End If
            clsDBN.Dispose()
            dtsIngreso.Dispose()
            dtsIngreso = Nothing
            clsDBN = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the exit document as objects instead of SQL and returns the service result: "1" on
    ''' success, otherwise a message. All mapping rows for the interface ID are read by position
    ''' regardless of table. Row 0 gives the header tag and the attribute holding the document ID.
    ''' Row 1 gives the destination tag and attribute. Row 2 gives the tag of the line container and
    ''' the product attribute. Row 3 gives the quantity attribute.
    ''' </summary>
    Private Function ScriptImportacionWS(ByRef ArchivoXML As String, ByRef Tabla As String, ByRef EsDetalle As Boolean, ByRef IDInterfaz As Integer) As String
        Dim clsDBN As New DBNew_Class
        Dim Cad As String
        Dim dtsInterfaz As DataTable
        Dim DocXML As XmlDocument
        Dim ndsXML As XmlNodeList

        Dim Contador As Integer = 0
        Dim ContDetalle As Integer = 0
        Dim Consulta As String

        Dim NConcepto As XmlElement

        Dim Valor As String

        Dim Interfaz As New Interfaz
        'Declaramos variables para agregar documento
        Dim objDocumentoSalidaImportacion As New List(Of DocumentoSalidaImport_Class)
        Dim objDetalleSalidaImportacion As New List(Of DetalleSalidaImport_Class)

        ' Recupera tabla de configuración de interfaz
        Consulta = "  Select Entidad,Nodo,Valor,Posicion,SubNodo,IDBodega,IDCompania,tabla"
        Consulta &= " From ConfiguracionInterfazXML(NOLOCK)"
        Consulta &= " Where IDInterfaz=" & IDInterfaz.ToString
        Consulta &= "    And IDCompania=" & NumeroSQL(txtIDCompania.Text)
        Consulta &= "    And IDBodega=" & NumeroSQL(txtIDBodega.Text)
        Consulta &= " Order By Posicion"
        dtsInterfaz = clsDBN.ObtienConsulta(Consulta).Tables(0)

        If dtsInterfaz.Rows.Count > 0 Then
            DocXML = New XmlDocument()
            ' Clearing the resolver stops Load from fetching external DTDs or entities referenced
            ' by the uploaded file.
            DocXML.XmlResolver = Nothing
            DocXML.Load(ArchivoXML)

            'DIVISION
            Valor = dtsInterfaz.Rows(Contador)("Valor")
            ndsXML = DocXML.GetElementsByTagName(Valor)
            If ndsXML.Count > 0 Then
                For Each NConcepto In ndsXML
                    objDocumentoSalidaImportacion.Add(New DocumentoSalidaImport_Class)
                    objDocumentoSalidaImportacion(0).IDBodega = dtsInterfaz.Rows(Contador)("IDBodega")
                    objDocumentoSalidaImportacion(0).IDCompania = dtsInterfaz.Rows(Contador)("IDCompania")
                    objDocumentoSalidaImportacion(0).IDTipoSalida = DDLTipoIngreso.SelectedValue
                    objDocumentoSalidaImportacion(0).IDDocumentoSalida = VarXml(NConcepto, dtsInterfaz.Rows(Contador)("SubNodo"))
                    ' Document and start dates are today's date with the time part at midnight,
                    ' not values from the XML.
                    objDocumentoSalidaImportacion(0).FechaDocumento = Now.Date()
                    objDocumentoSalidaImportacion(0).FechaInicio = Now.Date()
                Next
            End If

            'SUCURSAL DESTINO
            Contador += 1
            Valor = dtsInterfaz.Rows(Contador)("Valor")
            ndsXML = DocXML.GetElementsByTagName(Valor)
            If ndsXML.Count > 0 Then
                ' When several elements carry the destination tag, each pass overwrites IDDestino,
                ' so the last one in document order is kept.
                For Each NConcepto In ndsXML
                    objDocumentoSalidaImportacion(0).IDDestino = VarXml(NConcepto, dtsInterfaz.Rows(Contador)("SubNodo"))
                Next
            End If

            'llenado de la tabla hijo DETALLESALIDAIMPORTACION
            Contador += 1
            Valor = dtsInterfaz.Rows(Contador)("Valor")
            ndsXML = DocXML.GetElementsByTagName(Valor)
            If ndsXML.Count > 0 Then
                ' Walks the children of the first container element only. Only children whose
                ' local name contains "Concepto" become lines, so a prefixed element whose local
                ' name is Concepto qualifies and other children are skipped.
                For Each NConcepto In ndsXML.Item(0) 'lista de conceptos
                    If NConcepto.LocalName Like "*Concepto*" Then
                        objDetalleSalidaImportacion.Add(New DetalleSalidaImport_Class)
                        'RECORREMOS POR COLUMNA DE BD
                        objDetalleSalidaImportacion(ContDetalle).IDBodega = objDocumentoSalidaImportacion(0).IDBodega
                        objDetalleSalidaImportacion(ContDetalle).IDDocumentoSalida = objDocumentoSalidaImportacion(0).IDDocumentoSalida
                        objDetalleSalidaImportacion(ContDetalle).IDCompania = objDocumentoSalidaImportacion(0).IDCompania
                        objDetalleSalidaImportacion(ContDetalle).IDProducto = VarXml(NConcepto, dtsInterfaz.Rows(Contador)("SubNodo")) 'Prod
                        ' Contador moves to the next mapping row to read the quantity attribute,
                        ' then goes back at the decrement below. That way every line reads the
                        ' same two rows. Lines are numbered 1, 2, 3 from ContDetalle + 1. An empty
                        ' or non-numeric quantity makes the Double conversion throw, and
                        ' cmdEjecuta_Click reports that as an error.
                        Contador += 1
                        objDetalleSalidaImportacion(ContDetalle).CantidadRequerida = CType(VarXml(NConcepto, dtsInterfaz.Rows(Contador)("SubNodo")), Double)
                        objDetalleSalidaImportacion(ContDetalle).IDDetalleSalida = ContDetalle + 1
                        objDetalleSalidaImportacion(ContDetalle).IDEstadoCalidad = "A"

                        ContDetalle += 1
                        Contador -= 1
                    End If

                Next
            End If
        End If
        ' agregando detalle
        objDocumentoSalidaImportacion(0).DetalleSalidaImportacion = objDetalleSalidaImportacion

        ' Anything other than "1" is passed back as the message. In VB a string equals Nothing
        ' when it is Nothing or empty, so both cases become "Archivo invalido".
        Cad = Interfaz.AgregaDocumentoSalidaImportacion(objDocumentoSalidaImportacion)
        If Cad <> "1" Then
            If Cad = Nothing Then
                Cad = "Archivo invalido"
            End If
            ScriptImportacionWS = Cad
        Else
            ScriptImportacionWS = "1"
        End If
    End Function
    ''' <summary>
    ''' Returns T-SQL text for one table. Mapping rows are filtered by interface ID and table name
    ''' and ordered by Posicion, and each row supplies a column name (Entidad) and a value source
    ''' (Nodo). In header mode one INSERT is built. In detail mode one INSERT is built per node
    ''' selected by the first row's XPath. With no mapping rows, Cad or Consulta is never assigned
    ''' and adds nothing when concatenated.
    ''' </summary>
    Private Function ScriptImportacion(ByRef ArchivoXML As String, ByRef Tabla As String, ByRef EsDetalle As Boolean, ByRef IDInterfaz As Integer) As String
        Dim clsDBN As New DBNew_Class
        Dim dtsInterfaz As DataTable
        Dim DocXML As XmlDocument
        Dim ndsXML As XmlNodeList
        Dim NConcepto As XmlNode
        Dim Contador As Integer = 0
        Dim Secuencia As Integer = 1
        Dim Contador2 As Integer = 0
        Dim Cad As String
        Dim CadValores As String
        Dim Consulta As String
        Dim objSecuencia As Secuencia_Class

        ' Recupera tabla de configuración de interfaz
        Consulta = "  Select Entidad,Nodo,Valor,Posicion"
        Consulta &= " From ConfiguracionInterfazXML(NOLOCK)"
        Consulta &= " Where IDInterfaz=" & IDInterfaz.ToString
        Consulta &= "    And Tabla='" & Tabla & "'"
        Consulta &= "    And IDCompania=" & NumeroSQL(txtIDCompania.Text)
        Consulta &= "    And IDBodega=" & NumeroSQL(txtIDBodega.Text)
        Consulta &= " Order By Posicion"
        dtsInterfaz = clsDBN.ObtienConsulta(Consulta).Tables(0)

        If dtsInterfaz.Rows.Count > 0 Then
            DocXML = New XmlDocument()
            DocXML.XmlResolver = Nothing
            DocXML.Load(ArchivoXML)
            ' Row count used with Secuencia to decide where commas go in the column and value
            ' lists.
            Contador2 = dtsInterfaz.Rows.Count

            If EsDetalle = False Then
                Cad = "Insert Into " & Tabla & " (IDBodega,IDCompania,"
                ' CadValores starts with the closing columns and the opening of the VALUES list,
                ' and is appended after the mapped columns. With mapped columns A and B, warehouse
                ' 2 and company 3, the result is: Insert Into T
                ' (IDBodega,IDCompania,A,B,IDEstadoInterfaz,DateTime)Values(2,3,'x','y',1,GetDate());
                CadValores &= ",IDEstadoInterfaz,DateTime)Values(" & NumeroSQL(txtIDBodega.Text) & "," & NumeroSQL(txtIDCompania.Text) & ","
                ' Rows are read through Contador, which advances once per pass and so always
                ' points at the current row.
                For Each r As DataRow In dtsInterfaz.Rows
                    Cad += dtsInterfaz.Rows(Contador)("Entidad")

                    ' ndsXML is refreshed only on SI rows. Later type or document-ID rows read the
                    ' list from the latest SI row, so those rows need Nodo SI themselves or must
                    ' follow one in Posicion order.
                    If dtsInterfaz.Rows(Contador)("Nodo") = "SI" Then
                        ndsXML = DocXML.GetElementsByTagName(dtsInterfaz.Rows(Contador)("Valor"))
                    End If

                    ' Si contiene una entidad primaria se recupera el ID siempre y cuando sea un campo que no venga con la entidad
                    If dtsInterfaz.Rows(Contador)("Entidad") = "IDTipoIngreso" Or dtsInterfaz.Rows(Contador)("Entidad") = "IDTipoSalida" Then
                        ' The column gets the combo's value, while the XML's own type is kept in a
                        ' page field so VerificaTipoDocumento can compare the two.
                        CadValores &= "'" & TextoSQL(DDLTipoIngreso.SelectedValue) & "'"

                        ' Si el documento tiene un tipoingreso/salida para importación
                        If dtsInterfaz.Rows(Contador)("Entidad") = "IDTipoIngreso" Then
                            ' Posicion doubles as a zero-based child index, so Posicion 2 reads
                            ' the third child of the first matching element.
                            IDTipoIngresoImportacion = ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText
                        End If
                        If dtsInterfaz.Rows(Contador)("Entidad") = "IDTipoSalida" Then
                            IDTipoSalidaImportacion = ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText
                        End If


                    ElseIf dtsInterfaz.Rows(Contador)("Nodo") = "SI" Then
                        ' Text is cut to its first 199 characters before quoting.
                        CadValores &= "'" & TextoSQL(Mid(ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText, 1, 199)) & "'"
                    ElseIf dtsInterfaz.Rows(Contador)("Nodo") = "NO" Then
                        CadValores += "'" & dtsInterfaz.Rows(Contador)("Valor") & "'"
                    ElseIf dtsInterfaz.Rows(Contador)("Nodo") = "FOLIO" Then
                        ' FOLIO draws a new document number from the entry-document sequence for
                        ' this warehouse and company. It is stored in IDDocumentoIngreso so the
                        ' detail INSERTs and the final message use it. CLng throws on non-numeric
                        ' warehouse or company text.
                        objSecuencia = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso)
                        objSecuencia.IDBodega = CLng(txtIDBodega.Text)
                        objSecuencia.IDCompania = CLng(txtIDCompania.Text)
                        IDDocumentoIngreso = objSecuencia.GeneraSecuencia()
                        objSecuencia = Nothing

                        CadValores &= "'" & IDDocumentoIngreso & "'"

                    End If

                    ' Determinar si es la iddocumento de entrada
                    If dtsInterfaz.Rows(Contador)("Entidad") = "IDDocumentoIngreso" And dtsInterfaz.Rows(Contador)("Nodo") <> "FOLIO" Then

                        IDDocumentoIngreso = ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText

                    End If


                    ' Determinar si es la iddocumento de salida
                    If dtsInterfaz.Rows(Contador)("Entidad") = "IDDocumentoSalida" And dtsInterfaz.Rows(Contador)("Nodo") <> "FOLIO" Then
                        IDDocumentoSalida = ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText

                    End If

                    ' Secuencia is the 1-based index of the current row. With three rows, commas
                    ' are added after rows 1 and 2 and not after row 3.
                    If Contador2 <> Secuencia Then
                        Cad &= ","
                        CadValores &= ","
                    End If

                    Secuencia += 1
                    Contador += 1
                Next
                ' Every header row is written with status 1 and the database server's current
                ' time.
                CadValores &= ",1,GetDate()); "
                Cad &= CadValores
            Else
                Consulta = ""
                ' In detail mode the first row's Valor is an XPath expression passed to
                ' SelectNodes, while header mode looks up a tag name with GetElementsByTagName.
                ndsXML = DocXML.SelectNodes(dtsInterfaz.Rows(Contador)("Valor"))
                For Each NConcepto In ndsXML
                    Cad = ""
                    CadValores = ""
                    Cad &= "Insert Into " & Tabla & " (IDBodega,IDCompania,"
                    CadValores &= ",IDEstadoInterfaz,DateTime)Values(" & NumeroSQL(txtIDBodega.Text) & "," & NumeroSQL(txtIDCompania.Text) & ","

                    ' The parent document ID column is put ahead of the mapped columns using the
                    ' page field set by the header call. For this reason ImportaXMLInterfaz builds
                    ' the header before the detail.
                    If Tabla = "DetalleIngresoImportacion" Then
                        Cad &= "IDDocumentoIngreso,"
                        CadValores &= "'" & TextoSQL(IDDocumentoIngreso) & "',"
                    End If

                    If Tabla = "DetalleSalidaImportacion" Then
                        Cad &= "IDDocumentoSalida,"
                        CadValores &= "'" & TextoSQL(IDDocumentoSalida) & "',"
                    End If

                    For Each r As DataRow In dtsInterfaz.Rows
                        Cad += dtsInterfaz.Rows(Contador)("Entidad")

                        If dtsInterfaz.Rows(Contador)("Nodo") = "SI" Then
                            ' Here SI reads the child at index Posicion of the current node, so
                            ' each detail line takes its values from its own node.
                            CadValores &= "'" & TextoSQL(Mid(NConcepto.ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText, 1, 199)) & "'"
                        ElseIf dtsInterfaz.Rows(Contador)("Nodo") = "NO" Then
                            CadValores += "'" & dtsInterfaz.Rows(Contador)("Valor") & "'"
                        ElseIf dtsInterfaz.Rows(Contador)("Nodo") = "CONSEC" Then
                            CadValores &= Secuencia.ToString
                        End If

                        If Contador2 <> Secuencia Then
                            Cad &= ","
                            CadValores &= ","
                        End If

                        Secuencia += 1
                        Contador += 1
                    Next
                    ' Both counters are reset so the next node starts again at the first mapping
                    ' row with correct comma placement.
                    Contador = 0
                    Secuencia = 1
                    CadValores &= ",1,GetDate()); "

                    ' Consulta, used earlier for the mapping query, now collects one INSERT per
                    ' node. When no nodes match it stays empty.
                    Consulta &= Cad & CadValores
                Next
            End If

        End If

        'desechamos variables
        clsDBN.Dispose()
        clsDBN = Nothing
        If EsDetalle = False Then
            ScriptImportacion = Cad
        Else
            ScriptImportacion = Consulta
        End If
    End Function
    ''' <summary>
    ''' GetAttribute yields an empty string for a missing attribute. Because a string equals Nothing
    ''' when empty, the result is "" in that case.
    ''' </summary>
    Private Function VarXml(ByRef xAtt As XmlElement, ByVal strVar As String) As String
        VarXml = xAtt.GetAttribute(strVar)
        If VarXml = Nothing Then
            VarXml = ""
        End If
    End Function
    ''' <summary>
    ''' Same statement building as ScriptImportacion, with three differences in header mode: SI rows
    ''' locate their element with an XPath through SelectNodes; there is no FOLIO branch, so any
    ''' non-SI row writes its literal Valor; and document IDs always come from the XML.
    ''' </summary>
    Private Function ScriptImportacionOrdenFabricacion(ByRef ArchivoXML As String, ByRef Tabla As String, ByRef EsDetalle As Boolean, ByRef IDInterfaz As Integer) As String
        Dim clsDBN As New DBNew_Class
        Dim Cad As String
        Dim CadValores As String
        Dim dtsInterfaz As DataTable
        Dim DocXML As XmlDocument
        Dim ndsXML As XmlNodeList
        Dim NConcepto As XmlNode
        Dim Contador As Integer = 0
        Dim Secuencia As Integer = 1
        Dim Contador2 As Integer = 0
        Dim Consulta As String

        ' Recupera tabla de configuración de interfaz
        Consulta = "  Select Entidad,Nodo,Valor,Posicion"
        Consulta &= " From ConfiguracionInterfazXML(NOLOCK)"
        Consulta &= " Where IDInterfaz=" & IDInterfaz.ToString
        Consulta &= "    And Tabla='" & Tabla & "'"
        Consulta &= "    And IDCompania=" & NumeroSQL(txtIDCompania.Text)
        Consulta &= "    And IDBodega=" & NumeroSQL(txtIDBodega.Text)
        Consulta &= " Order By Posicion"
        dtsInterfaz = clsDBN.ObtienConsulta(Consulta).Tables(0)


        If dtsInterfaz.Rows.Count > 0 Then
            DocXML = New XmlDocument()
            DocXML.XmlResolver = Nothing
            DocXML.Load(ArchivoXML)
            Contador2 = dtsInterfaz.Rows.Count

            If EsDetalle = False Then
                Cad = "Insert Into " & Tabla & " (IDBodega,IDCompania,"
                CadValores &= ",IDEstadoInterfaz,DateTime)Values(" & NumeroSQL(txtIDBodega.Text) & "," & NumeroSQL(txtIDCompania.Text) & ","
                For Each r As DataRow In dtsInterfaz.Rows
                    Cad += dtsInterfaz.Rows(Contador)("Entidad")

                    If dtsInterfaz.Rows(Contador)("Nodo") = "SI" Then
                        ndsXML = DocXML.SelectNodes(dtsInterfaz.Rows(Contador)("Valor"))
                    End If

                    If dtsInterfaz.Rows(Contador)("Entidad") = "IDTipoIngreso" Or dtsInterfaz.Rows(Contador)("Entidad") = "IDTipoSalida" Then
                        CadValores &= "'" & TextoSQL(DDLTipoIngreso.SelectedValue) & "'"

                        If dtsInterfaz.Rows(Contador)("Entidad") = "IDTipoIngreso" Then
                            IDTipoIngresoImportacion = ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText
                        End If
                        If dtsInterfaz.Rows(Contador)("Entidad") = "IDTipoSalida" Then
                            IDTipoSalidaImportacion = ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText
                        End If

                    ElseIf dtsInterfaz.Rows(Contador)("Nodo") = "SI" Then
                        CadValores &= "'" & TextoSQL(Mid(ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText, 1, 199)) & "'"
                    Else
                        CadValores += "'" & dtsInterfaz.Rows(Contador)("Valor") & "'"
                    End If

                    ' Determinar si es la iddocumento de entrada
                    If dtsInterfaz.Rows(Contador)("Entidad") = "IDDocumentoIngreso" Then
                        IDDocumentoIngreso = ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText


                    End If


                    ' Determinar si es la iddocumento de salida
                    If dtsInterfaz.Rows(Contador)("Entidad") = "IDDocumentoSalida" Then
                        IDDocumentoSalida = ndsXML.Item(0).ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText


                    End If

                    If Contador2 <> Secuencia Then
                        Cad &= ","
                        CadValores &= ","
                    End If

                    Secuencia += 1
                    Contador += 1
                Next
                CadValores &= ",1,GetDate()); "
                Cad &= CadValores
            Else
                Consulta = ""
                ndsXML = DocXML.SelectNodes(dtsInterfaz.Rows(Contador)("Valor"))
                For Each NConcepto In ndsXML
                    Cad = ""
                    CadValores = ""
                    Cad &= "Insert Into " & Tabla & " (IDBodega,IDCompania,"
                    CadValores &= ",IDEstadoInterfaz,DateTime)Values(" & NumeroSQL(txtIDBodega.Text) & "," & NumeroSQL(txtIDCompania.Text) & ","

                    If Tabla = "DetalleIngresoImportacion" Then
                        Cad &= "IDDocumentoIngreso,"
                        CadValores &= "'" & TextoSQL(IDDocumentoIngreso) & "',"
                    End If

                    If Tabla = "DetalleSalidaImportacion" Then
                        Cad &= "IDDocumentoSalida,"
                        CadValores &= "'" & TextoSQL(IDDocumentoSalida) & "',"
                    End If


                    For Each r As DataRow In dtsInterfaz.Rows
                        Cad += dtsInterfaz.Rows(Contador)("Entidad")

                        If dtsInterfaz.Rows(Contador)("Nodo") = "SI" Then
                            CadValores &= "'" & TextoSQL(Mid(NConcepto.ChildNodes.Item(dtsInterfaz.Rows(Contador)("Posicion")).InnerText, 1, 199)) & "'"
                        ElseIf dtsInterfaz.Rows(Contador)("Nodo") = "NO" Then
                            CadValores += "'" & dtsInterfaz.Rows(Contador)("Valor") & "'"
                        ElseIf dtsInterfaz.Rows(Contador)("Nodo") = "CONSEC" Then
                            CadValores &= Secuencia.ToString
                        End If

                        If Contador2 <> Secuencia Then
                            Cad &= ","
                            CadValores &= ","
                        End If

                        Secuencia += 1
                        Contador += 1
                    Next
                    Contador = 0
                    Secuencia = 1
                    CadValores &= ",1,GetDate()); "

                    Consulta &= Cad & CadValores
                Next
            End If

        End If

        'desechamos variables
        clsDBN.Dispose()
        clsDBN = Nothing
        If EsDetalle = False Then
            ScriptImportacionOrdenFabricacion = Cad
        Else
            ScriptImportacionOrdenFabricacion = Consulta
        End If
    End Function
    ''' <summary>
    ''' Wraps the generated statements in BEGIN TRANSACTION with TRY/CATCH and runs them in one call
    ''' on the strConnInterfaz connection. ObtienePrimerDato returns the first value produced: the
    ''' success SELECT, or ERROR_MESSAGE() after a rollback. The interface IDs passed below pick
    ''' mapping sets stored in ConfiguracionInterfazXML and must match the layout of the uploaded
    ''' file.
    ''' </summary>
    Private Function ImportaXMLInterfaz(ByRef ArchivoXML As String, ByVal ConWebService As Boolean) As String
        Dim clsDBN As New DBNew_Class
        Dim Cad As String
        Cad = "BEGIN TRANSACTION BEGIN TRY "

        clsDBN.TipoDB = "strConnInterfaz"
        Select Case DDLTipoDocumento.SelectedValue
            Case 1 ' Documento de ingreso por importacion

                ' Entry type 53 uses mapping sets 5 and 6. Every other entry type uses sets 1 and
                ' 2.
                If DDLTipoIngreso.SelectedValue = 53 Then
                    ' ID debe corresponder con el XML
                    Cad &= ScriptImportacion(ArchivoXML, "DocumentoIngresoImportacion", False, 5)
                    Cad &= ScriptImportacion(ArchivoXML, "DetalleIngresoImportacion", True, 6)
                Else
                    ' ID debe corresponder con el XML
                    Cad &= ScriptImportacion(ArchivoXML, "DocumentoIngresoImportacion", False, 1)
                    Cad &= ScriptImportacion(ArchivoXML, "DetalleIngresoImportacion", True, 2)
                End If
                Cad &= " SELECT 'DOCUMENTO " & TextoSQL(IDDocumentoIngreso) & " IMPORTADO CON EXITO.'; "

            Case 2 ' Documento de salida por importacion
                If ConWebService = True Then
                    ' The web-service route replaces Cad instead of appending to it and leaves the
                    ' function early. It therefore runs neither the transaction batch nor
                    ' VerificaTipoDocumento.
                    Cad = ScriptImportacionWS(ArchivoXML, "DocumentoSalidaImportacion", False, 7)
                    If Cad = "1" Then
                        ImportaXMLInterfaz = "Archivo subido exitosamente"
                    Else
                        ImportaXMLInterfaz = Cad
                    End If
                    Exit Function
                End If
                ' ID debe corresponder con el XML
                Cad &= ScriptImportacion(ArchivoXML, "DocumentoSalidaImportacion", False, 3)
                Cad &= ScriptImportacion(ArchivoXML, "DetalleSalidaImportacion", True, 4)
                ' Both ID fields are concatenated. For exit documents IDDocumentoIngreso
                ' contributes only when a FOLIO row filled it, and is otherwise empty.
                Cad &= " SELECT 'DOCUMENTO " & TextoSQL(IDDocumentoIngreso & IDDocumentoSalida) & " IMPORTADO CON EXITO.'; "

        End Select

        Cad &= "		COMMIT"
        Cad &= "	END TRY"
        Cad &= "	BEGIN CATCH"
        Cad &= "        SELECT ERROR_MESSAGE() As Mensaje;"
        Cad &= "    ROLLBACK TRANSACTION"
        Cad &= "    END CATCH"
        ' Si el documento a importar corresponde para ingresar
        If VerificaTipoDocumento() Then
            ImportaXMLInterfaz = clsDBN.ObtienePrimerDato(Cad)
        Else
            ImportaXMLInterfaz = "El tipo de documento no corresponde al del archivo."
        End If
        'desechamos variables
        clsDBN.Dispose()
        clsDBN = Nothing
    End Function

    ''' <summary>
    ''' On the first request the company comes from the session. The button's client onclick calls
    ''' _datosCompletos and returns its result, which decides whether the click goes ahead.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")

            cmdEjecuta.Attributes.Add("onclick", "return _datosCompletos();" & ClientScript.GetPostBackEventReference(cmdEjecuta, ""))
        End If
    End Sub
    ''' <summary>
    ''' Path.GetFileName keeps only the file name, so a client path ending in doc.xml is saved as
    ''' doc.xml under the strRutaTemp folder. A later upload with the same name replaces the earlier
    ''' file.
    ''' </summary>
    Protected Sub cmdEjecuta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEjecuta.Click
        'verifica si existe archivo a guardar
        If File1.PostedFile IsNot Nothing AndAlso File1.PostedFile.ContentLength > 0 Then

            'obtenemos el nombre del archivo que sera guardado
            Dim file As String = Path.GetFileName(File1.PostedFile.FileName)

            'Obtenemos el path donde sera guardado en el server
            Dim savePath As String = System.Configuration.ConfigurationSettings.AppSettings("strRutaTemp") & file

            ' Saving, conversions and the import all run inside this Try, so any exception they
            ' raise is shown to the user as "Error: " followed by its message.
            Try
                'guardamos el archivo
                File1.PostedFile.SaveAs(savePath)

                'Ejecuta el script leyendo el XML
                Dim ConWebService As Boolean
                ' Only exit documents for warehouse 1 and company 4 use the web-service route. The
                ' text boxes are converted to numbers for these comparisons, and non-numeric text
                ' throws into the Catch below.
                If DDLTipoDocumento.SelectedValue = 2 Then
                    If txtIDBodega.Text = 1 And txtIDCompania.Text = 4 Then
                        ConWebService = True
                    Else
                        ConWebService = False
                    End If
                Else
                    ConWebService = False
                End If
                Dim resultado As String
                resultado = ImportaXMLInterfaz(savePath, ConWebService)
                resultado = resultado.ToString().Replace("'", "")
                Common_Class.DisplayMsg(Me, "Interfaz", resultado, False)
            Catch ex As Exception
                Common_Class.DisplayMsg(Me, "Error Interfaz", "Error: " & ex.Message, False)
            End Try
        Else
            Common_Class.DisplayMsg(Me, "Error Interfaz", "Seleccione un archivo XML para subir.", False)
        End If
    End Sub

    ''' <summary>
    ''' The type list depends on the warehouse, so it is refilled whenever the warehouse changes.
    ''' </summary>
    Protected Sub txtIDBodega_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIDBodega.TextChanged
        LlenaComboTipoIngreso()
    End Sub


    ''' <summary>
    ''' The list switches between entry and exit types, so it is refilled when the document type
    ''' changes.
    ''' </summary>
    Protected Sub DDLTipoDocumento_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDLTipoDocumento.SelectedIndexChanged
        LlenaComboTipoIngreso()
    End Sub
End Class
