' Lets a user reprint packing-box labels for shipments of the warehouse and company shown on the
' page. The first load fills the warehouse from the user's assignment, the company from the
' session, and the printer list for that warehouse. The filter button lists matching boxes in
' DGDatos. The reprint button turns each checked box into one or more ZPL labels with
' generarEtiquetaEmpaque, collecting them in the zpletiqueta field, then sends the whole text to
' the chosen printer in a single call. The _Err and _ErrorStr fields carry query failures from
' EmpaquesxEmbarque to its callers.
Imports System.Data.SqlClient
Imports System.Math


Public Class emp_ReimprimirEtiquetaEmpaqueXContenedor
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Sort column for EmpaquesxEmbarque. While it or TipoOrdena is Nothing or empty (an empty
    ''' String compares equal to Nothing in VB), the query is grouped instead of ordered.
    ''' </summary>
    Dim CampoOrdena As String
    Dim TipoOrdena As String
    ''' <summary>
    ''' Command object handed to SeleccionaDB only when _EsTransaccion is True, so the grid query
    ''' can run inside an existing transaction.
    ''' </summary>
    Dim Comando As Object
    Dim _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Set only from Db.Err at the end of EmpaquesxEmbarque. refreshGrid reads it to show an error,
    ''' and the reprint loop reads it to stop early.
    ''' </summary>
    Dim _Err As Boolean
    Dim _ErrorStr As String
    ''' <summary>
    ''' Holds the ZPL of every label built during one request. A page instance lives for one
    ''' request, so it starts empty on each postback and is sent once by
    ''' cmdReimprimeEtiquetas_Click.
    ''' </summary>
    Dim zpletiqueta As String = ""

#Region "Control de Accesos de Usuarios"

    ''' <summary>
    ''' Runs on every request, including postbacks. The one-argument Response.Redirect ends the
    ''' response, so the rest of Page_Load does not run for a session without a role.
    ''' </summary>
    Private Sub ValidaPermisosReimprimirEtiqueta()
        'Valida que el usuario tengo el Rol permitido para el modulo
        If Session("Rol") = Nothing Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
    End Sub

#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisosReimprimirEtiqueta()
        ' The warehouse must be loaded before CargaComboImpresora, because that method filters
        ' printers by txtIDBodega.
        If Not Page.IsPostBack Then
            Call _usuarioBodega()
            lblUsuario.Text = User.Identity.Name
            InicializaFormaReimprimirEtiqueta()
            CargaComboImpresora()
        End If
    End Sub

    ''' <summary>
    ''' The company id and name come from the session, not from a query. They feed the company
    ''' filter of both grid queries through Val(txtIDCompania.Text).
    ''' </summary>
    Private Sub InicializaFormaReimprimirEtiqueta()

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                          Handles cmdAplicaFiltro.ServerClick

        refreshGrid()

    End Sub

    ''' <summary>
    ''' Returns the first IDDocumentoSalida found for the label typed in txtEtiquetaEmpaque within
    ''' the current warehouse and company. Single quotes are doubled before they go into the SQL
    ''' text. Val turns a blank or non-numeric id into 0, which matches no warehouse or company that
    ''' uses positive ids.
    ''' </summary>
    Private Function ReimprimirEtiquetaEmpaque() As String
        Dim DBNewCls As New DBNew_Class
        Dim SQLcount As String

        ' UNION (not UNION ALL) merges current and historical surtido rows and drops exact
        ' duplicates. TOP 1 has no ORDER BY, so with several documents any one of them may be
        ' returned.
        SQLcount = " select top 1 IDDocumentoSalida from (select * from RegistroSurtido union select * from HistRegistroSurtido) r "
        SQLcount = SQLcount & "  where r.IDBodega=" & Val(Trim(txtIDBodega.Text)) & " and r.IDCompania=" & Val(Trim(txtIDCompania.Text)) & " and r.etiquetamaestra='" & Replace(Trim(txtEtiquetaEmpaque.Text), "'", "''") & "' "

        Return DBNewCls.ObtienePrimerDato(SQLcount)
    End Function

    ''' <summary>
    ''' Looks up the warehouses assigned to the logged-in user and copies the id and name of the
    ''' first row into the page. When the lookup reports an error or finds nothing, both text boxes
    ''' stay empty, and later queries then filter on warehouse 0.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim UsuarioBodegaSelReg As DataSet
        Dim IDUsuario As String

        IDUsuario = User.Identity.Name
        Dim UsuarioBodegaCia As New UsuarioBodegaCompania_Class

        UsuarioBodegaCia.IDUsuario = IDUsuario
        UsuarioBodegaSelReg = UsuarioBodegaCia.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        ' Si encontro la Bodega del Usuario, tomala. esta deberia ser la unica  
        If Not UsuarioBodegaCia.Err Then
            If UsuarioBodegaSelReg.Tables(0).Rows.Count > 0 Then
                txtIDBodega.Text = UsuarioBodegaSelReg.Tables(0).Rows(0)("IDBodega")
                txtNombreBodega.Text = UsuarioBodegaSelReg.Tables(0).Rows(0)("Nombre")
            End If
        End If 'Err

        ' The DataSet is disposed whether the lookup succeeded or not, because only the text
        ' values are kept.
        If Not UsuarioBodegaSelReg Is Nothing Then
            UsuarioBodegaSelReg.Dispose()
            UsuarioBodegaSelReg = Nothing
        End If

    End Function

    ''' <summary>
    ''' Reprints every checked row. Each selected label is appended to zpletiqueta, and the result
    ''' is then printed in one batch. The message shown depends on whether any row was checked and
    ''' whether every label was built.
    ''' </summary>
    Private Sub cmdReimprimeEtiquetas_Click(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles cmdReimprimeEtiquetas.Click

        ' Only rows currently in the grid are visited, so checks survive only on rows bound before
        ' this postback.
        Dim maxDGRows As Long = DGDatos.Items.Count
        Dim RowID As Long
        Dim EtiquetaEmpaque As String
        Dim seleccionarOK As Boolean = False
        Dim reimprimirOK As Boolean = True
        Dim EtqEmpObj As New GeneraEtiqueta_Class

        EtqEmpObj.IDImpresora = ddlIDImpresora.SelectedValue

        Try
            For RowID = 0 To maxDGRows - 1
                ' The checkbox is expected as control index 1 of the grid's last column. Cell 1 of
                ' the same row supplies the label key passed to generarEtiquetaEmpaque.
                If CType(DGDatos.Items(RowID).Cells(DGDatos.Columns.Count - 1).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then
                    seleccionarOK = True
                    EtiquetaEmpaque = DGDatos.Items(RowID).Cells(1).Text
                    ' A label that cannot be built only clears reimprimirOK. The loop goes on, so
                    ' the other selected labels are still added to the batch.
                    If Not generarEtiquetaEmpaque(EtiquetaEmpaque) Then reimprimirOK = False
                    If _Err Then
                        reimprimirOK = False
                        Exit For
                    End If
                End If
            Next

            ' This runs before the selection check, so it is also called when nothing was checked,
            ' with zpletiqueta still empty. Labels built before a failure are still sent.
            EtqEmpObj.generaEtiquetaEmpaqueTemp(zpletiqueta, 1)

            If seleccionarOK Then
                If reimprimirOK Then
                    ' The grid is rebound only after full success, which lets the user see the
                    ' updated rows. After a partial failure the old rows stay on screen.
                    refreshGrid()
                    Common_Class.DisplayMsg(Me, "Reimpresión de Etiqueta Empaque", "Exito en el proceso de Reimpresion de Etiqueta Empaque", False)
                Else
                    Common_Class.DisplayMsg(Me, "Reimpresión de Etiqueta Empaque", "No se pudo generar la etiqueta de algún empaque", False)
                End If


            Else
                Common_Class.DisplayMsg(Me, "Reimpresión de Etiqueta Empaque", "Debe seleccionar al menos un empaque", False)
            End If
        Catch ex As Exception
            ' Any exception from the loop or from the print call is shown to the user as a
            ' message, not rethrown.
            Common_Class.DisplayMsg(Me, "Reimpresión de Etiqueta Empaque", ex.Message, False)
        Finally
            EtqEmpObj = Nothing

        End Try


    End Sub

    ''' <summary>
    ''' Builds the ZPL for one box and appends it to zpletiqueta. It returns True only when the
    ''' detail query found rows and no exception occurred. A label with no rows returns False with
    ''' no message, and an exception shows its message and returns False.
    ''' </summary>
    Private Function generarEtiquetaEmpaque(ByVal EtiquetaEmpaque As String) As Boolean

        Dim EtqEmpObj As New GeneraEtiqueta_Class
        EtqEmpObj.IDImpresora = ddlIDImpresora.SelectedValue
        Dim impreso As Boolean = False

        Dim DBNewCompania As New DBNew_Class
        Dim IDTipoSalida As Integer
        Dim IDTipoContenedor As Integer
        Dim RegistroSurtidoDocto As String = ""
        Dim DESG_FICHAS As Boolean = False

        Try
            ' Obtiene los datos de la Compania y Totales
            '------------------------------------------------
            'Mandar información a impresora

            Dim tot As Int32 = 0

            Dim count As Integer

            Dim slqcheca As String

            ' The state is read for the shipment of the box being printed.
            slqcheca = "select top 1 de.IDEstadoEmbarque from detalleembarque de where de.idembarque in (select r.IDEmbarque from (select * from RegistroSurtido union select * from histRegistroSurtido) r where r.EtiquetaMaestra = '" & Replace(EtiquetaEmpaque, "'", "''") & "')"
            ' A shipment state of 7 sets DESG_FICHAS. That flag is read only in the branch for
            ' boxes without an alternative document.
            If Val(DBNewCompania.ObtienePrimerDato(slqcheca)) = 7 Then
                DESG_FICHAS = True
            End If

            Dim dse As DataSet = Nothing

            ' hnueva funcion para obtener los datos de enca
            Dim dba As New DBNew_Class

            ' One row per product in the box, grouped by product id, with CantidadSurtida summed
            ' over all surtido rows of that product. Warehouse, company and destination columns
            ' are repeated on every row, and the code reads them from row 0 only.
            Dim sqlEnCa As String = ""
            sqlEnCa &= "Select ee.etiquetaempaque,ds.iddocumentosalida,ds.Observacion,ee.peso,ee.cantidadempaque 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico',"
            sqlEnCa &= vbCrLf & "ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2', "
            sqlEnCa &= vbCrLf & "c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',c.nmonico 'CompaniaNmonico', "
            sqlEnCa &= vbCrLf & "c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo',"
            sqlEnCa &= vbCrLf & "c.pais 'Companiagapais',c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax',"

            sqlEnCa &= vbCrLf & "b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',b.nmonico 'BodegaNmonico', "
            sqlEnCa &= vbCrLf & "b.callenumero 'BodegaCalleNumero',b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',b.estadofederativo 'BodegaEstadoFederativo',"
            sqlEnCa &= vbCrLf & "b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax',"

            sqlEnCa &= vbCrLf & "dn.nombre 'DestinoNombre',d.callenumero 'DestinoCallenumero',d.coloniapoblacion 'DestinoColoniaPoblacion',d.delegacionmunicipio 'DestinoDelegacionMunicipio',"
            sqlEnCa &= vbCrLf & "d.estadofederativo 'DestinoEstadoFederativo',d.pais 'Destinopais',"
            sqlEnCa &= vbCrLf & "d.codigopostal 'DestinoCodigoPostal',d.lada 'DestinoLada',d.telefono1 'DestinoTelefono1',d.fax 'DestinoFax',"

            sqlEnCa &= vbCrLf & "P.EAN13, P.Especie 'Autor',P.Variedad 'Titulo',sum(rs.CantidadSurtida) CantidadSurtida,"
            ' MultipleDocto counts the distinct documents packed under this label. A value of 1
            ' lets the label print the document id and Nota3; any other value prints "ver
            ' interior".
            sqlEnCa &= vbCrLf & "(select count(distinct r2.iddocumentosalida) from (select * from RegistroSurtido union select * from histRegistroSurtido) r2 where r2.EtiquetaMaestra = ee.etiquetaempaque) 'MultipleDocto',"
            sqlEnCa &= vbCrLf & "(select count(distinct d2.CalleNumero) from destinatarioempaque d2 where d2.iddocumentosalida in (select r2.iddocumentosalida from (select * from RegistroSurtido union select * from histRegistroSurtido) r2 where r2.EtiquetaMaestra = ee.etiquetaempaque)) 'MultipleDest',rs.IDTipocontenedor,ds.DocumentoAlternativo,ds.IDTipoSalida"
            sqlEnCa &= vbCrLf & " from etiquetaempaque ee"
            sqlEnCa &= vbCrLf & " inner join (select * from RegistroSurtido union select * from histRegistroSurtido) rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra"

            ' The header document is the smallest IDDocumentoSalida among the box's surtido rows.
            ' Its warehouse, company, destination and notes are what the label shows, even when
            ' the box holds several documents.
            sqlEnCa &= vbCrLf & " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and ds.iddocumentosalida = (select min(r2.iddocumentosalida) from (select * from RegistroSurtido union select * from histRegistroSurtido) r2 where r2.EtiquetaMaestra = ee.EtiquetaEmpaque)"
            sqlEnCa &= vbCrLf & " inner join bodega b on b.idbodega = ds.idbodega "
            sqlEnCa &= vbCrLf & " inner join compania c on c.idcompania = ds.idcompania"
            sqlEnCa &= vbCrLf & " inner join destino dn on ds.iddestino = dn.iddestino"
            ' Left join: one destinatarioempaque address of the header document; with none the
            ' address columns are null. MultipleDest counts 0 when the box's documents have none.
            sqlEnCa &= vbCrLf & " left join destinatarioempaque d on ds.iddocumentosalida = d.iddocumentosalida and d.CalleNumero = (select min(d0.CalleNumero) from destinatarioempaque d0 where d0.iddocumentosalida = ds.iddocumentosalida)"
            ' These are inner joins, so a product, zone or destination row missing for the box
            ' removes its lines from the result. If no lines are left, the label is not built.
            sqlEnCa &= vbCrLf & " inner join zona z on dn.idzona = z.idzona"
            sqlEnCa &= vbCrLf & " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto"
            sqlEnCa &= vbCrLf & " where ee.etiquetaempaque = '" & Replace(EtiquetaEmpaque, "'", "''") & "'"
            sqlEnCa &= vbCrLf & " group by p.idproducto,"
            sqlEnCa &= vbCrLf & " ee.etiquetaempaque,ds.iddocumentosalida,ds.Observacion,ee.peso,ee.cantidadempaque,z.nombre,z.nmonico,"
            sqlEnCa &= vbCrLf & " ds.Nota3,c.Nota1,c.Nota2, "
            sqlEnCa &= vbCrLf & " c.razonsocial,c.nombre,c.nmonico, "
            sqlEnCa &= vbCrLf & " c.callenumero,c.coloniapoblacion,c.delegacionmunicipio,c.estadofederativo,"
            sqlEnCa &= vbCrLf & " c.pais,c.codigopostal,c.lada,c.telefono1,c.fax,"
            sqlEnCa &= vbCrLf & " b.razonsocial,b.nombre,b.nmonico, "
            sqlEnCa &= vbCrLf & " b.callenumero,b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,b.estadofederativo,"
            sqlEnCa &= vbCrLf & " b.pais,b.codigopostal,b.lada,b.telefono1,b.fax,"
            sqlEnCa &= vbCrLf & " dn.nombre,d.callenumero,d.coloniapoblacion,d.delegacionmunicipio,"
            sqlEnCa &= vbCrLf & " d.estadofederativo,d.pais,"
            sqlEnCa &= vbCrLf & " d.codigopostal,d.lada,d.telefono1,d.fax,"
            sqlEnCa &= vbCrLf & " P.EAN13, P.Especie, P.Variedad,rs.IDTipocontenedor,ds.DocumentoAlternativo,DS.IDTipoSalida"
            sqlEnCa &= vbCrLf & " order by P.Especie"

            dse = dba.ObtienConsulta(sqlEnCa)

            ' Pagination: with n rows, boxes of up to 17 rows fit one label. Above 17, repasal =
            ' floor((n-1)/17) extra labels are made and each full page stops after 17 rows. For n
            ' = 40, repasal = 2, so three labels with 17, 17 and 6 rows. For n = 18, two labels
            ' with 17 and 1 rows.
            If dse.Tables(0).Rows.Count > 0 Then
                Dim CantidadSurtida As String

                Dim zpl As String = ""

                ''''''''tomo el ancho del texto
                Dim anch As Int32 = 501
                Dim sqlgetcant As String = "select cantidadempaque from etiquetaempaque where etiquetaempaque='" & dse.Tables(0).Rows(0).Item("etiquetaempaque").ToString & "'"

                Dim detcontenido As String = ""

                Dim paginas As Integer = 0

                Dim contador As Integer = 0
                Dim organizaYyendo As Integer = 0

                Dim repasal As Integer = 0
                Dim resto As Integer = 0
                ' resta is the index of the last row still to print. Each page lowers it by resto
                ' + 1, and it bounds the inner loop so the final page stops at the last row.
                Dim resta As Integer = dse.Tables(0).Rows.Count - 1
                If dse.Tables(0).Rows.Count > 17 Then
                    repasal = Math.Floor((dse.Tables(0).Rows.Count - 1) / 17)
                    resto = 16 ''ese se usa para el ciclo que manda el cotenido 
                Else
                    resto = dse.Tables(0).Rows.Count - 1
                End If
                ' tot is the total units in the box, summed from every row before any page is
                ' built, and printed the same on each page. CantidadSurtida is a String here, so
                ' the sum relies on implicit conversion. A non-numeric value raises an exception
                ' that the outer Catch reports.
                For contador = 0 To dse.Tables(0).Rows.Count - 1
                    CantidadSurtida = dse.Tables(0).Rows(contador)("CantidadSurtida").ToString
                    tot += CantidadSurtida
                Next
                ' Each pass emits a complete, self-contained ZPL label (^XA ... ^XZ) with the same
                ' header, addresses and totals. Only the content rows in zpl differ between pages.
                For paginas = 0 To repasal

                    ' leer linea leer

                    detcontenido = detcontenido & Chr(16) & "CT~~CD,~CC^~CT~" & vbCrLf

                    detcontenido = detcontenido & "^XA~TA000~JSN^LT0^MNW^MTD^PON^PMN^LH0,0^JMA^PR4,4~SD15^JUS^LRN^CI0^XZ" & vbCrLf
                    detcontenido = detcontenido & "^XA" & vbCrLf
                    detcontenido = detcontenido & "^MMT" & vbCrLf
                    ' ZPL print width and label length in dots. All the ^FT and ^FO positions
                    ' below assume this 812 by 1015 canvas.
                    detcontenido = detcontenido & "^PW812" & vbCrLf
                    detcontenido = detcontenido & "^LL1015" & vbCrLf
                    detcontenido = detcontenido & "^LS0" & vbCrLf

                    detcontenido = detcontenido & "^FT644,297^A0N,39,40^FH\^FDA^FS" & vbCrLf
                    detcontenido = detcontenido & "^FO465,304^GB298,0,4^FS"


                    ''recibe valor puede ser 16 para todos o un numeros menor de renglones
                    For count = 0 To resta
                        Dim EAN13 As String
                        EAN13 = dse.Tables(0).Rows(organizaYyendo)("EAN13").ToString
                        Dim autordse As String = dse.Tables(0).Rows(organizaYyendo)("Autor").ToString
                        Dim titulodse As String = dse.Tables(0).Rows(organizaYyendo)("Titulo").ToString

                        CantidadSurtida = dse.Tables(0).Rows(organizaYyendo)("CantidadSurtida").ToString

                        ' Each content row has four columns at x = 12, 184, 334 and 744, all on
                        ' the current baseline anch. The author is cut to 15 characters. The title
                        ' is cut to 40 characters and padded only when shorter than 30.
                        zpl = zpl & "^FT12," & anch.ToString & "^A0N,20,19^FH\^FD" & EAN13.PadRight(15, " ") & "^FS" & vbCrLf

                        zpl = zpl & "^FT184," & anch.ToString & "^A0N,20,19^FH\^FD" & Mid(autordse, 1, 15).PadRight(15, " ") & "^FS" & vbCrLf
                        zpl = zpl & "^FT334," & anch.ToString & "^A0N,20,19^FH\^FD" & Mid(titulodse, 1, 40).PadRight(30, " ") & "^FS" & vbCrLf
                        zpl = zpl & "^FT744," & anch.ToString & "^A0N,20,19^FH\^FD" & CantidadSurtida.ToString & "^FS" & vbCrLf

                        ' organizaYyendo keeps counting across pages, so page two starts at the
                        ' row after the last one printed on page one.
                        organizaYyendo += 1

                        ' Leaves the page once resto + 1 rows have been written (17 when
                        ' paginating). On short or final pages, resta ends the loop first.
                        If count = resto Then

                            Exit For
                        End If


                        ' Rows are 24 dots apart starting at y = 501, so the 17th row of a page
                        ' sits at y = 501 + 16 * 24 = 885, above the rule drawn at y = 919.
                        anch += 24

                    Next
                    ''restaros los que ya mandamos
                    resta -= resto + 1
                    ' Each page starts its content at the same baseline, and zpl is cleared at the
                    ' end of the pass so rows do not repeat.
                    anch = 501

                    detcontenido = detcontenido & "^FT667,343^A0N,39,40^FH\^FD" & tot & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT452,210^A0N,23,24^FH\^FDTel." & dse.Tables(0).Rows(0).Item("Companiatelefono1").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FO10,215^GB789,0,3^FS" & vbCrLf
                    detcontenido = detcontenido & "^FO10,441^GB789,0,2^FS" & vbCrLf
                    detcontenido = detcontenido & "^FO11,474^GB789,0,5^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT452,181^A0N,23,24^FH\^FD" & dse.Tables(0).Rows(0).Item("Companiacodigopostal").ToString & " " & dse.Tables(0).Rows(0).Item("Companiaestadofederativo").ToString & "^FS" & vbCrLf

                    detcontenido = detcontenido & "^FT468,259^A0N,39,40^FH\^FDPESO^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT466,298^A0N,39,40^FH\^FD" & dse.Tables(0).Rows(0).Item("peso").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT632,260^A0N,39,40^FH\^FDRUTA^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT11,201^A0N,23,24^FH\^FDTel." & dse.Tables(0).Rows(0).Item("BodegaTelefono1").ToString & " Fax." & dse.Tables(0).Rows(0).Item("BodegaFax").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT11,148^A0N,23,24^FH\^FD" & dse.Tables(0).Rows(0).Item("BodegaColoniaPoblacion").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT450,68^A0N,28,28^FH\^FDOficina Matriz^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT10,94^A0N,23,24^FH\^FD" & dse.Tables(0).Rows(0).Item("BodegaCalleNumero").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT454,150^A0N,23,24^FH\^FDCol." & dse.Tables(0).Rows(0).Item("CompaniaColoniaPoblacion").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT12,176^A0N,23,24^FH\^FD" & dse.Tables(0).Rows(0).Item("BodegaCodigoPostal").ToString & " " & dse.Tables(0).Rows(0).Item("BodegaEstadoFederativo").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT591,378^A0N,25,26^FH\^FD" & User.Identity.Name & "^FS" & vbCrLf

                    ''MANDOND DATO DE DIRECCION DEL DESTINATRIO

                    If CInt(dse.Tables(0).Rows(0).Item("MultipleDest").ToString) = 1 Then
                        detcontenido = detcontenido & "^FT11,292^A0N,12,26^FH\^FD" & Mid(dse.Tables(0).Rows(0).Item("DestinoNombre").ToString, 1, 34) & "^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT11,320^A0N,12,26^FH\^FD" & Mid(dse.Tables(0).Rows(0).Item("DestinoCallenumero").ToString, 1, 34) & "^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT14,351^A0N,12,26^FH\^FD" & Mid(dse.Tables(0).Rows(0).Item("DestinoColoniaPoblacion").ToString & "  " & dse.Tables(0).Rows(0).Item("DestinoCodigoPostal").ToString, 1, 34) & "^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT13,381^A0N,12,26^FH\^FD" & Mid(dse.Tables(0).Rows(0).Item("DestinoEstadoFederativo").ToString & " " & dse.Tables(0).Rows(0).Item("Destinopais").ToString, 1, 34) & "^FS" & vbCrLf
                    Else
                        detcontenido = detcontenido & "^FT11,320^A0N,37,36^FH\^FD VER INTERIOR ^FS" & vbCrLf
                    End If
                    detcontenido = detcontenido & "^FT469,416^A0N,31,33^FH\^FDFolio:^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT467,379^A0N,34,36^FH\^FDUsuario:^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT453,93^A0N,23,24^FH\^FD" & dse.Tables(0).Rows(0).Item("CompaniaNota1").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT465,346^A0N,39,40^FH\^FDUNIDADES^FS" & vbCrLf

                    detcontenido = detcontenido & "^FT10,69^A0N,28,28^FH\^FDCentro de Distribuci\A2n^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT451,121^A0N,23,24^FH\^FD" & dse.Tables(0).Rows(0).Item("CompaniaNota2").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT12,263^A0N,39,40^FH\^FDREMITIDO A:^FS" & vbCrLf

                    ''''''aqui es lo del cambio de YENDO para re impresion
                    IDTipoSalida = dse.Tables(0).Rows(0).Item("IDTipoSalida")
                    ' Both ids come from the first row and convert implicitly to Integer. A null
                    ' container type in that row would raise an exception that the outer Catch
                    ' reports.
                    IDTipoContenedor = dse.Tables(0).Rows(0).Item("IDTipoContenedor")
                    ' Finds a document whose DocumentoAlternativo is this box's header document. A
                    ' non-empty result chooses the first layout below. An empty result compares
                    ' equal to Nothing and falls through to the MultipleDocto checks.
                    RegistroSurtidoDocto = dba.ObtienePrimerDato("select iddocumentosalida from documentosalida where documentoalternativo = '" & Replace(dse.Tables(0).Rows(0).Item("IDDocumentoSalida").ToString, "'", "''") & "'")
                    If RegistroSurtidoDocto <> Nothing Then
                        ''''''''''''''''''''''''''''''''''''''''''''''''
                        ''''''yendo '''''''''''''''''''''''''''''''''''
                        detcontenido = detcontenido & "^FT25,467^A0N,25,26^FH\^FDCODIGO^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT682,466^A0N,25,26^FH\^FDCANTIDAD^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT181,467^A0N,25,26^FH\^FDAUTOR / TITULO^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT39,436^A0N,39,40^FH\^FDCONTENIDO:^FS" & vbCrLf
                        detcontenido = detcontenido & zpl
                        detcontenido = detcontenido & "^FT48,1003^A0N,51,50^FH\^FD" & CInt(dse.Tables(0).Rows(0).Item("NumeroCaja").ToString) & "^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT23,960^A0N,45,45^FH\^FDCAJA^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT160,956^A0N,34,40^FH\^FD" & dse.Tables(0).Rows(0).Item("etiquetaempaque").ToString & "^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT516,957^A0N,37,36^FH\^FDREFERENCIA^FS" & vbCrLf
                        detcontenido = detcontenido & "^BY1,3,34^FT154,1006^BCN,,N,N" & vbCrLf
                        detcontenido = detcontenido & "^FD>:EV>" & dse.Tables(0).Rows(0).Item("etiquetaempaque").ToString & ">69^FS" & vbCrLf

                        ''cambio aqui
                        If CInt(dse.Tables(0).Rows(0).Item("MultipleDocto").ToString) = 1 Then
                            ' Not binds to the comparison only, so this reads (IDTipoContenedor <>
                            ' 1) And (IDTipoSalida = 4). For example, container 2 with exit type 4
                            ' prints the related document id as the folio, while container 1
                            ' prints the header document id.
                            If Not IDTipoContenedor = 1 And IDTipoSalida = 4 Then
                                detcontenido = detcontenido & "^FT560,416^A0N,25,26^FH\^FD" & RegistroSurtidoDocto & "^FS" & vbCrLf
                            Else
                                detcontenido = detcontenido & "^FT560,416^A0N,25,26^FH\^FD" & dse.Tables(0).Rows(0).Item("IDDocumentoSalida").ToString & "^FS" & vbCrLf
                            End If
                            detcontenido = detcontenido & "^FT516,995^A0N,34,40^FH\^FD" & dse.Tables(0).Rows(0).Item("DocNota3").ToString & "^FS" & vbCrLf
                        Else
                            detcontenido = detcontenido & "^FT560,416^A0N,25,26^FH\^FDver interior^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT516,995^A0N,34,40^FH\^FD VER INTERIOR ^FS" & vbCrLf
                        End If
                    ElseIf CInt(dse.Tables(0).Rows(0).Item("MultipleDocto").ToString) = 1 Then

                        ' When the container type is not 1, the exit type is 4 and the shipment
                        ' state did not set DESG_FICHAS, the label omits the content list and
                        ' folio. It shows a large box number and a taller, wider barcode in the
                        ' middle of the label.
                        If Not IDTipoContenedor = 1 And IDTipoSalida = 4 And DESG_FICHAS = False Then

                            detcontenido = detcontenido & "^FT310,600^A0N,51,50^FH\^FD" & CInt(dse.Tables(0).Rows(0).Item("NumeroCaja").ToString) & "^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT295,550^A0N,45,45^FH\^FDCAJA^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT160,956^A0N,34,40^FH\^FD" & dse.Tables(0).Rows(0).Item("etiquetaempaque").ToString & "^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT516,957^A0N,37,36^FH\^FDREFERENCIA^FS" & vbCrLf

                            ' ^BY sets barcode module width, ratio and height, and ^BC draws a
                            ' Code 128 barcode. This variant is about three times wider and 150
                            ' dots high, against 34 dots in the listing layout.
                            detcontenido = detcontenido & "^BY3,3,150^FT25,800^BCN,,N,N" & vbCrLf
                            detcontenido = detcontenido & "^FD>:EV>" & dse.Tables(0).Rows(0).Item("etiquetaempaque").ToString & ">69^FS" & vbCrLf
                        Else
                            detcontenido = detcontenido & "^FT560,416^A0N,25,26^FH\^FD" & dse.Tables(0).Rows(0).Item("IDDocumentoSalida").ToString & "^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT25,467^A0N,25,26^FH\^FDCODIGO^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT682,466^A0N,25,26^FH\^FDCANTIDAD^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT181,467^A0N,25,26^FH\^FDAUTOR / TITULO^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT39,436^A0N,39,40^FH\^FDCONTENIDO:^FS" & vbCrLf
                            detcontenido = detcontenido & zpl
                            detcontenido = detcontenido & "^FT48,1003^A0N,51,50^FH\^FD" & CInt(dse.Tables(0).Rows(0).Item("NumeroCaja").ToString) & "^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT23,960^A0N,45,45^FH\^FDCAJA^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT160,956^A0N,34,40^FH\^FD" & dse.Tables(0).Rows(0).Item("etiquetaempaque").ToString & "^FS" & vbCrLf
                            detcontenido = detcontenido & "^FT516,957^A0N,37,36^FH\^FDREFERENCIA^FS" & vbCrLf

                            detcontenido = detcontenido & "^BY1,3,34^FT154,1006^BCN,,N,N" & vbCrLf
                            detcontenido = detcontenido & "^FD>:EV>" & dse.Tables(0).Rows(0).Item("etiquetaempaque").ToString & ">69^FS" & vbCrLf
                        End If
                        detcontenido = detcontenido & "^FT516,995^A0N,34,40^FH\^FD" & dse.Tables(0).Rows(0).Item("DocNota3").ToString & "^FS" & vbCrLf
                    Else
                        detcontenido = detcontenido & "^FT560,416^A0N,25,26^FH\^FDver interior^FS" & vbCrLf
                        detcontenido = detcontenido & "^FT516,995^A0N,34,40^FH\^FD VER INTERIOR ^FS" & vbCrLf
                    End If

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''
                    detcontenido = detcontenido & "^FT7,121^A0N,23,24^FH\^FD" & dse.Tables(0).Rows(0).Item("BodegaContacto").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FT12,40^A0N,37,36^FH\^FD" & dse.Tables(0).Rows(0).Item("CompaniaRazonSocial").ToString & "^FS" & vbCrLf
                    detcontenido = detcontenido & "^FO23,919^GB755,0,2^FS" & vbCrLf
                    detcontenido = detcontenido & "^PQ1,0,1,Y^XZ"

                    zpl = ""
                Next
                ' Every page of this box is appended after any labels already built in this
                ' request.
                zpletiqueta &= detcontenido

                impreso = True
            End If

        Catch ex As Exception
            impreso = False
            Common_Class.DisplayMsg(Me, "Empaque", ex.Message, False)
        End Try

        Return impreso

    End Function

    ''' <summary>
    ''' Fills the printer dropdown with the printers of the warehouse in txtIDBodega. It depends on
    ''' _usuarioBodega having run first on the initial load.
    ''' </summary>
    Private Sub CargaComboImpresora()
        Dim ImpresoraCls As New Impresora_Class

        ImpresoraCls.IDBodega = txtIDBodega.Text
        ImpresoraCls.CargaComboDB(ddlIDImpresora)

    End Sub


    ''' <summary>
    ''' Rebinds DGDatos from EmpaquesxEmbarque. On a query error the message is shown and the grid
    ''' is not rebound, so the rows from the previous bind remain.
    ''' </summary>
    Private Sub refreshGrid()

        Dim RegistroSurtidoCls As New RegistroSurtido_Class
        Dim RegistroSurtidoSelReg As DataSet

        RegistroSurtidoSelReg = EmpaquesxEmbarque()
        If _Err Then
            Common_Class.DisplayError(Me, _ErrorStr, False)
        Else
            DGDatos.DataSource = RegistroSurtidoSelReg
            DGDatos.DataBind()
        End If

        ' An empty result is rebound with a Nothing source so the grid renders no rows.
        If DGDatos.Items.Count < 1 Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()

        End If

        If Not RegistroSurtidoSelReg Is Nothing Then
            RegistroSurtidoSelReg.Dispose()
            RegistroSurtidoSelReg = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Lists boxes in surtido state 7 that have a recorded weight, belong to the current warehouse
    ''' and company, and whose shipment id starts with the text in txtEtiquetaEmpaque. A blank
    ''' filter becomes LIKE '%' and lists every shipment. DocumentoAlternativo shows the document
    ''' that has this row's document as its alternative, or 'Pendiente' when there is none.
    ''' </summary>
    Private Function EmpaquesxEmbarque() As DataSet

        ' Db is typed as Object, so SeleccionaDB, Err and ErrorStr are resolved at run time (late
        ' binding). This requires Option Strict to be off.
        Dim Db As Object = TipoDB("strConnSQL")

        Dim Comm As String
        Dim objDataSet As DataSet

        Comm = "select R.IDEmbarque,ee.EtiquetaEmpaque,R.IDDocumentoSalida,EE.Peso,isnull(DSX.IDDocumentoSalida,'Pendiente') 'DocumentoAlternativo'" & vbCrLf
        Comm &= " from (select * from RegistroSurtido union select * from histRegistroSurtido) R " & vbCrLf
        Comm &= vbTab & vbTab & "inner join EtiquetaEmpaque EE on R.EtiquetaMaestra=EE.EtiquetaEmpaque" & vbCrLf
        Comm &= vbTab & vbTab & "left join DocumentoSalida DSX on R.IDDocumentoSalida = DSX.DocumentoAlternativo" & vbCrLf
        Comm &= " where IDEstadoRegistroSurtido in (7) " & vbCrLf
        Comm &= " and" & vbTab & vbTab & "EtiquetaMaestra in(select EtiquetaEmpaque from EtiquetaEmpaque where Peso is not null) " & vbCrLf
        ' Warehouse and company are read from txtIDBodega and txtIDCompania.
        Comm &= vbTab & vbTab & "and R.IDBodega=" & Val(Trim(txtIDBodega.Text)) & " and R.IDCompania=" & Val(Trim(txtIDCompania.Text)) & vbCrLf
        Comm &= vbTab & vbTab & "and R.idembarque like '" & Replace(txtEtiquetaEmpaque.Text, "'", "''") & "%'" & vbCrLf

        ' Without a sort, GROUP BY collapses repeated surtido rows into one row per shipment,
        ' label, document and weight. With a sort, no grouping is applied, so a box can appear
        ' once per surtido row.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Comm &= " group by R.IDEmbarque,ee.EtiquetaEmpaque,R.IDDocumentoSalida,EE.Peso,DSX.IDDocumentoSalida" & vbCrLf
        Else
            Comm &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            objDataSet = Db.SeleccionaDB(Comm, "RegistroSurtido", Comando)
        Else
            objDataSet = Db.SeleccionaDB(Comm, "RegistroSurtido")
        End If
        ' The error state is copied into the page fields whether or not the query succeeded, which
        ' clears any earlier error from this request.
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

        Return objDataSet

    End Function

End Class
