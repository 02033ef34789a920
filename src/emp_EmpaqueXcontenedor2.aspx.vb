' Runs an ASP.NET Web Forms packing screen. Picked stock rows (RegistroSurtido) listed under
' scanned master labels are moved onto a packing label; the box is then closed, optionally weighed
' from a scale file, and its printer label text is built and sent. The scanned master labels,
' shipment, grouping type, destination, open packing label and printer are saved per user in a
' VariablesPC store, and cargaDatosIniciales rebuilds the page from that store, so most handlers
' reload it after acting. Scanning goes through cmdEtiqMaestraEscaneo into agregaEtiquetaMaestras;
' a product entry goes through cmdAplicaFiltro into AceptarCantProducto and then EmpaqueProducto;
' closing goes through cmdEmpaque into generarEtiquetaEmpaque2, limpiaControles and
' ValidaListoCierre. A separate grid path (refreshGrid, CerrarEmpaque, RevisaEtiquetaEmpaque)
' works from the document combo and grid checkboxes, and SQL text is built by concatenation with
' string values passed through TextoSql.
Option Explicit On
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Configuration


''' <summary>
''' Inherits Page, so Page_Init and Page_Load run in the normal Web Forms lifecycle, and the control
''' events below fire on postback after Page_Load has finished.
''' </summary>
Public Class emp_EmpaqueXcontenedor2
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents cmdGeneraEtiquetas As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Its ServerClick event goes to cmdEtiqMaestra_Click, which counts the typed master label's
    ''' state-2 rows before it reloads the document combo.
    ''' </summary>
    Protected WithEvents cmdEtiqMaestra As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblDestino As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private _Error As Boolean = False
    ''' <summary>
    ''' Shared error text. RecorreGrid2, AceptarCantProducto, agregaEtiquetaMaestras and
    ''' ValidaListoCierre set it when they fail, and the calling handler shows it with DisplayMsg,
    ''' so each failing path must fill it before returning False.
    ''' </summary>
    Private _MsgError As String = ""
    Private Enum EstadoSurtido As Integer
        PorSurtir = 1
        SurtidoParcial = 2
        SurtidoCompleto = 3
        SurtidoIncompleto = 4
        Surtiendo = 5
        Surtido = 6
    End Enum
    ''' <summary>
    ''' Only SurtidoCargandoListoCierre (6) is read in this class; ValidaListoCierre writes it into
    ''' both the shipment state and the picking state of the shipment detail.
    ''' </summary>
    Private Enum EstadoEmbarque As Integer
        Creado = 1
        Programado = 2
        Liberado = 3
        Surtiendo = 4
        Empacando = 5
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
        EnTransito = 8
        EntregaConfirmada = 9
        CanceladoPorDevolucion = 10
    End Enum
    ''' <summary>
    ''' Cargado is written by ValidaListoCierre when a truck-loading shipment detail has no unloaded
    ''' rows left.
    ''' </summary>
    Private Enum EstadoCarga As Integer
        PorCargar = 1
        EnProceso = 2
        Cargado = 3
    End Enum
#Region "Eventos de la Página"

    ''' <summary>
    ''' Runs on every request. The permission check comes first, the first visit fills the header
    ''' and restores saved state, and on every request the warehouse name is re-derived from the
    ''' warehouse id box.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before anything reads data, so a user without rights is redirected before any query
        ' runs.
        ValidaPermisos()

        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name

            ' Order matters. InicializaForma puts the session company into the header,
            ' cargaDatosIniciales may then overwrite company and warehouse from saved variables,
            ' and CargaComboImpresora reads txtIDBodega, so it must run after the restore.
            InicializaForma()
            cargaDatosIniciales()
            CargaComboImpresora()
        End If

        ' The IsNumeric guard keeps CLng from throwing when the warehouse box is blank or holds
        ' text.
        If IsNumeric(txtIDBodega.Text) Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        End If

        If IsNumeric(txtIDTipoContenedor.Text) Then
        End If

    End Sub

#End Region

#Region "Rutinas"

    ''' <summary>
    ''' On a postback, EliminaCookie is called on the security helper before validation. Valida is
    ''' given the user name, the session role and the fixed arguments 1, 4 and 16. A role missing
    ''' from the session converts to 0 through CInt.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Call _Seguridad.EliminaCookie(Page)
        End If

        If Not (_Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 16)) Then
            ' Response.Redirect with one argument ends the response, so nothing after this line
            ' runs for a user who is refused.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Copies the company id and description from the session. cargaDatosIniciales may later
    ''' replace the id with the saved IDCompania variable.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
    End Sub

    ''' <summary>
    ''' Returns True only for a numeric text whose part before the first "." differs from the whole
    ''' text. "2.5" gives "2" against "2.5", so True; "3" gives "3" against "3", so False;
    ''' non-numeric text gives False. AceptarCantProducto uses it to block fractions.
    ''' </summary>
    Private Function _ValidaDecimal(ByVal _numero As String) As Boolean
        If IsNumeric(_numero) Then
            If CStr(_numero.Split(".")(0)).Trim() = _numero Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a '...' SQL literal: O'Neil becomes
    ''' O''Neil. A null argument becomes an empty string through Convert.ToString.
    ''' </summary>
    Private Shared Function TextoSql(ByVal valor As Object) As String
        Return Convert.ToString(valor).Replace("'", "''")
    End Function

#End Region

#Region "Datagrid"


    ''' <summary>
    ''' Reads the id from cell 5 and the set id from cell 6 of the selected row, so these indexes
    ''' must follow the grid's column order. RegresaEmpaque is asked to send that set back from the
    ''' typed master label for the selected document; on success the grid is rebound without
    ''' reloading the combo.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        Dim _ID As String = CStr(DGDatos.SelectedItem.Cells(5).Text)
        Dim _idConjunto As String = CStr(DGDatos.SelectedItem.Cells(6).Text)

        ' In Visual Basic string comparison, Nothing equals "", so an empty set cell skips the
        ' call.
        If _idConjunto <> Nothing Then
            Dim _regSurtido As New RegistroSurtido_Class

            _regSurtido.EtiquetaMaestra = CStr(txtEtiquetaMaestra.Text).Trim()
            _regSurtido.IDConjunto = _idConjunto
            _regSurtido.IDDocumentoSalida = ddlIDDocumentoSalida.SelectedValue()

            If _regSurtido.RegresaEmpaque Then
                refreshGrid(False)
            Else
                _MsgError = _regSurtido.ErrorStr
                Call Common_Class.DisplayMsg(Me, "Empaque", _MsgError)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Totals the picked quantity and the weight (quantity times product weight) for every row
    ''' carrying the typed master label. Rows found are read into a DataTable, and the connection
    ''' wrapper is disposed afterwards.
    ''' </summary>
    Private Sub DatosEtiquetaEmpaque()
        Dim _db As New DBNew_Class
        Dim _var As New VariablesRF_Class
        Dim _strSQL As String

        ' ISNULL turns a missing product weight into 0 before multiplying. For example, 3 units at
        ' 1.25 plus 2 units with no weight give CANTIDAD 5 and PESO 3.75, rounded to two decimals
        ' by the NUMERIC(16,2) cast.
        _strSQL = "  SELECT SUM(RS.CANTIDADSURTIDA)CANTIDAD," & _
                  "CAST(SUM(RS.CANTIDADSURTIDA*ISNULL(P.PESO,0))AS NUMERIC(16,2))PESO "
        _strSQL = _strSQL & " FROM REGISTROSURTIDO RS(NOLOCK)"
        _strSQL = _strSQL & "     INNER JOIN PRODUCTO P(NOLOCK)ON P.IDPRODUCTO=RS.IDPRODUCTO AND P.IDCOMPANIA=RS.IDCOMPANIA"
        _strSQL = _strSQL & " WHERE RS.ETIQUETAMAESTRA='" & TextoSql(txtEtiquetaMaestra.Text) & "'"

        Dim dt As DataTable

        dt = _db.ObtienConsulta(_strSQL).Tables(0)

        If dt.Rows.Count > 0 Then
            For Each row As DataRow In dt.Rows
                Exit For
            Next
        End If

        _db.Dispose()
        _db = Nothing


    End Sub

    ''' <summary>
    ''' EmpaqueProducto calls this after it fills the quantity and product labels. It reloads the
    ''' truck-loading flag and the picking state for the current user from the VariablesRF store,
    ''' then either re-runs AceptarCantProducto or writes back the starting quantity.
    ''' </summary>
    Private Sub ValidaCantidad()

        Dim _Variables As New VariablesRF_Class

        Me.lblCantidadMenor.Text = "SI"
        Me.lblCargaCamion.Text = _Variables.ObtieneValor(Me.User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.CargaCamion")
        Me.lblIDEstadoRegistroSurtido.Text = _Variables.ObtieneValor(Me.User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDEstadoRegistroSurtido")

        Dim _Valor As String = lblConfirmaDatos.Text
        ' CDbl throws on empty or non-numeric label text; the exception reaches the caller's
        ' handler, because nothing here catches it.
        Dim _CantidadInicial As Double = CDbl(Me.lblCantidadProducto.Text)
        Dim _CantidadTotal As Double = CDbl(Me.lblCantidadTotal.Text)
        Dim _Cantidad As Double = CDbl(Me.lblCantidad.Text)
        Dim _IDProducto As String = Me.lblIDProducto.Text

        DatosEtiquetaEmpaque()

        ' When _Valor is not Nothing, the confirmation label is cleared and AceptarCantProducto
        ' runs again, which re-enters the product packing path with the current product box.
        If Not IsNothing(_Valor) Then
            Me.lblConfirmaDatos.Text = ""
            AceptarCantProducto()
        Else


            If Not IsNothing(_CantidadInicial) Then

                Me.lblCantidadProducto.Text = (CStr(_CantidadInicial))
                Me.lblCantidadMenor.Text = "SI"
            End If


        End If
    End Sub

    ''' <summary>
    ''' Archives scale readings for the current user's scale. Files matching *BA&lt;scale&gt;*.txt
    ''' in the Pendientes folder are handled in one pass: the first file is copied to Procesados
    ''' under a timestamped name and deleted, and the rest are deleted. The result reflects the last
    ''' file checked.
    ''' </summary>
    Private Function respaldaArchivosBascula() As Boolean
        Dim blnResultado As Boolean = False
        ' Folder names are appended to the configured root without a separator, so the strRutaFTP
        ' setting must end with a backslash.
        Dim strRutaBasculas As String = CStr(ConfigurationSettings.AppSettings.GetValues("strRutaFTP").GetValue(0))
        Dim strRutaBasculasPendientes As String = strRutaBasculas & "Pendientes\"
        Dim strRutaBasculasProcesados As String = strRutaBasculas & "Procesados\"
        Dim strRutaBasculasError As String = strRutaBasculas & "Error\"
        Dim strArchivo As String = Nothing
        Dim strUsrBCL = getUsuarioBascula()
        Dim strConsecutivo As String = "BA" & strUsrBCL
        ' Built once, before the loop, as BA<scale>yyyyMMddHHmmss.txt. Only one file is kept per
        ' call, and overwrite True replaces a file with the same second-level name.
        Dim strNombreArchivo As String = strRutaBasculas & "Procesados\" & strConsecutivo & System.DateTime.Now.ToString("yyyyMMddHHmmss") & ".txt"
        Try
            Dim fol As New DirectoryInfo(strRutaBasculasPendientes)
            ' With scale id "07", the pattern is *BA07*.txt, the same one obtienePeso uses to find
            ' the reading, so both methods act on the same set of files.
            Dim files() As FileInfo = fol.GetFiles("*" & strConsecutivo & "*.txt")
            Dim cuenta As Integer = files.Length
            If files.Length > 0 Then
                For intWhile As Integer = 0 To cuenta - 1
                    strArchivo = files(intWhile).Name
                    If System.IO.File.Exists(strRutaBasculasPendientes & strArchivo) Then
                        If intWhile = 0 Then
                            System.IO.File.Copy(strRutaBasculasPendientes & strArchivo, strNombreArchivo, True)
                            System.IO.File.Delete(strRutaBasculasPendientes & strArchivo)
                        Else
                            System.IO.File.Delete(strRutaBasculasPendientes & strArchivo)
                        End If

                        blnResultado = True
                    Else
                        blnResultado = False
                    End If
                Next
            End If
        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)
            blnResultado = False
        End Try

        Return blnResultado
    End Function
    ''' <summary>
    ''' Finds the first pending reading for the user's scale and puts its full path in
    ''' lblPesoValores, which cmdEmpaque then reads. It returns False when there is no file or when
    ''' an error occurs, and it does not show the error.
    ''' </summary>
    Private Function obtienePeso() As Boolean
        Dim blnResultado As Boolean = False
        ' Unlike respaldaArchivosBascula, the folder here has no trailing separator, so a
        ' backslash is added before the file name at each use.
        Dim strRutaBasculas As String = CStr(ConfigurationSettings.AppSettings.GetValues("strRutaFTP").GetValue(0)) & "Pendientes"

        Dim strArchivos As String = Nothing
        Dim strUsrBCL = getUsuarioBascula()
        Dim strConsecutivo As String = "BA" & strUsrBCL
        Try
            Dim fol As New DirectoryInfo(strRutaBasculas)
            Dim files() As FileInfo = fol.GetFiles("*" & strConsecutivo & "*.txt")
            If files.Length > 0 Then
                strArchivos = files(0).Name
                If System.IO.File.Exists(strRutaBasculas & "\" & strArchivos) Then
                    Me.lblPesoValores.Text = strRutaBasculas & "\" & strArchivos
                    blnResultado = True
                Else
                    blnResultado = False
                End If
            End If
        Catch ex As Exception
            blnResultado = False
        End Try

        Return blnResultado
    End Function
    ''' <summary>
    ''' Looks up the scale linked to the current user through usuariobodegabascula and bascula. A
    ''' one-character id is left-padded with "0", so "7" becomes "07"; longer ids pass through
    ''' unchanged. The file patterns rely on this two-digit form.
    ''' </summary>
    Private Function getUsuarioBascula() As String
        Dim _db As New DBNew_Class
        Dim strSQL As String = "select top 1 ub.idbascula from usuariobodegabascula ub "
        strSQL &= " inner join bascula b on ub.idbascula = b.idbascula"
        strSQL &= " where ub.IDUsuario = '" & TextoSql(Me.User.Identity.Name()) & "'"
        Dim strResultado As String = _db.ObtienePrimerDato(strSQL)
        If strResultado.Length = 1 Then
            Return "0" & strResultado
        End If

        Return strResultado
    End Function
    ''' <summary>
    ''' Loads the printer drop-down for the warehouse in txtIDBodega. Any error, such as a blank
    ''' warehouse box failing CInt, is swallowed, so the combo keeps whatever items it already had.
    ''' </summary>
    Private Sub CargaComboImpresora()
        Dim _Impresora As New Impresora_Class
        Dim _db As New DBNew_Class
        Dim _Variables As New VariablesRF_Class
        Dim intIDBodega As Integer
        Dim intIDCompania As Integer
        Dim strIDCaja As String
        Dim strIDIMpresora As String
        Dim strIDUsuario As String

        Try


            _Impresora.IDBodega = CInt(Me.txtIDBodega.Text)

            Call _Impresora.CargaComboDB(Me.ddlIDImpresora)
        Catch ex As Exception

        End Try

        _Impresora = Nothing

    End Sub

    ''' <summary>
    ''' Builds one printer label for a packing label. It reads the label's header and product data,
    ''' recomputes the box count for the selected document, writes that count into EtiquetaEmpaque,
    ''' and sends the label text through generaEtiquetaEmpaqueTemp. It returns True only when the
    ''' query found rows and the text was sent.
    ''' </summary>
    Private Function generarEtiquetaEmpaque(ByVal EtiquetaEmpaque As String) As Boolean
        Dim _regresa As Boolean = False
        Dim intContador As Integer = 0
        _MsgError = Nothing
        Dim strCompaniaNota1 As String

        Dim _generarEtiqueta As New GeneraEtiqueta_Class
        _generarEtiqueta.IDImpresora = Me.ddlIDImpresora.SelectedValue()
        Dim intCantidad As Integer = 0
        Try
            'Funcion para imprimir etiquetas de empaque
            'Obtener Datos del Folio para mostrar en la etiqueta
            Dim DS As DataSet = Nothing
            Dim intcantcaja As Integer = 0
            Dim DBEmpaque As New DBNew_Class
            Dim StrSQL As String = ""

            ' Grouped by product plus every header column, so the query returns one row per
            ' product, with the company, warehouse, destination and zone fields repeated on each
            ' row; row 0 supplies the header fields.
            StrSQL &= "Select ee.etiquetaempaque,ds.iddocumentosalida,ds.Observacion,ee.peso,ee.cantidadempaque 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico'," & vbCrLf
            StrSQL &= "ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2', " & vbCrLf
            StrSQL &= "c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',c.nmonico 'CompaniaNmonico', " & vbCrLf
            StrSQL &= "c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo'," & vbCrLf
            StrSQL &= "c.pais 'Companiagapais',c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax'," & vbCrLf
            StrSQL &= "b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',b.nmonico 'BodegaNmonico', " & vbCrLf
            StrSQL &= "b.callenumero 'BodegaCalleNumero',b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',b.estadofederativo 'BodegaEstadoFederativo'," & vbCrLf
            StrSQL &= "b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax'," & vbCrLf
            StrSQL &= "d.nombre 'DestinoNombre',d.callenumero 'DestinoCallenumero',d.coloniapoblacion 'DestinoColoniaPoblacion',d.delegacionmunicipio 'DestinoDelegacionMunicipio'," & vbCrLf
            StrSQL &= "d.estadofederativo 'DestinoEstadoFederativo',d.pais 'Destinopais'," & vbCrLf
            StrSQL &= "d.codigopostal 'DestinoCodigoPostal',d.lada 'DestinoLada',d.telefono1 'DestinoTelefono1',d.fax 'DestinoFax'," & vbCrLf
            StrSQL &= "P.EAN13, P.Especie 'Autor',P.Variedad 'Titulo',sum(rs.CantidadSurtida) CantidadSurtida" & vbCrLf
            StrSQL &= " from etiquetaempaque ee" & vbCrLf
            StrSQL &= " inner join registrosurtido rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra" & vbCrLf
            StrSQL &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida" & vbCrLf
            StrSQL &= " inner join bodega b on b.idbodega = ds.idbodega " & vbCrLf
            StrSQL &= " inner join compania c on c.idcompania = ds.idcompania" & vbCrLf
            StrSQL &= " inner join destino d on ds.iddestino = d.iddestino" & vbCrLf
            StrSQL &= " inner join zona z on d.idzona = z.idzona" & vbCrLf
            StrSQL &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto" & vbCrLf
            StrSQL &= " where ee.etiquetaempaque = '" & TextoSql(EtiquetaEmpaque) & "'" & vbCrLf
            StrSQL &= " group by p.idproducto," & vbCrLf
            StrSQL &= " ee.etiquetaempaque,ds.iddocumentosalida,ds.Observacion,ee.peso,ee.cantidadempaque,z.nombre,z.nmonico," & vbCrLf
            StrSQL &= " ds.Nota3,c.Nota1,c.Nota2, " & vbCrLf
            StrSQL &= " c.razonsocial,c.nombre,c.nmonico, " & vbCrLf
            StrSQL &= " c.callenumero,c.coloniapoblacion,c.delegacionmunicipio,c.estadofederativo," & vbCrLf
            StrSQL &= " c.pais,c.codigopostal,c.lada,c.telefono1,c.fax," & vbCrLf
            StrSQL &= " b.razonsocial,b.nombre,b.nmonico, " & vbCrLf
            StrSQL &= " b.callenumero,b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,b.estadofederativo," & vbCrLf
            StrSQL &= " b.pais,b.codigopostal,b.lada,b.telefono1,b.fax," & vbCrLf
            StrSQL &= " d.nombre,d.callenumero,d.coloniapoblacion,d.delegacionmunicipio," & vbCrLf
            StrSQL &= " d.estadofederativo,d.pais," & vbCrLf
            StrSQL &= " d.codigopostal,d.lada,d.telefono1,d.fax," & vbCrLf
            StrSQL &= " P.EAN13, P.Especie, P.Variedad" & vbCrLf

            DS = DBEmpaque.ObtienConsulta(StrSQL)

            Dim strCant As String
            Dim strSQLCantidadEmpaque As String
            ' Counts distinct (EtiquetaMaestra, EtiquetaEmpaque) pairs in state 7 for the selected
            ' document. That count is printed under CAJA and saved as CantidadEmpaque.
            strSQLCantidadEmpaque = "select count (*) from (select EtiquetaMaestra,EtiquetaEmpaque from RegistroSurtido"
            strSQLCantidadEmpaque &= " where idestadoregistrosurtido=7 and iddocumentosalida='" & TextoSql(Me.ddlIDDocumentoSalida.SelectedValue) & "'"
            strSQLCantidadEmpaque &= " group by EtiquetaMaestra,EtiquetaEmpaque ) a"

            intcantcaja = CInt(DBEmpaque.ObtienePrimerDato(strSQLCantidadEmpaque))

            ' Targets the label typed in txtEtiquetaEmpaque, not the EtiquetaEmpaque argument, so
            ' the two must hold the same folio for the count to land on the printed label.
            strCant = "UPDATE EtiquetaEmpaque set CantidadEmpaque = '" & intcantcaja & "'"
            strCant &= " WHERE EtiquetaEmpaque = '" & TextoSql(txtEtiquetaEmpaque.Text) & "'"

            DBEmpaque.EjecutaQuery(strCant)

            If DS.Tables(0).Rows.Count > 0 Then
                Dim strCodigoBarras As String = Nothing
                Dim strAutor As String = Nothing
                Dim strTitulo As String = Nothing
                Dim strCantidad As String = Nothing
                ' Vertical position in printer dots of the first product line. Each line moves 24
                ' dots down.
                Dim intYGrid As Integer = 558
                Dim strEtiquetaGenerar As String = ""

                strEtiquetaGenerar = ""
                ' The first two lines are a fixed setup block sent ahead of the label itself. The
                ' label proper runs from the next ^XA to the final ^XZ.
                strEtiquetaGenerar &= Chr(16) & "CT~~CD,~CC^~CT~" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^XA~TA000~JSN^LT0^MNW^MTT^PON^PMN^LH0,0^JMA^PR2,2~SD15^JUS^LRN^CI0^XZ" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^XA" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^MMT" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^PW812" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^LL2030" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^LS0" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT32,2016^A0B,28,28^FH\^FD" & DS.Tables(0).Rows(0)!Observacion.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT693,331^A0N,39,40^FH\^FD" & DS.Tables(0).Rows(0)!ZonaMonico.ToString & "^FS" & Chr(13) & Chr(10)

                ' Stops after index 20, so at most 21 product lines print, at y = 558 to 558 + 20
                ' × 24 = 1038. The UNIDADES total is summed inside the loop, so it only covers the
                ' printed lines.
                For intWhile As Integer = 0 To DS.Tables(0).Rows.Count - 1
                    strCodigoBarras = DS.Tables(0).Rows(intWhile)!EAN13.ToString
                    strAutor = DS.Tables(0).Rows(intWhile)!Autor.ToString
                    strTitulo = DS.Tables(0).Rows(intWhile)!Titulo.ToString
                    strCantidad = DS.Tables(0).Rows(intWhile)!CantidadSurtida.ToString
                    ' CInt rounds the running sum, so fractional picked quantities are rounded
                    ' into the printed unit total.
                    intCantidad = CInt(intCantidad + CDbl(strCantidad))
                    ' Code column is padded to 15 characters. Author is cut to 15 and padded to
                    ' 15. Title is cut to 40 but only padded to 30, so it spans 30 to 40
                    ' characters.
                    strEtiquetaGenerar &= "^FT48," & intYGrid.ToString & "^A0N,20,19^FH\^FD" & strCodigoBarras.PadRight(15, CChar(" ")) & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT184," & intYGrid.ToString & "^A0N,20,19^FH\^FD" & CStr(Mid(strAutor, 1, 15)).PadRight(15, CChar(" ")) & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT334," & intYGrid.ToString & "^A0N,20,19^FH\^FD" & CStr(Mid(strTitulo, 1, 40)).PadRight(30, CChar(" ")) & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT744," & intYGrid.ToString & "^A0N,20,19^FH\^FD" & strCantidad.ToString & "^FS" & Chr(13) & Chr(10)
                    intYGrid = intYGrid + 24
                    If intWhile = 20 Then
                        Exit For
                    End If
                Next

                strEtiquetaGenerar &= "^FO503,344^GB298,0,4^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT705,385^A0N,39,40^FH\^FD" & CStr(intCantidad) & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT490,234^A0N,28,26^FH\^FDTel." & DS.Tables(0).Rows(0)!Companiatelefono1.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FO46,246^GB766,0,2^FS" & vbCrLf
                strEtiquetaGenerar &= "^FO48,487^GB764,0,2^FS" & vbCrLf
                strEtiquetaGenerar &= "^FO53,521^GB759,0,2^FS" & vbCrLf
                strEtiquetaGenerar &= "^FT490,205^A0N,28,26^FH\^FDCP." & DS.Tables(0).Rows(0)!Companiacodigopostal.ToString & " " & DS.Tables(0).Rows(0)!Companiaestadofederativo.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT50,515^A0N,25,26^FH\^FDCODIGO^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT684,512^A0N,25,26^FH\^FDCANTIDAD^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT510,290^A0N,39,40^FH\^FDPESO^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT510,329^A0N,39,40^FH\^FD" & DS.Tables(0).Rows(0)!peso.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT677,295^A0N,39,40^FH\^FDRUTA^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT204,514^A0N,25,26^FH\^FDAUTOR / TITULO^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT49,236^A0N,28,26^FH\^FDTel." & DS.Tables(0).Rows(0)!BodegaTelefono1.ToString & " Fax." & DS.Tables(0).Rows(0)!BodegaFax.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT47,173^A0N,25,26^FH\^FD" & DS.Tables(0).Rows(0)!BodegaColoniaPoblacion.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT488,78^A0N,28,28^FH\^FDOficina Matriz^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT50,107^A0N,25,26^FH\^FD" & DS.Tables(0).Rows(0)!BodegaCalleNumero.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT488,171^A0N,25,26^FH\^FDCol." & DS.Tables(0).Rows(0)!CompaniaColoniaPoblacion.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT50,208^A0N,28,26^FH\^FDCP." & DS.Tables(0).Rows(0)!BodegaCodigoPostal.ToString & " " & DS.Tables(0).Rows(0)!BodegaEstadoFederativo.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT628,428^A0N,25,26^FH\^FD" & User.Identity.Name & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT579,477^A0N,37,36^FH\^FD" & Me.ddlIDDocumentoSalida.SelectedValue & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT498,473^A0N,31,33^FH\^FDFolio:^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT497,432^A0N,34,36^FH\^FDUsuario:^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT491,105^A0N,25,26^FH\^FD" & DS.Tables(0).Rows(0)!CompaniaNota1.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT503,388^A0N,39,40^FH\^FDUNIDADES^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT52,355^A0N,28,24^FH\^FD" & DS.Tables(0).Rows(0)!DestinoCallenumero.ToString() & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT48,80^A0N,28,28^FH\^FDCentro de Distribuci\A2n^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT490,140^A0N,25,24^FH\^FD" & DS.Tables(0).Rows(0)!CompaniaNota2.ToString() & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT48,478^A0N,39,40^FH\^FDCONTENIDO:^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT50,286^A0N,39,40^FH\^FDREMITIDO A:^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT51,419^A0N,25,26^FH\^FD" & DS.Tables(0).Rows(0)!DestinoEstadoFederativo.ToString & " " & DS.Tables(0).Rows(0)!Destinopais.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT57,321^A0N,25,26^FH\^FD" & Mid(DS.Tables(0).Rows(0)!DestinoNombre.ToString(), 1, 35) & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT45,139^A0N,25,24^FH\^FD" & DS.Tables(0).Rows(0)!BodegaContacto.ToString() & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT54,387^A0N,25,26^FH\^FD" & DS.Tables(0).Rows(0)!DestinoColoniaPoblacion.ToString() & "  " & DS.Tables(0).Rows(0)!DestinoCodigoPostal.ToString() & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT48,50^A0N,34,36^FH\^FD" & DS.Tables(0).Rows(0)!CompaniaRazonSocial.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FO42,1928^GB755,0,3^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT55,2017^A0N,52,57^FH\^FD" & CStr(intcantcaja) & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT42,1970^A0N,45,45^FH\^FDCAJA^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT179,1966^A0N,34,40^FH\^FD" & DS.Tables(0).Rows(0)!etiquetaempaque.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT534,2005^A0N,34,40^FH\^FD" & DS.Tables(0).Rows(0)!DocNota3.ToString & "^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FT535,1967^A0N,37,36^FH\^FDREFERENCIA^FS" & Chr(13) & Chr(10)
                ' ^BC starts a Code 128 barcode whose data is the packing label folio on the next
                ' line.
                strEtiquetaGenerar &= "^BY1,3,34^FT159,2016^BCN,,N,N" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^FD>:" & DS.Tables(0).Rows(0)!etiquetaempaque.ToString & ">69^FS" & Chr(13) & Chr(10)
                strEtiquetaGenerar &= "^PQ1,0,1,Y^XZ"

                ' The full text goes to the selected printer in one call. The 1 is passed as
                ' given.
                Call _generarEtiqueta.generaEtiquetaEmpaqueTemp(strEtiquetaGenerar, 1)
                _regresa = True

            End If

        Catch ex As Exception

            _regresa = False
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)

        End Try

        Return _regresa
    End Function

    ''' <summary>
    ''' Grid-path close. After RevisaEtiquetaEmpaque accepts the typed packing label, each checked
    ''' grid row is moved onto that label, in full or in part, and the messages are collected. On
    ''' full success the packing list prints and the label box is cleared. It returns True whenever
    ''' the loop finishes, even if some rows reported errors.
    ''' </summary>
    Private Function CerrarEmpaque() As Boolean

        Dim _Resultado As Boolean = False
        Dim _intEstadoSurtido As Integer
        Dim _intEstadoCarga As Integer
        Dim _strCargaCamion As String
        Dim _strMensaje As String

        Try
            If Not (RevisaEtiquetaEmpaque()) Then
                Exit Function
            End If

            Dim _n As Long
            Dim _last As Long = DGDatos.Items.Count
            Dim _UpCantidad As TextBox
            Dim _IDConjunto As String
            Dim _db As New DBNew_Class

            ' Walks every grid item. Only rows whose checkbox, in the last column's second
            ' control, is ticked are processed.
            For _n = 0 To _last - 1

                If (CType(DGDatos.Items(CInt(_n)).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked = True) Then
                    Dim _regSurtidoUp As New RegistroSurtido_Class
                    Dim _regSurtido As New RegistroSurtido_Class

                    ' An unassigned String is Nothing, so the truck-loading flag is looked up from
                    ' the first ticked row's shipment (cells 8 and 9). It is looked up again only
                    ' if that call returned an empty value.
                    If _strCargaCamion = Nothing Then
                        With New DetalleEmbarque_Class
                            .IDEmbarque = DGDatos.Items(CInt(_n)).Cells(8).Text
                            .IDDetalleEmbarque = _
                                CLng(DGDatos.Items(CInt(_n)).Cells(9).Text)

                            Call .SeleccionaProceso()
                            _strCargaCamion = .CargaCamion
                        End With
                    End If

                    ' An Integer compared with Nothing is a test against 0, so the target state is
                    ' chosen once, from the first ticked row's product, and reused for all later
                    ' rows.
                    If _intEstadoSurtido = Nothing Then
                        With New CriterioSurtido_Class
                            .IDCompania = CLng(Session("Cia"))
                            .IDProducto = DGDatos.Items(CInt(_n)).Cells(4).Text

                            .SeleccionaProceso()

                            ' Weighing wins over truck loading: Pesar "SI" gives 4, otherwise
                            ' CargaCamion "SI" gives 5, otherwise 7.
                            If .Pesar = "SI" Then
                                _intEstadoSurtido = 4
                            ElseIf _strCargaCamion = "SI" Then
                                _intEstadoSurtido = 5
                            Else
                                _intEstadoSurtido = 7
                            End If
                        End With
                    End If

                    _IDConjunto = CStr(DGDatos.Items(CInt(_n)).Cells(19).Text)
                    _UpCantidad = CType(DGDatos.Items(CInt(_n)).Cells(22).Controls(1), TextBox)
                    _regSurtido.IDDocumentoSalida = CStr(DGDatos.Items(CInt(_n)).Cells(0).Text)
                    _regSurtido.IDDetalleSalida = CLng(DGDatos.Items(CInt(_n)).Cells(1).Text)
                    _regSurtido.IDSubDetalleSalida = CLng(DGDatos.Items(CInt(_n)).Cells(2).Text)
                    ' Cells 0 to 3 hold the full key of the stock row (document, detail,
                    ' sub-detail, pick time), which SeleccionaProceso needs to load the record.
                    _regSurtido.FechaHoraSurtido = CDate(DGDatos.Items(CInt(_n)).Cells(3).Text)

                    _regSurtido.SeleccionaProceso()

                    If Not (_regSurtido.Err) Then

                        ' Compares the grid quantity in cell 10 with the edited box in cell 22.
                        ' With 10 picked and 4 typed, a new record of 4 goes onto the packing
                        ' label in the chosen state, the original drops to 6 on its master label,
                        ' and a set transaction of 4 is logged.
                        If CDbl(DGDatos.Items(CInt(_n)).Cells(10).Text) <> CDbl(_UpCantidad.Text) Then
                            _regSurtidoUp.Copia(_regSurtido)
                            ' The old master label is kept in EtiquetaEmpaque and the packing
                            ' label becomes EtiquetaMaestra. cmdDesempaca undoes exactly this
                            ' swap.
                            _regSurtidoUp.EtiquetaEmpaque = _regSurtido.EtiquetaMaestra
                            _regSurtidoUp.EtiquetaMaestra = CStr(txtEtiquetaEmpaque.Text)
                            _regSurtidoUp.FechaHoraSurtido = Now
                            _regSurtidoUp.CantidadSurtida = CDbl(_UpCantidad.Text)
                            _regSurtidoUp.IDEstadoRegistroSurtido = _intEstadoSurtido
                            _regSurtidoUp.Agrega()

                            If Not (_regSurtidoUp.Err) Then
                                _regSurtido.CantidadSurtida = (_regSurtido.CantidadSurtida - CDbl(_UpCantidad.Text))
                                _regSurtido.Modifica()
                                Call AgregaTransConjunto(_IDConjunto, (CDbl(_UpCantidad.Text)), _regSurtido)
                            Else
                                If _strMensaje = Nothing Then
                                    _strMensaje = ""
                                End If

                                _strMensaje = _strMensaje & _regSurtidoUp.ErrorStr
                            End If
                        Else
                            ' Equal quantities move the whole row: same swap and new state, then
                            ' one transaction for the full amount.
                            _regSurtido.EtiquetaEmpaque = _regSurtido.EtiquetaMaestra
                            _regSurtido.EtiquetaMaestra = CStr(txtEtiquetaEmpaque.Text)
                            _regSurtido.IDEstadoRegistroSurtido = _intEstadoSurtido
                            _regSurtido.Modifica()

                            Call AgregaTransConjunto(_IDConjunto, (CDbl(_UpCantidad.Text)), _regSurtido)
                        End If
                    Else
                        If _strMensaje = Nothing Then
                            _strMensaje = ""
                        End If

                        _strMensaje = _strMensaje & _regSurtido.ErrorStr
                    End If

                    _regSurtidoUp = Nothing
                    _regSurtido = Nothing
                End If

            Next

            _db.Dispose()
            _db = Nothing
            ' Reloads the document combo as well as the grid, since the closed rows may empty a
            ' document.
            refreshGrid(True)

            ' The packing list prints and the label box clears only when no row added an error.
            ' Otherwise the collected error texts are shown.
            If _strMensaje = Nothing Then
                _strMensaje = "Producto empacado con exito"
                ListaDeEmpaque()
                Me.txtEtiquetaEmpaque.Text = Nothing
            End If

            Call Common_Class.DisplayMsg(Me, "Empaque", _strMensaje)
            _Resultado = True

        Catch ex As Exception
            _Resultado = False
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)

        End Try

        Return _Resultado

    End Function
    ''' <summary>
    ''' Sends the packing list for the packing label in txtEtiquetaEmpaque. The warehouse comes from
    ''' the user's first UsuarioBodegaCompania row, not from txtIDBodega, so it must run before the
    ''' label box is cleared.
    ''' </summary>
    Private Sub ListaDeEmpaque()
        Dim _generarEtiqueta As New GeneraEtiqueta_Class
        Dim _db As New DBNew_Class
        Dim _intIDBodega As Long
        Dim _intIDCompania As Long
        Dim _strIDUsuario As String

        _intIDCompania = CLng(Session("Cia"))
        _strIDUsuario = Me.User.Identity.Name()
        _intIDBodega = CLng(_db.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & TextoSql(Me.User.Identity.Name()) & "'"))


        Call _generarEtiqueta.ListaDeEmpaque(_intIDBodega, _intIDCompania, _strIDUsuario, Me.txtEtiquetaEmpaque.Text, 1, 1)

        _db.Dispose()
        _generarEtiqueta = Nothing

    End Sub

    ''' <summary>
    ''' Logs a set movement. The set is loaded by key, copied into a TransConjunto, and stamped with
    ''' the time, user, role, quantity, transaction type 66, the stock row's document keys and the
    ''' packing label as container. The return value is True on every path.
    ''' </summary>
    Private Function AgregaTransConjunto(ByVal _IDConjunto As String,
            ByVal _Cantidad As Double, ByRef _registroSurtido As RegistroSurtido_Class) As Boolean

        Dim _Conjunto As New Conjunto_Class
        Dim _TransConjunto As New TransConjunto_Class

        _Conjunto.IDConjunto = _IDConjunto
        ' CopiaConjunto copies from this loaded set, so the key must be read first or the
        ' transaction carries an empty set.
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        _TransConjunto.CopiaConjunto(_Conjunto)
        _TransConjunto.FechaHora = Date.Now
        _TransConjunto.IDUsuario = Me.User.Identity.Name()
        _TransConjunto.IDTipoTransaccion = 66
        _TransConjunto.IDRol = CInt(Session("Rol"))
        _TransConjunto.Cantidad = _Cantidad
        _TransConjunto.IDDocumentoSalida = _registroSurtido.IDDocumentoSalida
        _TransConjunto.IDDetalleSalida = CInt(_registroSurtido.IDDetalleSalida)
        _TransConjunto.IDSubdetalleSalida = CInt(_registroSurtido.IDSubDetalleSalida)
        _TransConjunto.IDContenedor = CStr(txtEtiquetaEmpaque.Text)

        _TransConjunto.Agrega()

        _Conjunto = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Accepts the typed packing label only if it exists for the warehouse and is not bound
    ''' elsewhere. The first stock row that uses it as master label must be in state 3 and belong to
    ''' the selected document; a label with no stock rows yet also passes. Any failure is shown with
    ''' DisplayError and returns False.
    ''' </summary>
    Private Function RevisaEtiquetaEmpaque() As Boolean

        Dim _db As New DBNew_Class
        Dim _strMsg As String
        Dim _strSQL As String

        RevisaEtiquetaEmpaque = False

        ' CLng throws on a non-numeric warehouse box; CerrarEmpaque catches that and reports it.
        _strSQL = "  SELECT EtiquetaEmpaque FROM EtiquetaEmpaque(NOLOCK)" & _
        " WHERE IDBodega = " & CStr(CLng(Me.txtIDBodega.Text)) & _
        " AND EtiquetaEmpaque='" & TextoSql(txtEtiquetaEmpaque.Text) & "'"

        ' Both sides are trimmed, so padding in the typed label or in the stored value does not
        ' cause a rejection.
        If CStr(Me.txtEtiquetaEmpaque.Text).Trim = _db.ObtienePrimerDato(_strSQL).Trim Then
            'Valida que no se encuentra cerrada la etiqueta de empaque

            _strSQL = "  SELECT IDDocumentoSalida+'|'+Cast(IDEstadoRegistroSurtido As VarChar(4)) FROM RegistroSurtido(NOLOCK)" & _
            " WHERE EtiquetaMaestra='" & TextoSql(CStr(Me.txtEtiquetaEmpaque.Text).Trim) & "'"

            Dim strResultado As String
            strResultado = _db.ObtienePrimerDato(_strSQL)

            If strResultado.Trim <> "" Then

                '0 = Doctosalida
                '1 = EstadoRegistroSurtido
                Dim lista As Object

                lista = strResultado.Split("|")
                strResultado = lista(0)

                ' State 3 on another document gives an "already in document" message. Any state
                ' other than 3 is reported as a closed label.
                If CInt(lista(1)) = 3 Then
                    If CStr(Me.ddlIDDocumentoSalida.SelectedValue) <> strResultado Then
                        _strMsg = "La etiqueta de empaque " & CStr(Me.txtEtiquetaEmpaque.Text).Trim & " ya se encuentra en el documento de salida " & strResultado.Trim
                    End If
                Else
                    _strMsg = "La etiqueta de empaque se encuentra cerrada"
                End If
            End If
        Else
            _strMsg = "La etiqueta de empaque " & CStr(Me.txtEtiquetaEmpaque.Text).Trim & " no existe para la bodega " & CStr(Me.txtIDBodega.Text)
        End If

        If _strMsg <> Nothing Then
            Call Common_Class.DisplayError(Me, _strMsg)
        Else
            RevisaEtiquetaEmpaque = True
        End If

        _db.Dispose()
        _db = Nothing


    End Function

    ''' <summary>
    ''' Builds a SQL IN list from the comma-separated master labels typed in txtEtiquetaMaestra.
    ''' Apostrophes are stripped and each item is trimmed and quoted, so "A1, B2" becomes 'A1','B2'.
    ''' A single item is quoted whole, without trimming, and empty input becomes ''.
    ''' </summary>
    Private Function FiltroEtiquetasMaestras() As String
        Dim _Cadena As String = ""
        Dim _IDsEtiquetas As String = Me.txtEtiquetaMaestra.Text.Replace("'", "")

        If Not _IDsEtiquetas = Nothing Then
            Dim _Elementos As Array = _IDsEtiquetas.Split(",")
            If _Elementos.Length > 0 Then
                For _Contador As Integer = 0 To _Elementos.Length - 1
                    _Cadena &= "'" & _Elementos(_Contador).ToString.Trim & "'"

                    If _Contador < _Elementos.Length - 1 Then
                        _Cadena &= ","
                    End If
                Next

                ' Overrides the loop result for one element, so a lone label keeps any surrounding
                ' spaces.
                If _Elementos.Length = 1 Then
                    _Cadena = "'" & _IDsEtiquetas & "'"
                End If
            End If
        End If

        If _Cadena = Nothing Then _Cadena = "''"

        Return _Cadena
    End Function

    ''' <summary>
    ''' Splits part of a stock set into a new child set for packing. It returns False when the split
    ''' succeeds and True when ControlDivisionConjuntoEmpaque reports an error, so callers test with
    ''' Not. On success the origin set's task is copied onto the newest child set.
    ''' </summary>
    Private Function DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double) As Boolean
        With New DivisionConjunto_Class
            Dim _UsuarioCreacion As String = Me.User.Identity.Name
            Dim _IDRol As Integer = CInt(Session("Rol"))
            Dim _Observacion As String = "Division de pallet por Empaque."
            Dim _IDTipoTransaccion As Integer = 1
            Dim _RegistroIde As New DocumentoIngreso_Class
            ' Stays False unless the set, its receiving document and the receiving configuration
            ' all load, and that configuration has NuevoLoteArmadoIncompleto "SI".
            Dim _ConjuntoIncompleto As Boolean
            Dim _Conjunto As New Conjunto_Class
            Dim _ConjuntoTareaOrigen As New ConjuntoTarea_Class
            Dim _ConjuntoTareaNuevo As New ConjuntoTarea_Class
            Dim _ConfiguracionIngreso As New ConfiguracionIngreso_Class

            Dim _Instruccion As String
            Dim _ResultadoIDConjunto As String
            Dim _db As New DBNew_Class

            _Conjunto.IDConjunto = _IDConjunto
            _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

            If Not _Conjunto.Err Then
                _RegistroIde.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
                _RegistroIde.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
                If Not _RegistroIde.Err Then
                    _ConfiguracionIngreso.IDBodega = _RegistroIde.IDBodega
                    _ConfiguracionIngreso.IDCompania = _RegistroIde.IDCompania
                    _ConfiguracionIngreso.IDTipoIngreso = _RegistroIde.IDTipoIngreso
                    _ConfiguracionIngreso.SeleccionaProceso()
                    If Not _ConfiguracionIngreso.Err Then

                        If _ConfiguracionIngreso.NuevoLoteArmadoIncompleto = "SI" Then
                            _ConjuntoIncompleto = True
                        End If
                    End If

                End If
            End If

            DividirConjunto = False

            ' Passes the set, user, quantity to split off, role, a fixed note, transaction type 1
            ' and the incomplete flag. The ByRef arguments are not changed here.
            .ControlDivisionConjuntoEmpaque(_IDConjunto,
                                  _UsuarioCreacion,
                                   _Cantidad,
                                   _IDRol,
                                    _Observacion,
                                    _IDTipoTransaccion,
                                    _ConjuntoIncompleto)


            If .Err Then
                DividirConjunto = True
                Call Common_Class.DisplayMsg(Me, "Empaque", .ErrorStr)
            Else
                _ConjuntoTareaOrigen.IDConjunto = _IDConjunto
                _ConjuntoTareaOrigen.SeleccionaProceso()

                If Not _ConjuntoTareaOrigen.Err Then
                    _ConjuntoTareaNuevo.Copia(_ConjuntoTareaOrigen)

                    ' ORDER BY IDConjunto DESC puts the highest child id first, and
                    ' ObtienePrimerDato takes that first value as the set just created.
                    ' EmpaqueProducto runs the same query to find it.
                    _Instruccion = "SELECT IDConjunto FROM Conjunto(NOLOCK)" & _
                    "WHERE ConjuntoOrigen ='" & TextoSql(_IDConjunto) & "' ORDER BY IDConjunto DESC"

                    _ResultadoIDConjunto = _db.ObtienePrimerDato(_Instruccion)
                    _ConjuntoTareaNuevo.IDConjunto = _ResultadoIDConjunto
                    _ConjuntoTareaNuevo.Agrega()

                Else
                    ' A failure to read the origin task is only shown; the function still returns
                    ' False, which callers read as a successful split.
                    Call Common_Class.DisplayMsg(Me, "Empaque", _ConjuntoTareaOrigen.ErrorStr)
                End If

            End If

            _RegistroIde = Nothing
            _Conjunto = Nothing
            _ConfiguracionIngreso = Nothing

        End With
    End Function

    ''' <summary>
    ''' Rebinds the grid for the new document, passing lblArregloProductos text as refreshGrid's
    ''' sort field argument. It then refreshes the destination, type and zone boxes and re-runs the
    ''' master label check.
    ''' </summary>
    Private Sub ddlIDDocumentoSalida_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlIDDocumentoSalida.SelectedIndexChanged
        refreshGrid(False, Me.lblArregloProductos.Text)
        LabelDestino()
        validaEtiquetaMaestra()
    End Sub



    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Fires while the footer binds, after the data items for the page exist, so the
                ' count is the number of rows on the current page.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString

        End Select
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, _
       ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) _
       Handles DGDatos.SortCommand

        ' Sort clicks toggle direction through lblSort: first click on a field sorts ASC, a second
        ' click on the same field sorts DESC and clears lblSort, and a third click sorts ASC
        ' again. The combo is reloaded on each sort.
        refreshGrid(True, e.SortExpression)

    End Sub

    ''' <summary>
    ''' Fills destination, exit type and zone for the selected document: two lookups on
    ''' DocumentoSalida, names through readIndex, and two destino-to-zona lookups. The zone queries
    ''' read txtIDDestino, so they must follow its assignment.
    ''' </summary>
    Private Sub LabelDestino()

        Dim _db As New DBNew_Class
        Dim _strSQL As String
        Dim _IdDestino As String
        Dim _IdTipoSalida As String

        _strSQL = "SELECT IDDESTINO FROM DOCUMENTOSALIDA(NOLOCK)" & _
         "WHERE IDDOCUMENTOSALIDA='" & TextoSql(Me.ddlIDDocumentoSalida.SelectedValue) & "'"
        _IdDestino = _db.ObtienePrimerDato(_strSQL)

        _strSQL = "SELECT IDTIPOSALIDA FROM DOCUMENTOSALIDA(NOLOCK)" & _
         "WHERE IDDOCUMENTOSALIDA='" & TextoSql(Me.ddlIDDocumentoSalida.SelectedValue) & "'"

        _IdTipoSalida = _db.ObtienePrimerDato(_strSQL)

        Me.txtIDDestino.Text = _IdDestino
        Me.txtNombreDestino.Text = Destino_Class.readIndex(_IdDestino)

        Me.txtIDTipoSalida.Text = _IdTipoSalida
        ' CLng needs a numeric exit type; an empty lookup result throws here.
        Me.txtNombreTipoSalida.Text = TipoSalida_Class.readIndex(CLng(_IdTipoSalida))

        Dim _sql As String = "select z.IDZona from destino d inner join zona z on d.IDZona = z.IDZona where iddestino = '" & TextoSql(Me.txtIDDestino.Text.Trim) & "'"
        Me.txtIDZona.Text = _db.ObtienePrimerDato(_sql)

        _sql = "select z.Nombre from destino d inner join zona z on d.IDZona = z.IDZona where iddestino = '" & TextoSql(Me.txtIDDestino.Text.Trim) & "'"
        Me.txtNombreZona.Text = _db.ObtienePrimerDato(_sql)

        _db.Dispose()
        _db = Nothing

    End Sub

    ''' <summary>
    ''' Grid path binding. It applies warehouse and company when given, toggles the sort, optionally
    ''' reloads the document combo, and binds the selected document's state-3 rows for the current
    ''' packing label and user. It also copies quantities into the edit boxes and clears the grid
    ''' when nothing comes back.
    ''' </summary>
    Private Sub refreshGrid(ByRef LlenaCombo As Boolean, Optional ByRef _CampoOrdena As String = Nothing)

        Dim _registroSurtido As New RegistroSurtido_Class
        Dim _DS As DataSet


        If txtIDBodega.Text <> Nothing Then
            _registroSurtido.IDBodega = CLng(Trim(txtIDBodega.Text))
        End If

        If txtIDCompania.Text <> Nothing Then
            _registroSurtido.IDCompania = CLng(Trim(txtIDCompania.Text))
        End If


        If _CampoOrdena <> Nothing Then
            _registroSurtido.CampoOrdena = _CampoOrdena

            ' Same field as last time switches to DESC and forgets it, so the next click on that
            ' field starts again at ASC.
            If _CampoOrdena = Me.lblSort.Text Then
                Me.lblSort.Text = Nothing
                _registroSurtido.TipoOrdena = "DESC"
            Else
                Me.lblSort.Text = _CampoOrdena
                _registroSurtido.TipoOrdena = "ASC"
            End If
        End If

        If LlenaCombo Then
            _registroSurtido.CargaComboDoctoSalida(Me.ddlIDDocumentoSalida)

        End If


        If Me.ddlIDDocumentoSalida.SelectedValue <> Nothing Then

            _registroSurtido.IDDocumentoSalida = CStr(Me.ddlIDDocumentoSalida.SelectedValue)
            ' State 3 is the state EmpaqueProducto gives rows placed on a packing label, so this
            ' shows what is on the open label for this document.
            _registroSurtido.IDEstadoRegistroSurtido = 3
            _registroSurtido.EtiquetaEmpaque = Me.txtEtiquetaEmpaque.Text.Trim
            _registroSurtido.IDUsuario = Me.User.Identity.Name()
            _DS = _registroSurtido.SeleccionaBuscaEmpacados()


            If _registroSurtido.Err Then
                Call Common_Class.DisplayError(Me, _registroSurtido.ErrorStr)
            Else
                DGDatos.DataSource = _DS

                Try
                    DGDatos.DataBind()
                    If DGDatos.Items.Count > 0 Then
                        ' Copies each row's picked quantity into its edit box, so CerrarEmpaque
                        ' sees no difference unless the user changes a box.
                        RecorreGrid()
                    End If

                    If LlenaCombo Then
                        LabelDestino()
                    End If

                Catch ex As Exception
                    ' A bind error, such as a page index past the new last page after the data
                    ' shrank, is retried from page 0 before the message is shown.
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Call Common_Class.DisplayError(Me, ex.Message)
                End Try
            End If
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If

        If DGDatos.Items.Count < 1 Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If

        ' The DataSet is disposed after binding, since the grid has already built its items from
        ' it.
        If _DS IsNot Nothing Then
            _DS.Dispose()
            _DS = Nothing
        End If

        _registroSurtido = Nothing

    End Sub


    ''' <summary>
    ''' Fills the document combo for the user and session company. An error hides the pack button;
    ''' otherwise the item whose value matches the warehouse id is selected.
    ''' </summary>
    Private Sub LlenaComboDoctoSalida()

        Dim _usuBodCia As New UsuarioBodegaCompania_Class

        _usuBodCia.IDUsuario = User.Identity.Name()
        _usuBodCia.IDCompania = CLng(Session("Cia"))

        Call _usuBodCia.CargaComboDB(Me.ddlIDDocumentoSalida)

        If _usuBodCia.Err Then
            Me.cmdEmpaque.Visible = False
            Call Common_Class.DisplayError(Me, _usuBodCia.ErrorStr)
        Else
            Me.cmdEmpaque.Visible = True
            Me.ddlIDDocumentoSalida.SelectedIndex = _
              Common_Class.BuscaEnCombo(Me.ddlIDDocumentoSalida, CStr(CLng(txtIDBodega.Text)))
        End If
        _usuBodCia = Nothing

    End Sub

    ''' <summary>
    ''' Takes the TextBox at index 1 of cell 22 in each row and seeds it with cell 10's quantity.
    ''' Both indexes must follow the grid's column layout.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim _UpCantidad As TextBox

        For _n As Long = 0 To DGDatos.Items.Count - 1
            _UpCantidad = CType(DGDatos.Items(CInt(_n)).Cells(22).Controls(1), TextBox)
            _UpCantidad.Text = CStr(DGDatos.Items(CInt(_n)).Cells(10).Text)
        Next

    End Sub

    ''' <summary>
    ''' Creates a new packing label folio and puts it in txtEtiquetaEmpaque. Passing False uses the
    ''' no-print variant. The warehouse comes from the user's first UsuarioBodegaCompania row, and
    ''' the label type is fixed at 1.
    ''' </summary>
    Private Sub GeneraEtiqueta(ByVal impresion As Boolean)

        Dim _generarEtiqueta As New GeneraEtiqueta_Class
        Dim _db As New DBNew_Class
        Dim _strIDUsuario As String
        Dim _lngIDCompania As Long
        Dim _lngIDBodega As Long
        Dim _lngIDTipoEtiqueta As Long

        _lngIDCompania = CLng(Session("Cia"))
        _strIDUsuario = CStr(User.Identity.Name())
        _lngIDBodega = CLng(_db.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & TextoSql(Me.User.Identity.Name()) & "'"))
        _lngIDTipoEtiqueta = 1

        If impresion = False Then
            Call _generarEtiqueta.EtiquetaEmpaqueNoImpresion(_lngIDBodega, _lngIDCompania, _strIDUsuario, Fix(_lngIDTipoEtiqueta))
            Me.txtEtiquetaEmpaque.Text = _generarEtiqueta.FolioEmpaque()
        Else
            Call _generarEtiqueta.EtiquetaEmpaque(_lngIDBodega, _lngIDCompania, _strIDUsuario, Fix(_lngIDTipoEtiqueta))
            Me.txtEtiquetaEmpaque.Text = _generarEtiqueta.FolioEmpaque()
        End If

        _db.Dispose()
        _generarEtiqueta = Nothing
    End Sub


    ''' <summary>
    ''' Generar una sola etiqueta
    ''' </summary>
    ''' <param name="impresion"></param>
    ''' <returns></returns>
    Private Function GeneraEtiquetaSingle(ByVal impresion As Boolean) As Boolean
        ' Creates one packing label folio and fills txtEtiquetaEmpaque. In the no-print branch it
        ' returns the result of EtiquetaEmpaqueNoImpresionmgh; in the print branch it returns
        ' False. AceptarCantProducto calls it with False and retries on False.
        Dim _regresa As Boolean = False
        Dim _generarEtiqueta As New GeneraEtiqueta_Class
        Dim _db As New DBNew_Class
        Dim _strIDUsuario As String
        Dim _lngIDCompania As Long
        Dim _lngIDBodega As Long
        Dim _lngIDTipoEtiqueta As Long

        _lngIDCompania = CLng(Session("Cia"))
        _strIDUsuario = CStr(User.Identity.Name())
        _lngIDBodega = CLng(_db.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & TextoSql(Me.User.Identity.Name()) & "'"))
        _lngIDTipoEtiqueta = 1

        If impresion = False Then
            _regresa = _generarEtiqueta.EtiquetaEmpaqueNoImpresionmgh(_lngIDBodega, _lngIDCompania, _strIDUsuario, Fix(_lngIDTipoEtiqueta))
            Me.txtEtiquetaEmpaque.Text = _generarEtiqueta.FolioEmpaque()
        Else
            Call _generarEtiqueta.EtiquetaEmpaque(_lngIDBodega, _lngIDCompania, _strIDUsuario, Fix(_lngIDTipoEtiqueta))
            Me.txtEtiquetaEmpaque.Text = _generarEtiqueta.FolioEmpaque()
        End If

        _db.Dispose()
        _generarEtiqueta = Nothing

        Return _regresa
    End Function

    Protected Sub cmdImprimeEtiquetas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimeEtiquetas.Click
        ' Requests a new folio without printing, through the no-print branch.
        GeneraEtiqueta(False)
    End Sub


#End Region
    ''' <summary>
    ''' Counts state-2 rows for the typed master label. Only when some remain does
    ''' validaEtiquetaMaestra reload the document combo and grid; otherwise the user is told nothing
    ''' is left to pack.
    ''' </summary>
    Protected Sub txtEtiquetaMaestra_TextChanged(sender As Object, e As EventArgs) Handles txtEtiquetaMaestra.TextChanged
        Try
            Dim db As New DBNew_Class
            If Me.txtEtiquetaMaestra.Text <> Nothing Then

                Dim _count = CInt(db.ObtienePrimerDato("select count(*) from registrosurtido where etiquetamaestra = '" & TextoSql(Me.txtEtiquetaMaestra.Text) & "' and idestadoregistrosurtido = 2"))
                If _count > 0 Then
                    validaEtiquetaMaestra()

                Else
                    Call Common_Class.DisplayMsg(Me, "Empaque", "No hay productos disponibles para empacar con esta EtiquetaMaestra.")
                End If

            End If

        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid-path view from the typed master labels. It loads the documents those
    ''' labels belong to, then destination, grid and printers. If the user already has a state-3 row
    ''' for the selected document, that label is treated as the open packing label and the selection
    ''' controls are locked.
    ''' </summary>
    Private Sub validaEtiquetaMaestra(Optional ByVal etiquetamaestra As String = Nothing)
        Dim db As New DBNew_Class
        Dim _LblReferencia As String
        Dim _RegSurtido As New RegistroSurtido_Class

        ' CLng throws on blank company or warehouse boxes; both callers wrap this call in Try.
        _RegSurtido.IDCompania = CLng(Me.txtIDCompania.Text.Trim())
        _RegSurtido.IDBodega = CLng(Me.txtIDBodega.Text.Trim())
        If Me.txtEtiquetaMaestra.Text <> Nothing Then
            ' Only set when master labels are typed, so an empty box leaves the document query
            ' unfiltered by label.
            _RegSurtido.ListaEtiquetaMaestra = FiltroEtiquetasMaestras()
        End If

        _RegSurtido.CargaComboDoctoSalidaEmpaque(Me.ddlIDDocumentoSalida)

        If Me.ddlIDDocumentoSalida.Items.Count > 0 Then
            LabelDestino()
            refreshGrid(False)


            CargaComboImpresora()

            If Me.ddlIDImpresora.Items.Count > 0 Then
                ' Preselects the printer assigned to the user in usuarioimpresora by matching its
                ' name against the combo values.
                Me.ddlIDImpresora.SelectedValue = db.ObtienePrimerDato("select i.nombre from impresora i inner join usuarioimpresora ui on i.IDImpresora = ui.IDImpresora where ui.IDUsuario = '" & TextoSql(Me.User.Identity.Name) & "'")

            End If

            If Me.DGDatos.Items.Count > 0 Then
                _LblReferencia = "select EtiquetaMaestra from RegistroSurtido where IDEstadoRegistroSurtido = 3 and idusuario = '" & TextoSql(Me.User.Identity.Name) & "' and iddocumentosalida = '" & TextoSql(Me.ddlIDDocumentoSalida.SelectedValue) & "'"
                ' The first matching master label becomes the open packing label, which is how an
                ' unfinished box is resumed after a reload.
                Me.txtEtiquetaEmpaque.Text = db.ObtienePrimerDato(_LblReferencia)
                If Me.txtEtiquetaEmpaque.Text <> Nothing Then
                    Me.txtEtiquetaMaestra.Enabled = True

                    Me.cmdTipoContenedor.Visible = False
                    Me.txtIDTipoContenedor.Enabled = False
                    Me.cmdEtiqMaestra.Visible = False
                    Me.ddlIDDocumentoSalida.Enabled = False
                    Me.txtIDBodega.Enabled = False
                    Me.cmdBodega.Visible = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same check as txtEtiquetaMaestra_TextChanged, fired from the button instead of the text
    ''' change.
    ''' </summary>
    Protected Sub cmdEtiqMaestra_Click(sender As Object, e As EventArgs) Handles cmdEtiqMaestra.ServerClick
        Try
            Dim db As New DBNew_Class

            If Me.txtEtiquetaMaestra.Text <> Nothing Then
                Dim _count = CInt(db.ObtienePrimerDato("select count(*) from registrosurtido where etiquetamaestra = '" & TextoSql(Me.txtEtiquetaMaestra.Text) & "' and idestadoregistrosurtido = 2"))
                If _count > 0 Then
                    validaEtiquetaMaestra()
                Else
                    Call Common_Class.DisplayMsg(Me, "Empaque", "No hay productos disponibles para empacar con esta EtiquetaMaestra.")
                End If
            End If

        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs after each box is printed. It clears the packing label and grid, then counts state-2
    ''' rows left under the saved master labels. When none remain, every scanning control is reset
    ''' and the saved label, list, warehouse, company, destination, detail and shipment variables
    ''' are deleted; otherwise the list and shipment stay so packing can continue.
    ''' </summary>
    Private Sub limpiaControles()
        Dim db As New DBNew_Class
        Dim strCadena As String

        Me.txtEtiquetaEmpaque.Text = Nothing
        Dim _Variables As New VariablesPC_Class
        Dim _EtiquetaMaestra As String = Nothing
        Me.txtIDBodega.Enabled = True
        Me.cmdBodega.Visible = True
        DGDatos.DataSource = Nothing
        DGDatos.DataBind()

        Try
            _EtiquetaMaestra = creaArregloEtiquetaMaestra()
            ' Uses the saved list, so it sees every scanned master label, not only the one in the
            ' box.
            strCadena = "select count(*) from registrosurtido where etiquetamaestra in (" & _EtiquetaMaestra & ") and idestadoregistrosurtido = 2"

            Dim intCount As Integer = CInt(db.ObtienePrimerDato(strCadena))
            If intCount = 0 Then
                Me.txtEtiquetaMaestraEscaneo.Enabled = True
                Me.txtEtiquetaMaestra.Text = Nothing
                Me.txtEtiquetaMaestra.Enabled = True
                Me.ListBox1.Items.Clear()

                Me.cmdTipoContenedor.Visible = True
                Me.txtIDTipoContenedor.Text = Nothing
                Me.txtIDTipoContenedor.Enabled = True
                Me.txtIDEmbarque.Text = Nothing
                Me.dpDestinos.Items.Clear()
                Me.dpDestinos.DataSource = Nothing
                Me.dpDestinos.DataBind()
                Me.cmdEtiqMaestraEscaneo.Visible = True

                ' TipoAgrupacion and IDTipoSalida2 are not deleted here. cmdEmpaque deletes them
                ' when it finds nothing left to pack.
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaEmpaque")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaMaestraLista")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDBodega")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDCompania")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDetalleEmbarque")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDEmbarque")

                Call Common_Class.DisplayMsg(Me, "Empaque", "Se termino el producto para empacar con esta(s) EtiquetaMastra(s) (" & _EtiquetaMaestra & ").")
            End If
            db = Nothing
        Catch ex As Exception
        Finally
            db = Nothing
            _Variables = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Handles a product entry. Checks run in a set order: master labels scanned, destination
    ''' chosen, container type given, and the saved destination equal to the selected one. The
    ''' container-type rule is then checked, the product is packed, and the page reloads from saved
    ''' state.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(sender As Object, e As EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim _EtiquetaMaestra As String = Nothing
        Dim _IDDestino As String = Nothing
        Dim _Variables As New VariablesPC_Class


        Try
            _IDDestino = _Variables.ObtieneValor(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino")

            If Me.ListBox1.Items.Count = 0 Then
                Call Common_Class.DisplayMsg(Me, "Empaque", "Indique la EtiquetaMaestra.")
            ElseIf Me.dpDestinos.SelectedValue = Nothing Then
                Call Common_Class.DisplayMsg(Me, "Empaque", "No hay destinos disponibles.")
            ElseIf Me.txtIDTipoContenedor.Text = Nothing Then
                Call Common_Class.DisplayMsg(Me, "Empaque", "Indique el Tipo Origen.")
            ElseIf _IDDestino <> Me.dpDestinos.SelectedValue Then
                Call Common_Class.DisplayMsg(Me, "Empaque", "Debe cerrar la caja antes de poder empacar para el presente Destino")
                Me.dpDestinos.Enabled = True
            Else
                ' RecorreGrid2 in IDTipoContenedor mode rejects a type-1 container only for exit
                ' type 4 when rows with larger container types exist; _MsgError holds the reason.
                If Not (RecorreGrid2("IDTipoContenedor")) Then
                    Call Common_Class.DisplayMsg(Me, "Empaque", _MsgError)
                Else
                    Dim _strDestino As String = Me.dpDestinos.SelectedValue

                    If Not (AceptarCantProducto()) Then
                        Call Common_Class.DisplayMsg(Me, "Empaque", _MsgError)
                        Me.txtIDProducto.Text = Nothing
                        Me.txtIDProducto.Focus()
                    Else
                        _EtiquetaMaestra = creaArregloEtiquetaMaestra()

                        refreshGrid2(_EtiquetaMaestra, Me.dpDestinos.SelectedValue)

                        ' Exit types 1 and 3 keep the container type editable between products.
                        If Me.lblIDTipoSalida.Text = "1" Or Me.lblIDTipoSalida.Text = "3" Then
                            Me.cmdTipoContenedor.Visible = True
                            Me.txtNombreTipoContenedor.Enabled = True
                            Me.txtIDTipoContenedor.Enabled = True
                        End If

                        Me.txtIDProducto.Text = Nothing

                        ' Clears IDTipoContenedor on the rows still in state 2, so the container
                        ' check that follows counts only rows already packed.
                        ActualizaRegistrosurtido()

                        Call RecorreGrid2("IDTipoContenedor")

                        Me.txtIDProducto.Focus()
                    End If

                    Me.dpDestinos.Enabled = False
                    Me.txtIDProducto.Focus()
                End If

                ' Runs after any outcome of the checks past the first four guards, so the list,
                ' destinations and grid are rebuilt from the saved variables.
                cargaDatosIniciales()
            End If

        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True when the shipment still has rows in state 2 or 3 whose master or packing label is in
    ''' the saved list. cmdEmpaque uses it to choose between closing a box and ending the session.
    ''' </summary>
    Private Function ValidaProductoPendiente() As Boolean
        Dim blnResultado As Boolean = False
        Dim strSQl As String
        Dim _db As New DBNew_Class
        Dim _strEtiquetaMaestra As String = Nothing

        Try
            _strEtiquetaMaestra = creaArregloEtiquetaMaestra()

            ' Matching on EtiquetaEmpaque too keeps rows already moved onto a packing label, whose
            ' original master label now sits in that column.
            strSQl = "SELECT COUNT(*) FROM RegistroSurtido WHERE IDEmbarque = '" & TextoSql(Me.txtIDEmbarque.Text.Trim) & "' AND IDEstadoRegistroSurtido in(2,3)"
            strSQl &= " AND (EtiquetaMaestra in(" & _strEtiquetaMaestra & ") OR EtiquetaEmpaque in(" & _strEtiquetaMaestra & "))"

            If CInt(_db.ObtienePrimerDato(strSQl)) > 0 Then
                blnResultado = True
            Else
                blnResultado = False
            End If
        Catch ex As Exception
            blnResultado = False
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)
        End Try
        Return blnResultado
    End Function

    ''' <summary>
    ''' Sets IDTipoContenedor to NULL on the shipment's state-2 rows under the saved master labels
    ''' for the company. It returns True when the update runs without an exception.
    ''' </summary>
    Private Function ActualizaRegistrosurtido() As Boolean
        Dim blnResultado As Boolean = False
        Dim strSQL As String = Nothing
        Dim _db As New DBNew_Class
        Dim _strEtiquetaMaestra As String = Nothing

        Try
            _strEtiquetaMaestra = creaArregloEtiquetaMaestra()

            strSQL = "Update RegistroSurtido Set IDTipoContenedor = NULL Where IDEmbarque = '" & TextoSql(Me.txtIDEmbarque.Text.Trim) & "'"
            strSQL &= " and EtiquetaMaestra in (" & _strEtiquetaMaestra & ") and IDEstadoRegistroSurtido = 2 and IDCompania = '" & TextoSql(Me.txtIDCompania.Text.Trim) & "'"
            _db.EjecutaQuery(strSQL)

            blnResultado = True
        Catch ex As Exception
            blnResultado = False
            Call Common_Class.DisplayMsg(Me, "Empaque", "Error al actualizar RegistroSurtido: " & ex.Message)
        Finally
            _db = Nothing
        End Try
        Return blnResultado
    End Function
    ''' <summary>
    ''' Starts as True and only the IDTipoContenedor mode can turn it False. Rows come from
    ''' SeleccionaMultipleEmpaqueConjuntos for the saved labels and selected destination. IDConjunto
    ''' mode writes each row's container type onto its set. IDTipoContenedor mode counts type-1 rows
    ''' against larger types and enforces the rule for a typed type of 1.
    ''' </summary>
    Private Function RecorreGrid2(ByVal TipoDato As String) As Boolean
        RecorreGrid2 = True
        Dim _NumCajas As Long = CLng(DGDatos.Items.Count)
        Dim _arreglos As Array
        Dim _ds As DataSet = Nothing
        Dim _regSurtido As New RegistroSurtido_Class
        Dim _strEtiquetaMaestra As String = Nothing
        Dim _rT1 As Integer = 0
        Dim _rTmasD1 As Integer = 0
        Dim _db As New DBNew_Class
        Dim _tipoSalida As Integer = 0

        Try

            _strEtiquetaMaestra = creaArregloEtiquetaMaestra()

            If _strEtiquetaMaestra <> Nothing Then
                _ds = _regSurtido.SeleccionaMultipleEmpaqueConjuntos(_strEtiquetaMaestra, Me.dpDestinos.SelectedValue)

                ' With no rows nothing is checked, and the result stays True.
                If _ds.Tables(0).Rows.Count > 0 Then

                    _tipoSalida = ObtieneTipoSalida()
                    Select Case TipoDato

                        Case "IDConjunto"

                            Dim updateToDB As String
                            For Each row As DataRow In _ds.Tables(0).Rows
                                ' Rows with container type 0 or an empty set id are skipped.
                                If CInt(row!IDTC) <> Nothing And row!IDConjunto <> Nothing Then
                                    updateToDB = "update conjunto set IDTipoContenedor = '" & CInt(row!IDTC) & "' where IDConjunto = '" & TextoSql(row!IDConjunto) & "'"
                                    _db.EjecutaQuery(updateToDB)
                                End If
                            Next

                        Case "IDTipoContenedor"
                            For Each row As DataRow In _ds.Tables(0).Rows

                                ' Example: container types {1, 2, 2} give one type-1 row and two
                                ' larger ones.
                                If CInt(row!IDTC) = 1 Then
                                    _rT1 += 1
                                ElseIf CInt(row!IDTC) > 1 Then
                                    _rTmasD1 += 1
                                End If

                            Next

                            Dim _total As Integer = 0
                            _total = _rT1 + _rTmasD1

                            ' Val turns a blank box into 0 instead of throwing. With exit type 4,
                            ' larger-type rows present and a typed 1, the entry is refused; for
                            ' other exit types other than 1 it is allowed.
                            If _rTmasD1 > 0 And CInt(Val(Me.txtIDTipoContenedor.Text)) = 1 And Not _tipoSalida = 1 Then
                                If _tipoSalida = 4 Then
                                    _MsgError = "No puede agregar un IDTipoContenedor diferente."
                                    RecorreGrid2 = False
                                Else
                                    RecorreGrid2 = True
                                End If
                            ElseIf _rT1 > 0 And CInt(Val(Me.txtIDTipoContenedor.Text)) = 1 And Not _tipoSalida = 1 Then
                                Me.txtIDTipoContenedor.Enabled = False
                                Me.txtNombreTipoContenedor.Enabled = False
                                Me.cmdTipoContenedor.Visible = False
                            End If
                    End Select

                    ' Exit types 1 and 3 always reopen the container inputs, overriding the lock
                    ' just applied.
                    If _tipoSalida = "1" Or _tipoSalida = "3" Then
                        Me.cmdTipoContenedor.Visible = True
                        Me.txtNombreTipoContenedor.Enabled = True
                        Me.txtIDTipoContenedor.Enabled = True
                    End If

                End If

            End If

        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", "Error al recorrer Grid: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Saves the selected printer as the user's Impresora variable, adding it when no row exists
    ''' and updating it otherwise. Errors are ignored.
    ''' </summary>
    Private Sub CargaImpresoraUsuario()

        Dim db As New DBNew_Class
        Dim _Variables As New VariablesPC_Class
        Dim _strVariable As String = Nothing

        Try
            _strVariable = "select count(*) from variablespc where idusuario = '" & TextoSql(User.Identity.Name) & "' and NombreVariable = '/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.Impresora'"
            If CInt(db.ObtienePrimerDato(_strVariable)) = 0 Then
                _Variables.Agrega(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.Impresora", ddlIDImpresora.SelectedValue)
            Else
                _Variables.Modifica(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.Impresora", ddlIDImpresora.SelectedValue)
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes the open box. While the saved labels still have rows in state 2 or 3, it checks the
    ''' label, weighs when required, moves the label's rows to their final state, prints and resets
    ''' for the next box, then checks whether the shipment detail is ready to close. With nothing
    ''' left, it deletes all saved variables and reloads the page empty.
    ''' </summary>
    Private Sub cmdEmpaque_ServerClick(sender As Object, e As EventArgs) Handles cmdEmpaque.ServerClick
        Dim _db As New DBNew_Class
        Dim _Variables As New VariablesPC_Class
        Dim _dest As New Destino_Class
        Dim _IDEmbarque As String
        Dim _IDDestino As String = Nothing
        Dim _IDDetalleEmbarque As String

        Try
            ' The shipment, destination and detail are read once, before printing, which can
            ' change or delete some of these variables.
            _IDEmbarque = _Variables.ObtieneValor(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDEmbarque")
            _IDDestino = _Variables.ObtieneValor(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino")
            _IDDetalleEmbarque = _Variables.ObtieneValor(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDetalleEmbarque")

            If ValidaProductoPendiente() Then

                If txtEtiquetaEmpaque.Text.Trim = Nothing Then
                    Call Common_Class.DisplayMsg(Me, "Empaque", "No se ha creado una EtiquetaEmpaque.")
                    Exit Sub
                End If

                ' A label that already has a history row with a box number above 0 has been closed
                ' and is not closed again.
                If ValidaExisteEECerrada() Then

                    Dim _intFlag As Boolean = True

                    ' Only one subproject name requires a scale reading before closing; for any
                    ' other company the flag stays True and weighing is skipped.
                    If Common_Class.ObtieneSubProyecto(CStr(Session("Cia"))) = "DalnoDex" Then
                        _intFlag = False
                        If obtienePeso() Then

                            Dim strRutaArchivo = lblPesoValores.Text
                            Dim objArregloDatos
                            Dim strDato As String = Nothing
                            Dim strBascula As String = Nothing
                            Dim strValor As String = Nothing
                            Dim strUsuario As String = Nothing

                            ' The loop body is empty, so strDato ends holding the file's last
                            ' line, and an empty file leaves it Nothing.
                            For Each strDato In File.ReadAllLines(strRutaArchivo)
                            Next
                            If strDato <> Nothing Then
                                ' At least four comma fields are needed: scale name, user, time
                                ' text and weight. For "B1,u,t,12.5" the weight is 12.5 and the
                                ' scale name is B1.
                                objArregloDatos = strDato.Split(",")
                                If UBound(objArregloDatos) >= 3 Then
                                    strBascula = CStr(objArregloDatos(0)).ToString
                                    strUsuario = CStr(objArregloDatos(1)).ToString
                                    Dim strFecha = CStr(objArregloDatos(2)).ToString
                                    strValor = CStr(objArregloDatos(3)).ToString
                                    If Not IsNumeric(strValor) Then
                                        Call Common_Class.DisplayMsg(Me, "Empaque", "Peso no valido.")
                                        _intFlag = False
                                    Else
                                        Dim _bolActualizaPeso As Boolean = False
                                        ' RegistraPesoCero on the scale decides zero weights. "SI"
                                        ' accepts any numeric weight; any other value needs a
                                        ' weight above 0; no value at all stops the close.
                                        Dim strRegistraPesoCero As String = _db.ObtienePrimerDato("select RegistraPesoCero from bascula where nombre = '" & TextoSql(strBascula) & "'")
                                        If Not strRegistraPesoCero = Nothing Then
                                            If strRegistraPesoCero = "SI" Then
                                                _bolActualizaPeso = True
                                            Else
                                                If CDbl(strValor) > 0 Then
                                                    _bolActualizaPeso = True
                                                Else
                                                    _bolActualizaPeso = False
                                                    Call Common_Class.DisplayMsg(Me, "Empaque", "La configuracion actual no permite registrar pesos igual a 0, valide la configuracion de la bascula.")
                                                End If
                                            End If
                                            If _bolActualizaPeso Then
                                                Dim strActualizaPeso As String = "UPDATE EtiquetaEmpaque set Peso = '" & TextoSql(strValor) & "'"
                                                strActualizaPeso &= " WHERE EtiquetaEmpaque = '" & TextoSql(txtEtiquetaEmpaque.Text) & "'"
                                                ' The weight is stored before the reading is
                                                ' archived. If archiving fails the flag stays False
                                                ' and the rows are not closed, but the weight update
                                                ' has already run.
                                                _db.EjecutaQuery(strActualizaPeso)
                                                If respaldaArchivosBascula() Then
                                                    _intFlag = True
                                                End If

                                            End If
                                        Else
                                            _intFlag = False
                                            Call Common_Class.DisplayMsg(Me, "Empaque", "No se puedo obtener la configuracion de la bascula.")
                                        End If


                                    End If
                                Else
                                    Call Common_Class.DisplayMsg(Me, "Empaque", "No hay datos suficientes para tomar el peso del empaque.")
                                End If
                            End If
                        Else
                            Call Common_Class.DisplayMsg(Me, "Empaque", "No hay peso disponible")
                        End If
                    End If

                    If _intFlag Then
                        Dim _DetEmb As New DetalleEmbarque_Class
                        ' Nothing assigned to an Integer is 0. The value is set below before it is
                        ' used.
                        Dim _intEstadoSurtido As Integer = Nothing
                        Dim _regSurtidoUp As New RegistroSurtido_Class

                        _DetEmb.IDEmbarque = CStr(txtIDEmbarque.Text)
                        _DetEmb.IDDetalleEmbarque = CLng(lblIDDetalleEmbarque.Text.Trim)

                        ' The detail comes from lblIDDetalleEmbarque, which EmpaqueProducto or the
                        ' restored IDDetalleEmbarque variable fills.
                        _DetEmb.SeleccionaProceso()

                        If Not _DetEmb.Err Then
                            ' A truck-loading detail moves the rows to 5, any other detail to 7.
                            If _DetEmb.CargaCamion = "SI" Then
                                _intEstadoSurtido = 5
                            Else
                                _intEstadoSurtido = 7
                            End If

                            _regSurtidoUp.EtiquetaMaestra = CStr(Me.txtEtiquetaEmpaque.Text)
                            _regSurtidoUp.IDEstadoRegistroSurtido = _intEstadoSurtido

                            ' Changes the state of every stock row whose master label is the
                            ' packing label, in one update keyed by label.
                            _regSurtidoUp.Modifica(RegistroSurtido_Class.TipoModificacion.EstadoRegistroSurtidoXEtiqueta)

                            If Not _regSurtidoUp.Err Then
                                ' generarEtiquetaEmpaque2 itself calls limpiaControles, which may
                                ' already have cleared the label box and the saved variables
                                ' before this block runs.
                                If generarEtiquetaEmpaque2(Me.txtEtiquetaEmpaque.Text) Then
                                    If Me.dpDestinos.SelectedValue <> _IDDestino Then
                                        ' Saves the destination shown in the combo when it differs
                                        ' from the one read at the start.
                                        _Variables.Modifica(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino", Me.dpDestinos.SelectedValue)
                                    End If

                                    Me.dpDestinos.Enabled = True

                                    Dim _EtiquetaMaestra As String = Nothing

                                    _EtiquetaMaestra = creaArregloEtiquetaMaestra()

                                    Call _dest.CargaDestinosEmpaque(dpDestinos, _EtiquetaMaestra)


                                    ' When limpiaControles deleted the list because nothing was
                                    ' left, the list is empty and this reset is skipped.
                                    If _EtiquetaMaestra <> Nothing Then
                                        ' Writes each packed row's container type onto its stock
                                        ' set.
                                        Call RecorreGrid2("IDConjunto")

                                        Me.cmdTipoContenedor.Visible = True
                                        Me.txtIDTipoContenedor.Enabled = True
                                        Me.txtNombreTipoContenedor.Enabled = True
                                        Me.txtIDTipoContenedor.Text = Nothing
                                        Me.txtNombreTipoContenedor.Text = Nothing
                                        Me.txtEtiquetaEmpaque.Text = Nothing

                                        _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaEmpaque")
                                        _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDetalleEmbarque")


                                        refreshGrid2(_EtiquetaMaestra, Me.dpDestinos.SelectedValue)
                                    End If
                                End If

                                ' Uses the detail read before printing, since the
                                ' IDDetalleEmbarque variable may have been deleted above.
                                If ValidaListoCierre(_IDEmbarque, CInt(_IDDetalleEmbarque)) Then
                                    Call Common_Class.DisplayMsg(Me, "Empaque", "Empaque realizado correctamente.")
                                Else
                                    Call Common_Class.DisplayMsg(Me, "Empaque", _MsgError)
                                End If


                            Else
                                Call Common_Class.DisplayMsg(Me, "Empaque", _regSurtidoUp.ErrorStr)
                            End If

                        Else
                            Call Common_Class.DisplayMsg(Me, "Empaque", _DetEmb.ErrorStr)
                        End If

                    End If

                    ' Rebuilds the page from whatever saved variables remain after the close.
                    cargaDatosIniciales()

                Else
                    Call Common_Class.DisplayMsg(Me, "Empaque", "La Etiqueta ya ha sido cerrada")
                End If

            Else
                Call Common_Class.DisplayMsg(Me, "Empaque", "No hay mas producto por empacar.")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaEmpaque")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaMaestraLista")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDBodega")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDCompania")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDEmbarque")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDTipoSalida2")
                _Variables.Elimina(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion")
                ' Reloads the page as a first visit, so Page_Load starts from empty saved state.
                Response.Redirect("/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx")
            End If

        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)
        Finally
            _db = Nothing
            _Variables = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' True when no history row with a box number above 0 exists for the label. The close writes
    ''' that history with box 1 or more, while creating a label writes box 0, so only closed labels
    ''' fail this check.
    ''' </summary>
    Private Function ValidaExisteEECerrada() As Boolean
        Dim db As New DBNew_Class
        Dim _Bandera As Boolean = False

        If CInt(db.ObtienePrimerDato("Select Count(EtiquetaEmpaque) From HistEtiquetaEmpaque Where EtiquetaEmpaque='" + TextoSql(Me.txtEtiquetaEmpaque.Text.Trim) + "' and caja>0")) >= 1 Then
            _Bandera = False
        Else
            _Bandera = True
        End If


        Return _Bandera

    End Function

    ''' <summary>
    ''' Returns the exit type of the first state-2 stock row of the shipment found through the join
    ''' to DocumentoSalida, or 0 on any error.
    ''' </summary>
    Private Function validaTipoSalida() As Integer
        Dim intRegresa As Integer = 0
        Dim strSQL As String = Nothing
        Dim _db As New DBNew_Class

        Try

            strSQL = "SELECT  TOP 1 DS.IDTipoSalida FROM registrosurtido RS" & vbCrLf
            strSQL &= " INNER JOIN DocumentoSalida DS ON RS.IDDocumentoSalida = DS.IDDocumentoSalida" & vbCrLf
            strSQL &= vbTab & " AND RS.IDCompania = DS.IDCompania AND RS.IDBodega = DS.IDBodega" & vbCrLf
            strSQL &= " WHERE RS.IDEmbarque = '" & TextoSql(Me.txtIDEmbarque.Text.Trim) & "' AND IDEstadoRegistroSurtido = 2" & vbCrLf
            intRegresa = CInt(_db.ObtienePrimerDato(strSQL))
        Catch ex As Exception
            intRegresa = 0
        Finally
            _db = Nothing
        End Try

        Return intRegresa
    End Function

    ''' <summary>
    ''' Reads "code" or "qty*code" from txtIDProducto and checks company rules and the product. It
    ''' then makes sure a packing label exists, creating one with up to four attempts, and hands the
    ''' product to EmpaqueProducto. Any failure text ends in _MsgError and gives False.
    ''' </summary>
    Private Function AceptarCantProducto() As Boolean
        'Se separa el codigo de barras, y la cantidad para pedir 
        'Se busca un RegistroSurtido dentro del Documento de Salida
        'seleccionado para comparar la cantidad empacada
        'Se genera una etiqueta de empaque si es que no existe una
        'para la cantidad que se a empacar y se obtiene la que esta por vaciar
        'para poder empacarla
        Dim blnResultado As Boolean = False
        Dim _RegSurtido As New RegistroSurtido_Class
        Dim _db As New DBNew_Class
        Dim _Cantidad As String
        Dim _IDProducto As String
        Dim _strMensaje As String
        Dim _EtiquetaMaestra As String
        Dim _IDTipoSalida As String = Nothing
        Dim _Variables As New VariablesPC_Class
        Dim _Conf As New ConfiguracionCompania_Class
        Dim _producto As New Producto_Class
        Dim strNuevoIDProducto As String = Nothing
        Dim flagGeneraEtiqueta As Integer = 0
        Dim blGeneraEtiqueta As Boolean = False

        Dim _ObjProd As Object
        Dim _intElementos As Integer
        _ObjProd = txtIDProducto.Text.Split("*")
        ' UBound of the "*" split: "5*ABC" gives 1, so qty 5 and code ABC; "ABC" gives 0, so qty
        ' 1. "2*3*X" uses only the first two parts.
        _intElementos = UBound(_ObjProd)
        ' The grouping type, Observacion or IDDestino, chosen when the first master label was
        ' scanned; it decides whether the product check groups by observation or destination.
        _IDTipoSalida = _Variables.ObtieneValor(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion")

        If _intElementos = 0 Then
            _Cantidad = "1"
            _IDProducto = CStr(_ObjProd(0))
        Else


            _Conf.IDCompania = CLng(Session("Cia"))

            _Conf.SeleccionaProceso()

            If Not _Conf.Err Then

                _Cantidad = CStr(_ObjProd(0))
                _IDProducto = CStr(_ObjProd(1))


                If IsNumeric(_Cantidad) Then

                    ' Company rules apply only to the "qty*code" form. With multiple packing off,
                    ' any quantity above 1 is refused; with fractions off, "2.5" is refused. The
                    ' second message overwrites the first.
                    If _Conf.MultipleEmpaque = "NO" And CDbl(_Cantidad) > 1 Then
                        _strMensaje = "La compania no tiene permiso para Multiple Empaque"
                    End If

                    If _Conf.EmpacaFraccion = "NO" And _ValidaDecimal(_Cantidad) Then
                        _strMensaje = "La compania no tiene permiso para empacar fracciones"
                    End If

                Else
                    _strMensaje = "La cantidad debe ser numerica."
                End If
            Else
                _strMensaje = _Conf.ErrorStr
            End If

        End If

        ' When the company configuration fails, _IDProducto stays Nothing and the configuration
        ' error is kept as the message.
        If _IDProducto <> Nothing And _strMensaje = Nothing Then


            If IsNumeric(_Cantidad) Then
                If CDbl(_Cantidad) > 0 Then
                    'Validar para que solo se pueda empacar ese producto 
                    'las veces que estan incluidas en el conjunto. 

                    If _producto.ValidaProducto(CLng(Session("Cia")), _IDProducto, strNuevoIDProducto, False) Then
                        ' ValidaProducto may return the product's own id for a scanned code. From
                        ' here on the code works with that id.
                        If strNuevoIDProducto <> Nothing Then
                            'DISTRIBUYE PRODUCTO
                            _IDProducto = strNuevoIDProducto
                        End If

                        _EtiquetaMaestra = creaArregloEtiquetaMaestra()
                        ' ValidaProductoEmpaque returns SQL text, and a count above 0 means the
                        ' product is still to pack under the saved labels for the selected
                        ' destination.
                        Dim strSQL = _RegSurtido.ValidaProductoEmpaque(_EtiquetaMaestra, _IDTipoSalida, Me.dpDestinos.SelectedValue, _IDProducto)
                        If CDbl(_db.ObtienePrimerDato(strSQL)) > 0 Then

                            If Trim(_IDProducto) <> Nothing Then

                                If Me.txtEtiquetaEmpaque.Text = Nothing Then
                                    flagGeneraEtiqueta = 0
                                    ' The counter starts at 0 and is incremented after each
                                    ' failure while it stays at 3 or less, so there are at most
                                    ' four attempts (counter 1, 2, 3, 4) before giving up.
                                    Do
                                        blGeneraEtiqueta = GeneraEtiquetaSingle(False)
                                        If blGeneraEtiqueta Then
                                            Exit Do
                                        Else
                                            flagGeneraEtiqueta = flagGeneraEtiqueta + 1
                                        End If
                                    Loop While flagGeneraEtiqueta <= 3


                                    If blGeneraEtiqueta Then
                                        If txtEtiquetaEmpaque.Text <> Nothing Then
                                            ' Stamps the new label with the typed container type
                                            ' and the shipment, saves it as the EtiquetaEmpaque
                                            ' variable, and writes a creation history row with box
                                            ' 0, which ValidaExisteEECerrada treats as still open.
                                            Dim _Sql As String = "update EtiquetaEmpaque set IDTipoEmpaque = '" & TextoSql(Me.txtIDTipoContenedor.Text.Trim) & "',"
                                            _Sql &= " IDEmbarque = '" & TextoSql(Me.txtIDEmbarque.Text.Trim) & "'"
                                            _Sql &= " WHERE EtiquetaEmpaque = '" & TextoSql(txtEtiquetaEmpaque.Text.Trim) & "'"
                                            _db.EjecutaQuery(_Sql)
                                            _Variables.Escribe(Me.User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaEmpaque", txtEtiquetaEmpaque.Text)

                                            Dim _HistEtiquetaEmpaque As New Empaque_Class

                                            Try
                                                Call _HistEtiquetaEmpaque.RegistraHistEtiquetaEmpaque(txtIDEmbarque.Text.Trim, User.Identity.Name, txtEtiquetaEmpaque.Text, 0, lblIDTipoSalida.Text.Trim, CInt(txtIDTipoContenedor.Text.Trim), "", "CREA ETIQUETAEMPAQUE")
                                            Catch EX As Exception

                                            Finally
                                                _HistEtiquetaEmpaque = Nothing
                                            End Try
                                        End If
                                    Else
                                        blnResultado = False
                                        txtEtiquetaEmpaque.Text = Nothing
                                        _strMensaje = "No fue posible generar una Etiqueta de Empaque, intente nuevamente."
                                    End If
                                End If

                                If txtEtiquetaEmpaque.Text <> Nothing Then
                                    ' Rewrites the product box in normalized "qty*id" form and
                                    ' keeps the id and quantity in labels.
                                    Me.txtIDProducto.Text = _Cantidad.ToString & "*" & _IDProducto
                                    Me.lblArregloProductos.Text = _IDProducto
                                    Me.lblCantidad.Text = _Cantidad.ToString
                                    ' EmpaqueProducto returns an empty or Nothing text on success;
                                    ' any text is an error.
                                    _strMensaje = EmpaqueProducto(_IDProducto, _Cantidad)

                                    If _strMensaje = Nothing Then
                                        blnResultado = True
                                    Else
                                        blnResultado = False
                                    End If
                                Else
                                    blnResultado = False
                                    _strMensaje = "No se encuentra la etiqueta de empaque o no fue posible generarla, intente nuevamente."
                                End If
                            Else
                                blnResultado = False
                                _strMensaje = "El producto no existe en la Etiqueta Maestra o ya se empaco anteriormente."
                            End If
                        Else
                            blnResultado = False
                            _strMensaje = "El producto no requiere ser empacado."
                        End If
                    Else
                        blnResultado = False
                        _strMensaje = "El producto no existe"
                    End If
                Else
                    blnResultado = False
                    _strMensaje = "La cantidad debe ser mayo a 0"
                End If

            Else
                blnResultado = False
                _strMensaje = "La cantidad debe ser numerica."
            End If

        Else

            If _strMensaje = Nothing Then
                _strMensaje = "El formato es incorrecto."
            End If

            blnResultado = False

        End If

        ' "0" marks an unknown exit type, as generarEtiquetaEmpaque2 leaves it after a close. It
        ' is re-derived from the shipment's state-2 rows and saved once known.
        If Me.lblIDTipoSalida.Text = "0" Then
            Me.lblIDTipoSalida.Text = validaTipoSalida()
            If Not Me.lblIDTipoSalida.Text = "0" Then
                _Variables.Escribe(Me.User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDTipoSalida", Me.lblIDTipoSalida.Text)
            End If
        End If

        _Conf = Nothing
        _db.Dispose()
        _db = Nothing
        _producto = Nothing

        ' The outcome is decided by the message alone, overriding any earlier value of
        ' blnResultado.
        If _strMensaje = Nothing Then
            blnResultado = True
        Else
            blnResultado = False
            _MsgError = _strMensaje
        End If

        Return blnResultado

    End Function

    ''' <summary>
    ''' Adds a scanned master label. Duplicates already in the list box are refused; otherwise
    ''' agregaEtiquetaMaestras validates and saves it before it is shown and the zone is loaded.
    ''' Printers are then loaded and the user's printer preselected.
    ''' </summary>
    Private Sub cmdEtiqMaestraEscaneo_ServerClick(sender As Object, e As EventArgs) Handles cmdEtiqMaestraEscaneo.ServerClick
        Dim _db As New DBNew_Class

        If ListBox1.Items.IndexOf(ListBox1.Items.FindByValue(CStr(txtEtiquetaMaestraEscaneo.Text).Trim)) = -1 Then
            If agregaEtiquetaMaestras(CStr(txtEtiquetaMaestraEscaneo.Text).Trim) Then
                Me.ListBox1.Items.Add(CStr(txtEtiquetaMaestraEscaneo.Text).Trim)
                Me.txtEtiquetaMaestraEscaneo.Text = Nothing
                cargaZona()
            Else
                Call Common_Class.DisplayMsg(Me, "Empaque", _MsgError)
            End If
        Else
            Call Common_Class.DisplayMsg(Me, "Empaque", "La EtiquetaMaestra ya fue agregada anteriormente.")
            Me.txtEtiquetaMaestraEscaneo.Text = Nothing
        End If

        If ListBox1.Items.Count > 0 Then
            CargaComboImpresora()

            If Me.ddlIDImpresora.Items.Count > 0 Then
                Me.ddlIDImpresora.SelectedValue = _db.ObtienePrimerDato("select i.nombre from impresora i inner join usuarioimpresora ui on i.IDImpresora = ui.IDImpresora where ui.IDUsuario = '" & TextoSql(Me.User.Identity.Name) & "'")

            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts a master label with rows in state 2, 3 or 4. The first label fixes the shipment,
    ''' company, warehouse and grouping type, saves them and loads destinations. Later labels must
    ''' share the shipment and grouping type; they are appended to the saved list and the grid is
    ''' refreshed. Failures set _MsgError.
    ''' </summary>
    Public Function agregaEtiquetaMaestras(ByVal EtiquetaMaestra As String) As Boolean
        Dim blnResultado As Boolean = False
        Dim _Variables As New VariablesPC_Class
        Dim _db As New DBNew_Class
        Dim _strEtiquetaMaestra As String = Nothing
        Dim _IDEmbarque As String = Nothing
        Dim _strTipoEmb As String = Nothing
        Dim _IDTipoAgrupacion As String = Nothing

        Try
            'Obtener Datos de Compania y Bodega a partir de EtiquetaMaestra
            'verifica que la etiqueta maestra este en estado 2, 3 o 4
            If CInt(_db.ObtienePrimerDato("select count(*) conteo from registrosurtido where etiquetamaestra = '" & TextoSql(EtiquetaMaestra) & "' and idestadoregistrosurtido in (2,3,4)")) <> Nothing Then
                'existe la etiqueta maestra
                If Me.txtIDEmbarque.Text = Nothing Then
                    'No existe el embarque
                    'agregas Embarque, bodega y compañia como variable
                    Me.txtIDEmbarque.Text = _db.ObtienePrimerDato("select top 1 IDEmbarque conteo from registrosurtido where etiquetamaestra = '" & TextoSql(EtiquetaMaestra) & "' and idestadoregistrosurtido in (2,3,4)")
                    _Variables.Escribe(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDEmbarque", Me.txtIDEmbarque.Text.Trim)
                    _Variables.Escribe(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaMaestraLista", EtiquetaMaestra)
                    _Variables.Escribe(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDCompania", Me.txtIDCompania.Text)
                    _Variables.Escribe(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDBodega", Me.txtIDBodega.Text)

                    'agrega destinos
                    If BuscaTipoSalida(Me.txtEtiquetaMaestraEscaneo.Text.Trim, 3) Then
                        _Variables.Escribe(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion", "Observacion")
                        _Variables.Escribe(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDTipoSalida2", "3")
                        cargaDestinosObservacion("'" & TextoSql(EtiquetaMaestra) & "'")
                    Else
                        _Variables.Escribe(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion", "IDDestino")
                        _Variables.Escribe(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDTipoSalida2", "0")
                        cargaDestinos("'" & TextoSql(EtiquetaMaestra) & "'")
                    End If


                    ' Saves the destination selected after loading, which later acts as the
                    ' destination of the open box.
                    guardaIDDestino(Me.dpDestinos.SelectedValue)

                    blnResultado = True
                Else
                    'ya existe el embarque
                    _IDEmbarque = _db.ObtienePrimerDato("select top 1 IDEmbarque conteo from registrosurtido where etiquetamaestra = '" & TextoSql(EtiquetaMaestra) & "' and idestadoregistrosurtido in (2,3,4)")

                    ' A label from another shipment is refused, so one session packs one shipment.
                    If Me.txtIDEmbarque.Text.Trim = _IDEmbarque Then
                        'verificar que lo que se esté escaneniendo tenga el mismo
                        'tipo de agrupacion que esta escaneado

                        _strTipoEmb = _Variables.ObtieneValor(Me.User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion")

                        If Not Me.txtEtiquetaMaestraEscaneo.Text = Nothing Then
                            If BuscaTipoSalida(Me.txtEtiquetaMaestraEscaneo.Text.Trim, 3) Then
                                _IDTipoAgrupacion = "Observacion"
                            Else
                                _IDTipoAgrupacion = "IDDestino"
                            End If

                            If _strTipoEmb = _IDTipoAgrupacion Then
                                ' Returns the saved list with the new label added, in reverse
                                ' order and quoted: saved "A,B" plus "C" gives 'C','B','A'.
                                _strEtiquetaMaestra = creaArregloEtiquetaMaestra(Me.txtEtiquetaMaestraEscaneo.Text.Trim)

                                If _strEtiquetaMaestra <> Nothing Then
                                    If _strTipoEmb = "Observacion" Then
                                        cargaDestinosObservacion(_strEtiquetaMaestra)
                                    Else
                                        cargaDestinos(_strEtiquetaMaestra)
                                    End If



                                    ' Quotes are removed before saving, so the saved list becomes
                                    ' "C,B,A", and the next call reverses it again.
                                    Dim _AgrupacionEM As String = Replace(_strEtiquetaMaestra, "'", "")
                                    _Variables.Modifica(Me.User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaMaestraLista", _AgrupacionEM)
                                    Call refreshGrid2(_strEtiquetaMaestra, Me.dpDestinos.SelectedValue)

                                    guardaIDDestino(Me.dpDestinos.SelectedValue)

                                    blnResultado = True
                                Else
                                    _MsgError = "Error al obtener lista de Etiqutas Maestras."
                                    blnResultado = False
                                End If
                            Else
                                blnResultado = False
                                _MsgError = "La combinacion de estos TiposSalida no esta permitido."
                            End If
                        Else
                            ' The result stays False, so the label is not added.
                            _MsgError = "Ingrese una EtiquetaMaestra."
                        End If
                    Else
                        _MsgError = "La EtiquetaMaestra no corresponde al presente IDEmbarque."
                        blnResultado = False
                    End If


                End If
            Else
                _MsgError = "La EtiquetaMaestra no contiene registros para empacar."
            End If

            ' The Finally block still runs after this Return.
            Return blnResultado

        Catch ex As Exception
            blnResultado = False
            _MsgError = ex.Message
        Finally
            _Variables = Nothing
            _db = Nothing
        End Try

        Return blnResultado
    End Function
    ''' <summary>
    ''' Builds a quoted SQL IN list from the saved EtiquetaMaestraLista variable, with the optional
    ''' argument appended last, emitting items from last to first. It does not save anything. With
    ''' no saved list and no argument it returns Nothing, and on error it returns Nothing.
    ''' </summary>
    Private Function creaArregloEtiquetaMaestra(Optional ByVal EtiquetaMaestra As String = Nothing) As String
        Dim _creaArregloEtiquetaMaestra As String = ""
        Dim _contador As Integer = 0
        Dim _Variables As New VariablesPC_Class
        Dim _db As New DBNew_Class
        Dim _strDestinosNuevos As String = Nothing
        Dim _strDestinos As String = Nothing
        Dim _strEtiquetaMaestra As String = Nothing

        Try
            'saca la etiqueta maestra guardada en la lista
            _strDestinosNuevos = "select count(*) from variablespc where idusuario = '" & TextoSql(User.Identity.Name) & "' and nombrevariable = '/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaMaestraLista'"
            If CInt(_db.ObtienePrimerDato(_strDestinosNuevos)) > 0 Then
                _strDestinosNuevos = "select valor from variablespc where idusuario = '" & TextoSql(User.Identity.Name) & "' and nombrevariable = '/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaMaestraLista'"
                _strDestinos = _db.ObtienePrimerDato(_strDestinosNuevos)
                If EtiquetaMaestra = Nothing Then
                    _strEtiquetaMaestra = _strDestinos
                Else
                    _strEtiquetaMaestra = _strDestinos & "," & EtiquetaMaestra
                End If
            Else
                If EtiquetaMaestra = Nothing Then
                    _strEtiquetaMaestra = Nothing
                Else
                    _strEtiquetaMaestra = EtiquetaMaestra
                End If
            End If

            If Not _strEtiquetaMaestra = Nothing Then


                Dim _arreglo = Split(_strEtiquetaMaestra, ",")
                _contador = UBound(_arreglo)

                Do While _contador >= 0
                    ' Each item passes through TextoSql, so an apostrophe inside a label is
                    ' doubled inside its quotes.
                    _creaArregloEtiquetaMaestra += "'" & TextoSql(_arreglo(_contador)) & "',"
                    _contador = _contador - 1
                Loop

                'quita la ultima coma
                _creaArregloEtiquetaMaestra = _creaArregloEtiquetaMaestra.Remove(_creaArregloEtiquetaMaestra.Length - 1)
            End If


        Catch ex As Exception
            _creaArregloEtiquetaMaestra = Nothing
        End Try

        Return _creaArregloEtiquetaMaestra
    End Function
    ''' <summary>
    ''' Loads destinations for the given labels into dpDestinos. The grid is then refreshed from the
    ''' full saved list, not from the argument, for the destination now selected.
    ''' </summary>
    Private Sub cargaDestinos(ByVal EtiquetasMaestras As String)
        Try
            Dim _EtiquetaMaestra As String = Nothing
            _EtiquetaMaestra = creaArregloEtiquetaMaestra()

            Dim _dest As New Destino_Class
            _dest.CargaDestinosEmpaque(Me.dpDestinos, EtiquetasMaestras)

            If _EtiquetaMaestra <> Nothing Then
                refreshGrid2(_EtiquetaMaestra, Me.dpDestinos.SelectedValue)
            End If

        Catch ex As Exception

            Call Common_Class.DisplayMsg(Me, "Empaque", "Error al cargar destinos: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same as cargaDestinos, but the destination list is built by document observation for the
    ''' Observacion grouping.
    ''' </summary>
    Private Sub cargaDestinosObservacion(ByVal EtiquetasMaestras As String)
        Try
            Dim _EtiquetaMaestra As String = Nothing
            _EtiquetaMaestra = creaArregloEtiquetaMaestra()

            Dim _dest As New Destino_Class
            _dest.CargaDestinosEmpaqueObservacion(Me.dpDestinos, EtiquetasMaestras)

            If _EtiquetaMaestra <> Nothing Then
                refreshGrid2(_EtiquetaMaestra, Me.dpDestinos.SelectedValue)
            End If

        Catch ex As Exception

            Call Common_Class.DisplayMsg(Me, "Empaque", "Error al cargar destinos: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads destinations through CargaDestinosEmpaque2 without refreshing the grid.
    ''' </summary>
    Private Sub cargaDestinos2(ByVal EtiquetasMaestras As String)
        Try
            Dim _dest As New Destino_Class
            _dest.CargaDestinosEmpaque2(Me.dpDestinos, EtiquetasMaestras)

        Catch ex As Exception

            Call Common_Class.DisplayMsg(Me, "Empaque", "Error al cargar destinos: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Binds the grid to the rows under the given labels and destination through
    ''' SeleccionaMultipleEmpaque, using the saved grouping type. Both branches make the same call.
    ''' An empty destination combo clears the grid, and edit boxes are seeded from the picked
    ''' quantities.
    ''' </summary>
    Private Sub refreshGrid2(ByVal EtiquetasMaestras As String, ByVal IDDestino As String)
        Dim _RegSurtido As New RegistroSurtido_Class
        Dim _DS As DataSet = Nothing
        Dim _Variables As New VariablesPC_Class
        If txtIDBodega.Text <> Nothing Then
            _RegSurtido.IDBodega = CLng(Trim(txtIDBodega.Text))
        End If
        If txtIDCompania.Text <> Nothing Then
            _RegSurtido.IDCompania = CLng(Trim(txtIDCompania.Text))
        End If
        Dim _tipoAgrupa = _Variables.ObtieneValor(User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion")

        If Me.dpDestinos.SelectedValue <> Nothing Then
            If _tipoAgrupa = "Observacion" Then
                _DS = _RegSurtido.SeleccionaMultipleEmpaque(EtiquetasMaestras, _tipoAgrupa, IDDestino)
            Else
                _DS = _RegSurtido.SeleccionaMultipleEmpaque(EtiquetasMaestras, _tipoAgrupa, IDDestino)
            End If
            If _RegSurtido.Err Then
                Call Common_Class.DisplayError(Me, _RegSurtido.ErrorStr)
            Else
                DGDatos.DataSource = _DS
                Try
                    DGDatos.DataBind()
                    If DGDatos.Items.Count > 0 Then
                        RecorreGrid()
                    End If
                Catch ex As Exception
                    ' A bind error is retried from page 0 before being shown.
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Call Common_Class.DisplayError(Me, ex.Message)
                End Try
            End If
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
        If DGDatos.Items.Count < 1 Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
        If _DS IsNot Nothing Then
            _DS.Dispose()
            _DS = Nothing
        End If
        _RegSurtido = Nothing
    End Sub
    ''' <summary>
    ''' Runs only once a shipment is set. It rebinds the grid, saves the new destination as the open
    ''' box's destination and reloads the zone.
    ''' </summary>
    Private Sub dpDestinos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles dpDestinos.SelectedIndexChanged
        Dim _Variables As New VariablesPC_Class
        Dim db As New DBNew_Class
        Dim EtiquetaMaestra As String = Nothing
        If Me.txtIDEmbarque.Text <> Nothing Then
            EtiquetaMaestra = creaArregloEtiquetaMaestra()
            Call refreshGrid2(EtiquetaMaestra, Me.dpDestinos.SelectedValue)
            guardaIDDestino(Me.dpDestinos.SelectedValue)
            cargaZona()
        End If

    End Sub
    ''' <summary>
    ''' Saves the destination variable, writing it when the user has none and modifying it
    ''' otherwise. Errors are ignored.
    ''' </summary>
    Private Sub guardaIDDestino(ByVal IDDestino As String)
        'Guardar Destino de control
        Dim db As New DBNew_Class
        Dim _sql As String = Nothing
        Dim _Variables As New VariablesPC_Class
        Try
            _sql = "select count(*) from variablespc where NombreVariable = '/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino' and IDUsuario = '" & TextoSql(User.Identity.Name) & "'"
            If CInt(db.ObtienePrimerDato(_sql)) = 0 Then
                _Variables.Escribe(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino", IDDestino)
            Else
                _Variables.Modifica(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino", IDDestino)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the zone from the destination combo's value, while LabelDestino reads it from
    ''' txtIDDestino.
    ''' </summary>
    Private Sub cargaZona()
        Dim _sql As String = Nothing
        Dim db As New DBNew_Class
        _sql = "select z.IDZona from destino d inner join zona z on d.IDZona = z.IDZona where iddestino = '" & TextoSql(Me.dpDestinos.SelectedValue) & "'"
        Me.txtIDZona.Text = db.ObtienePrimerDato(_sql)

        _sql = "select z.Nombre from destino d inner join zona z on d.IDZona = z.IDZona where iddestino = '" & TextoSql(Me.dpDestinos.SelectedValue) & "'"
        Me.txtNombreZona.Text = db.ObtienePrimerDato(_sql)

    End Sub

    ''' <summary>
    ''' Returns False on every call.
    ''' </summary>
    Private Function validaFinProducto() As Boolean
        Dim blnResultado As Boolean = False
        Dim db As New DBNew_Class
        Dim _Variables As New VariablesPC_Class


        Return blnResultado
    End Function


    ''' <summary>
    ''' Moves a requested quantity of one product onto the open packing label. It checks the state-2
    ''' total for the saved labels and current destination or observation, then walks the matching
    ''' rows largest first. Whole rows move while the request covers them, and a larger row is
    ''' split. Returns error text, empty when all went well.
    ''' </summary>
    Private Function EmpaqueProducto(ByRef IDProducto As String, ByRef Cantidad As Double) As String
        'Conjunto: AgregaTransConjunto
        Dim _db As New DBNew_Class
        Dim _Variables As New VariablesPC_Class
        Dim _ts As String
        Dim _RegSurtidoUp As New RegistroSurtido_Class
        Dim _regSurtido As New RegistroSurtido_Class
        Dim _detEmbarque As DetalleEmbarque_Class
        Dim pSql As String
        Dim _Contador As Double
        Dim Registros As DataSet
        Dim Cantidad2 As Double = 0
        Dim _Cantidad2 As Double = 0
        Dim _EtiquetaMaestra As String = Nothing
        Dim _idconjunto As String
        Dim _Contador2 As Integer = 0
        Dim _TipoAgrupacion As String = Nothing
        Dim _existe As Integer = 0

        _EtiquetaMaestra = creaArregloEtiquetaMaestra()


        ' The grouping filter applies only when the TipoAgrupacion variable exists; without it the
        ' destination-id filter is used.
        _existe = CInt(_db.ObtienePrimerDato("Select count(*) from variablespc where idusuario = '" & TextoSql(User.Identity.Name) & "' and nombrevariable = '/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion'"))
        If _existe > 0 Then
            _TipoAgrupacion = _Variables.ObtieneValor(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion")
        End If

        _Contador2 = 0

        pSql = "select ISNULL(SUM(rs.CantidadSurtida),0)Cantidad from registrosurtido rs" & vbCrLf
        pSql &= " inner join DocumentoSalida ds on rs.idcompania = ds.idcompania and rs.idbodega = ds.idbodega" & vbCrLf
        pSql &= " and rs.iddocumentosalida = ds.iddocumentosalida" & vbCrLf
        pSql &= " inner join Destino d on ds.idcompania = d.IDCompania and d.iddestino = ds.iddestino" & vbCrLf
        pSql &= " inner join Producto P on P.IDProducto = rs.IDProducto and P.IDCompania = rs.IDCompania"
        ' The total accepts the product id or its EAN13, DUN14 or UPC128 code, while the row query
        ' below matches RS.IDPRODUCTO only.
        pSql &= " where rs.IDEstadoRegistroSurtido = 2 and (rs.idproducto = '" & TextoSql(IDProducto) & "' or P.EAN13 = '" & TextoSql(IDProducto) & "' or P.DUN14 = '" & TextoSql(IDProducto) & "' or P.UPC128 = '" & TextoSql(IDProducto) & "') and rs.etiquetamaestra in (" & _EtiquetaMaestra & ")" & vbCrLf
        If _TipoAgrupacion = "Observacion" Then
            pSql &= " and ds.Observacion = '" & TextoSql(Me.dpDestinos.SelectedValue) & "'"
        Else
            pSql &= " and d.iddestino = '" & TextoSql(Me.dpDestinos.SelectedValue) & "'"
        End If

        _Contador = _db.ObtienePrimerDato(pSql)

        If _Contador > 0 Then
            ' A request larger than the state-2 total is refused before anything changes.
            If _Contador >= Cantidad Then
                pSql = "  SELECT RS.*,CS.CONFIRMAPRODUCTOEMPAQUE FROM REGISTROSURTIDO RS(NOLOCK)" & vbCrLf
                pSql &= "     INNER JOIN DOCUMENTOSALIDA DS(NOLOCK)ON DS.IDDOCUMENTOSALIDA=RS.IDDOCUMENTOSALIDA AND DS.IDCOMPANIA=RS.IDCOMPANIA" & vbCrLf
                pSql &= "     INNER JOIN CONFIGURACIONSURTIDO CS(NOLOCK)ON CS.IDBODEGA=DS.IDBODEGA AND CS.IDCOMPANIA=DS.IDCOMPANIA AND CS.IDTIPOSALIDA=DS.IDTIPOSALIDA" & vbCrLf
                pSql &= " WHERE RS.ETIQUETAMAESTRA IN (" & _EtiquetaMaestra & ")" & vbCrLf
                pSql &= "     AND RS.IDESTADOREGISTROSURTIDO in (2) AND RS.IDPRODUCTO='" & TextoSql(IDProducto) & "'" & vbCrLf
                If _TipoAgrupacion = "Observacion" Then
                    pSql &= " and DS.Observacion = '" & TextoSql(Me.dpDestinos.SelectedValue) & "'"
                Else
                    pSql &= " and DS.IDDestino = '" & TextoSql(Me.dpDestinos.SelectedValue) & "'"
                End If
                ' Largest rows first, so whole rows are used before a split is needed.
                pSql &= " ORDER BY RS.CantidadSurtida DESC" & vbCrLf

                Registros = _db.ObtienConsulta(pSql)
                If Registros.Tables(0).Rows.Count > 0 Then
                    _Cantidad2 = Cantidad
                    ' The first row's shipment and detail become the box's detail, stored in
                    ' labels and the IDDetalleEmbarque variable that cmdEmpaque reads.
                    Me.lblIDEmbarque.Text = Registros.Tables(0).Rows(_Contador2)!IDEmbarque.ToString
                    Me.lblIDDetalleEmbarque.Text = Registros.Tables(0).Rows(_Contador2)!IDDetalleEmbarque.ToString
                    _Variables.Escribe(Me.User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDetalleEmbarque", Me.lblIDDetalleEmbarque.Text)

                    For _Cont As Integer = 0 To Registros.Tables(0).Rows.Count - 1


                        Cantidad2 = Registros.Tables(0).Rows(_Cont)!CantidadSurtida.ToString

                        ' And binds tighter than Or, so this reads (total > requested, or confirm
                        ' flag "SI" and confirm label Nothing) and confirm-data label Nothing.
                        If (_Contador > _Cantidad2 Or CStr(Registros.Tables(0).Rows(_Cont)!CONFIRMAPRODUCTOEMPAQUE.ToString) = "SI" And IsNothing(Me.lblConfirmaProductoEmpaque.Text)) And IsNothing(Me.lblConfirmaDatos.Text) Then

                            _RegSurtidoUp = Nothing
                            _regSurtido = Nothing
                            _db.Dispose()
                            _db = Nothing

                            Me.lblCargaCamion.Text = ""
                            Me.lblIDEstadoRegistroSurtido.Text = ""
                            ' Fills the labels ValidaCantidad reads, and empties the truck and
                            ' state labels so they are looked up again.
                            Me.lblCantidadProducto.Text = CStr(Cantidad)
                            Me.lblConfirmaProductoEmpaque.Text = CStr(Registros.Tables(0).Rows(_Cont)!CONFIRMAPRODUCTOEMPAQUE.ToString)
                            Me.lblIDProducto.Text = IDProducto
                            Me.lblCantidadTotal.Text = _Contador.ToString
                            Me.lblCantidad.Text = Cantidad.ToString
                            ValidaCantidad()


                        End If

                        _RegSurtidoUp = New RegistroSurtido_Class
                        _regSurtido = New RegistroSurtido_Class

                        ' The truck-loading flag is looked up from the row's shipment detail when
                        ' the label is empty and kept for the later rows.
                        If Me.lblCargaCamion.Text = Nothing Then

                            _detEmbarque = New DetalleEmbarque_Class

                            _detEmbarque.IDEmbarque = Registros.Tables(0).Rows(_Cont)!IDEmbarque.ToString
                            _detEmbarque.IDDetalleEmbarque = CLng(Registros.Tables(0).Rows(_Cont)!IDDetalleEmbarque.ToString)
                            _detEmbarque.SeleccionaProceso()
                            Me.lblCargaCamion.Text = _detEmbarque.CargaCamion

                            _detEmbarque = Nothing
                        End If
                        If Me.lblIDEstadoRegistroSurtido.Text = Nothing Then
                            With New CriterioSurtido_Class
                                .IDCompania = CLng(Session("Cia"))
                                .IDProducto = IDProducto

                                .SeleccionaProceso()

                                ' Same precedence as CerrarEmpaque: weighing gives 4, else truck
                                ' loading gives 5, else 7.
                                If .Pesar = "SI" Then
                                    Me.lblIDEstadoRegistroSurtido.Text = CStr(4)
                                ElseIf Me.lblCargaCamion.Text = "SI" Then
                                    Me.lblIDEstadoRegistroSurtido.Text = CStr(5)
                                Else
                                    Me.lblIDEstadoRegistroSurtido.Text = CStr(7)
                                End If
                            End With

                        End If

                        _idconjunto = Registros.Tables(0).Rows(_Cont)!IDConjunto.ToString
                        _regSurtido.IDDocumentoSalida = Registros.Tables(0).Rows(_Cont)!IDDocumentoSalida.ToString
                        _regSurtido.IDDetalleSalida = CLng(Registros.Tables(0).Rows(_Cont)!IDDetalleSalida.ToString)
                        _regSurtido.IDSubDetalleSalida = CLng(Registros.Tables(0).Rows(_Cont)!IDSubDetalleSalida.ToString)
                        ' Document, detail, sub-detail and pick time form the key
                        ' SeleccionaProceso needs to load the stock record.
                        _regSurtido.FechaHoraSurtido = CDate(Registros.Tables(0).Rows(_Cont)!FechaHoraSurtido.ToString)

                        _regSurtido.SeleccionaProceso()

                        If Not _regSurtido.Err Then

                            ' Example: request 7 with rows 5 and 4. Row 5 moves whole, leaving 2.
                            ' Row 4 is larger than 2, so 2 is split off and the loop ends, for 7
                            ' moved in total.
                            If Cantidad2 > Cantidad Then


                                ' DividirConjunto returns False on success, so this branch runs
                                ' after a good split.
                                If Not DividirConjunto(_regSurtido.IDConjunto, Cantidad) Then

                                    Dim _Instruccion As String = "SELECT IDConjunto FROM Conjunto(NOLOCK)" & _
                                    "WHERE ConjuntoOrigen ='" & TextoSql(_regSurtido.IDConjunto) & "' ORDER BY IDConjunto DESC"

                                    ' Same newest-child query as DividirConjunto, giving the set
                                    ' created by the split.
                                    Dim _idconjunto2 As String = _db.ObtienePrimerDato(_Instruccion)

                                    _RegSurtidoUp.Copia(_regSurtido)
                                    _RegSurtidoUp.EtiquetaEmpaque = _regSurtido.EtiquetaMaestra
                                    _RegSurtidoUp.EtiquetaMaestra = CStr(txtEtiquetaEmpaque.Text)
                                    _RegSurtidoUp.FechaHoraSurtido = Now
                                    _RegSurtidoUp.CantidadSurtida = Cantidad
                                    _RegSurtidoUp.IDConjunto = _idconjunto2
                                    _RegSurtidoUp.IDUsuario = Me.User.Identity.Name
                                    ' The split part goes onto the packing label in state 3 with
                                    ' the typed container type, while the original row keeps the
                                    ' rest under its master label.
                                    _RegSurtidoUp.IDEstadoRegistroSurtido = 3
                                    _RegSurtidoUp.IDTipoContenedor = CInt(Me.txtIDTipoContenedor.Text.Trim)
                                    _RegSurtidoUp.Agrega()

                                    If Not (_RegSurtidoUp.Err) Then
                                        _regSurtido.CantidadSurtida = (_regSurtido.CantidadSurtida - Cantidad)
                                        _regSurtido.IDTipoContenedor = CInt(Me.txtIDTipoContenedor.Text.Trim)
                                        _regSurtido.Modifica()
                                        Call AgregaTransConjunto(_idconjunto2, CDbl(Cantidad), _regSurtido)
                                        ' The request is satisfied by the split, so no further
                                        ' rows are read.
                                        Exit For
                                    Else
                                        _ts = _RegSurtidoUp.ErrorStr
                                    End If
                                Else
                                    _ts = "Error en la division del conjunto"
                                End If


                            ElseIf Cantidad2 <= Cantidad Then

                                ' Whole-row move: the old master label goes into EtiquetaEmpaque,
                                ' the packing label becomes the master label, the state becomes 3
                                ' and the container type is set. cmdDesempaca reverses this.
                                _regSurtido.EtiquetaEmpaque = _regSurtido.EtiquetaMaestra
                                _regSurtido.EtiquetaMaestra = CStr(txtEtiquetaEmpaque.Text)
                                _regSurtido.IDUsuario = Me.User.Identity.Name()
                                _regSurtido.IDEstadoRegistroSurtido = 3
                                _regSurtido.CantidadSurtida = Cantidad2
                                _regSurtido.IDTipoContenedor = CInt(Me.txtIDTipoContenedor.Text.Trim)

                                _regSurtido.Modifica()
                                Call AgregaTransConjunto(Registros.Tables(0).Rows(_Cont)!IDConjunto.ToString, Cantidad2, _regSurtido)

                            End If

                            ' Appends the record's error text. The caller treats an empty result
                            ' as success.
                            _ts = _ts & _regSurtido.ErrorStr
                        Else
                            _ts = _ts & _regSurtido.ErrorStr
                            Exit For
                        End If

                        ' Subtracts the row's full quantity. The loop stops once the request
                        ' reaches 0 or less.
                        Cantidad = Cantidad - CDbl(Cantidad2)

                        If Cantidad <= 0 Then
                            Exit For
                        End If

                        _RegSurtidoUp = Nothing
                        _regSurtido = Nothing
                    Next

                Else
                    _ts = "La etiqueta maestra no contiene producto para empacar."
                End If

            Else
                _ts = "La cantidad es mayor a la del surtido."

            End If

        Else
            _ts = "Este producto no requiere ser empacado."

        End If

        _RegSurtidoUp = Nothing
        _regSurtido = Nothing
        _db = Nothing
        Return _ts


    End Function

    ''' <summary>
    ''' Removes one product from the open packing label. Every row of that product on the label goes
    ''' back to state 2: its master label is restored from EtiquetaEmpaque, and user,
    ''' EtiquetaEmpaque and container type are cleared. Rows created by a split return as separate
    ''' state-2 rows, since the update does not merge them.
    ''' </summary>
    Private Sub cmdDesempaca_ServerClick(sender As Object, e As EventArgs) Handles cmdDesempaca.ServerClick
        Dim _EtiquetaMaestra As String = Nothing
        Dim _prod As New Producto_Class
        Dim _strIDProducto As String
        Dim _dbFramework As New DBNew_Class
        Dim _strEtiquetaMaestra As String = Nothing

        Try
            If Me.txtDesempacaProducto.Text = Nothing Then
                Call Common_Class.DisplayMsg(Me, "Empaque", "Indique el producto a desempacar.")
            Else
                ' ValidaProducto returns the product's own id for the typed code; nothing is
                ' changed when it yields no id.
                If _prod.ValidaProducto(CLng(Session("Cia")), Me.txtDesempacaProducto.Text, _strIDProducto, False) Then
                    If _strIDProducto <> Nothing Then

                        Dim _strQuery = "UPDATE RegistroSurtido SET EtiquetaMaestra = EtiquetaEmpaque,"
                        _strQuery &= " IDUsuario = NULL,IDEstadoRegistroSurtido = 2,EtiquetaEmpaque = NULL,"
                        _strQuery &= " IDTipoContenedor = NULL"
                        _strQuery &= " WHERE EtiquetaMaestra = '" & TextoSql(Me.txtEtiquetaEmpaque.Text) & "' and IDProducto = '" & TextoSql(_strIDProducto) & "'"

                        _dbFramework.EjecutaQuery(_strQuery)

                        _strEtiquetaMaestra = creaArregloEtiquetaMaestra()
                        refreshGrid2(_strEtiquetaMaestra, Me.dpDestinos.SelectedValue)
                        Me.txtDesempacaProducto.Text = Nothing

                    End If
                End If

            End If


        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)
        Finally
            _prod = Nothing
            _dbFramework = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Prints and records a closed box. It saves the printer, reads the label's data, numbers the
    ''' box as the next box for its shipment and destination, and writes a closing history row. The
    ''' label text is built as one or more pages and sent in one call, then limpiaControles runs.
    ''' Any error shows a message and returns False.
    ''' </summary>
    Private Function generarEtiquetaEmpaque2(ByVal EtiquetaEmpaque As String) As Boolean
        Dim _regresa As Boolean = False
        Dim intContador As Integer = 0
        Dim flag As Boolean
        Dim intCantidad As Integer = 0
        Dim intIDTipoContenedor As Integer = 0
        _MsgError = Nothing
        Dim _generarEtiqueta As New GeneraEtiqueta_Class
        _generarEtiqueta.IDImpresora = Me.ddlIDImpresora.SelectedValue()
        Dim strCompaniaNota1 As String
        Dim _Variables As New VariablesPC_Class
        Dim DS As DataSet = Nothing
        Dim StrSQL As String = ""
        Dim intcantcaja As Integer = 0
        Dim DBEmpaque As New DBNew_Class
        Dim strVariablesEM As String = ""

        Dim strVariablesTipoAgrupacion As String = Nothing
        Dim strVariablesIDDestino As String = Nothing
        Dim _HistEtiquetaEmpaque As New Empaque_Class

        Try
            Me.CargaImpresoraUsuario()


            strVariablesTipoAgrupacion = _Variables.ObtieneValor(User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion")
            strVariablesIDDestino = _Variables.ObtieneValor(User.Identity.Name(), "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino")


            StrSQL &= "Select ee.etiquetaempaque,ds.iddocumentosalida,ds.Observacion,ee.peso,ee.cantidadempaque 'NumeroCaja',z.nombre 'ZonaNombre',z.nmonico 'ZonaMonico'," & vbCrLf
            StrSQL &= "ds.Nota3 'DocNota3',c.Nota1 'CompaniaNota1',c.Nota2 'CompaniaNota2', " & vbCrLf
            StrSQL &= "c.razonsocial 'CompaniaRazonSocial',c.nombre 'CompaniaNombre',c.nmonico 'CompaniaNmonico', " & vbCrLf
            StrSQL &= "c.callenumero 'CompaniaCalleNumero',c.coloniapoblacion 'CompaniaColoniaPoblacion',c.delegacionmunicipio 'Companiadelegacionmunicipio',c.estadofederativo 'Companiaestadofederativo'," & vbCrLf
            StrSQL &= "c.pais 'Companiagapais',c.codigopostal 'Companiacodigopostal',c.lada 'Companialada',c.telefono1 'Companiatelefono1',c.fax 'Companiafax'," & vbCrLf
            StrSQL &= "b.razonsocial 'BodegaRazonSocial',b.nombre 'BodegaNombre',b.nmonico 'BodegaNmonico', " & vbCrLf
            StrSQL &= "b.callenumero 'BodegaCalleNumero',b.Contacto 'BodegaContacto',b.coloniapoblacion 'BodegaColoniaPoblacion',b.delegacionmunicipio 'BodegaDelegacionMunicipio',b.estadofederativo 'BodegaEstadoFederativo'," & vbCrLf
            StrSQL &= "b.pais 'BodegaPais',b.codigopostal 'BodegaCodigoPostal',b.lada 'BodegaLada',b.telefono1 'BodegaTelefono1',b.fax 'BodegaFax'," & vbCrLf
            ' Destination name comes from the destination table (dn), while the address comes from
            ' destinatarioempaque (d), a left join that may leave address fields empty.
            StrSQL &= "dn.nombre 'DestinoNombre',d.callenumero 'DestinoCallenumero',d.coloniapoblacion 'DestinoColoniaPoblacion',d.delegacionmunicipio 'DestinoDelegacionMunicipio'," & vbCrLf
            StrSQL &= "d.estadofederativo 'DestinoEstadoFederativo',d.pais 'Destinopais'," & vbCrLf
            StrSQL &= "d.codigopostal 'DestinoCodigoPostal',d.lada 'DestinoLada',d.telefono1 'DestinoTelefono1',d.fax 'DestinoFax'," & vbCrLf
            StrSQL &= "P.EAN13, P.Especie 'Autor',P.Variedad 'Titulo',sum(rs.CantidadSurtida) CantidadSurtida," & vbCrLf
            ' Per grouped row, MultipleDocto counts documents and MultipleDest counts distinct
            ' recipient addresses; a value above 1 prints VER INTERIOR instead of details.
            StrSQL &= "count(distinct rs.iddocumentosalida) 'MultipleDocto',count(distinct d.CalleNumero) 'MultipleDest',rs.IDTipocontenedor,ds.DocumentoAlternativo" & vbCrLf
            StrSQL &= " from etiquetaempaque ee" & vbCrLf
            StrSQL &= " inner join registrosurtido rs on ee.EtiquetaEmpaque = rs.EtiquetaMaestra" & vbCrLf
            StrSQL &= " inner join DocumentoSalida ds on rs.idbodega = ds.idbodega and rs.idcompania = ds.idcompania and rs.IDDocumentoSalida = ds.iddocumentosalida" & vbCrLf
            StrSQL &= " inner join bodega b on b.idbodega = ds.idbodega " & vbCrLf
            StrSQL &= " inner join compania c on c.idcompania = ds.idcompania" & vbCrLf
            StrSQL &= " inner join destino dn on ds.iddestino = dn.iddestino" & vbCrLf
            StrSQL &= " left join destinatarioempaque d on ds.iddocumentosalida = d.iddocumentosalida" & vbCrLf
            StrSQL &= " inner join zona z on dn.idzona = z.idzona" & vbCrLf
            StrSQL &= " inner join producto p on rs.idcompania = p.idcompania and rs.idproducto = p.idproducto" & vbCrLf
            StrSQL &= " where ee.etiquetaempaque = '" & TextoSql(EtiquetaEmpaque) & "'" & vbCrLf
            StrSQL &= " group by p.idproducto," & vbCrLf
            StrSQL &= " ee.etiquetaempaque,ds.iddocumentosalida,ds.Observacion,ee.peso,ee.cantidadempaque,z.nombre,z.nmonico," & vbCrLf
            StrSQL &= " ds.Nota3,c.Nota1,c.Nota2, " & vbCrLf
            StrSQL &= " c.razonsocial,c.nombre,c.nmonico, " & vbCrLf
            StrSQL &= " c.callenumero,c.coloniapoblacion,c.delegacionmunicipio,c.estadofederativo," & vbCrLf
            StrSQL &= " c.pais,c.codigopostal,c.lada,c.telefono1,c.fax," & vbCrLf
            StrSQL &= " b.razonsocial,b.nombre,b.nmonico, " & vbCrLf
            StrSQL &= " b.callenumero,b.Contacto,b.coloniapoblacion,b.delegacionmunicipio,b.estadofederativo," & vbCrLf
            StrSQL &= " b.pais,b.codigopostal,b.lada,b.telefono1,b.fax," & vbCrLf
            StrSQL &= " dn.nombre,d.callenumero,d.coloniapoblacion,d.delegacionmunicipio," & vbCrLf
            StrSQL &= " d.estadofederativo,d.pais," & vbCrLf
            StrSQL &= " d.codigopostal,d.lada,d.telefono1,d.fax," & vbCrLf
            StrSQL &= " P.EAN13, P.Especie, P.Variedad,rs.IDTipocontenedor,ds.DocumentoAlternativo" & vbCrLf
            StrSQL &= " order by P.Especie"

            DS = DBEmpaque.ObtienConsulta(StrSQL)

            ' Row 0 must exist; a label with no rows throws here and the function returns False.
            intIDTipoContenedor = CInt(DS.Tables(0).Rows(0)!IDTipoContenedor)

            Call Me.creaArregloEtiquetaMaestra()

            ' Exit type of the first row's document. It steers the box-number query and the label
            ' layout.
            Me.lblIDTipoSalida.Text = DBEmpaque.ObtienePrimerDato("select IDTipoSalida from DocumentoSalida where iddocumentosalida = '" & TextoSql(DS.Tables(0).Rows(0)!iddocumentosalida) & "'")


            Dim strCant As String = Nothing

            ' For exit type 4, boxes are numbered separately for type-1 containers and for all
            ' other container types within the destination. Other exit types number by observation
            ' or destination according to the grouping type.
            If Me.lblIDTipoSalida.Text = "4" Then
                If intIDTipoContenedor = 1 Then
                    strCant = "select isnull(max(cantidadempaque),0)" & vbTab
                    strCant &= " from etiquetaempaque ee inner join registrosurtido rs on ee.etiquetaempaque = rs.etiquetamaestra and ee.idbodega = rs.idbodega"
                    strCant &= " inner join DocumentoSalida DS on rs.IDDocumentoSalida = DS.IDDocumentoSalida and rs.idbodega = DS.IDBodega"
                    strCant &= " where rs.idembarque = '" & TextoSql(Me.txtIDEmbarque.Text.Trim) & "' and rs.idtipocontenedor = 1 and ds.iddestino = '" & TextoSql(strVariablesIDDestino) & "'"
                Else
                    strCant = "select isnull(max(cantidadempaque),0)" & vbTab
                    strCant &= " from etiquetaempaque ee inner join registrosurtido rs on ee.etiquetaempaque = rs.etiquetamaestra and ee.idbodega = rs.idbodega"
                    strCant &= " inner join DocumentoSalida DS on rs.IDDocumentoSalida = DS.IDDocumentoSalida and rs.idbodega = DS.IDBodega"
                    strCant &= " where rs.idembarque = '" & TextoSql(Me.txtIDEmbarque.Text.Trim) & "' and rs.idtipocontenedor <>1 and ds.iddestino = '" & TextoSql(strVariablesIDDestino) & "'"
                End If
            Else
                strCant = "select isnull(max(cantidadempaque),0)" & vbTab
                strCant &= " from etiquetaempaque ee inner join registrosurtido rs on ee.etiquetaempaque = rs.etiquetamaestra and ee.idbodega = rs.idbodega"
                strCant &= " inner join DocumentoSalida DS on rs.IDDocumentoSalida = DS.IDDocumentoSalida and rs.idbodega = DS.IDBodega"
                strCant &= " where rs.idembarque = '" & TextoSql(Me.txtIDEmbarque.Text.Trim) & "'"
                If strVariablesTipoAgrupacion = "Observacion" Then
                    strCant &= " and ds.observacion = '" & TextoSql(strVariablesIDDestino) & "'"
                Else
                    strCant &= " and ds.iddestino = '" & TextoSql(strVariablesIDDestino) & "'"
                End If

            End If

            intcantcaja = CInt(DBEmpaque.ObtienePrimerDato(strCant))



            ' Next box number: with boxes 1, 2 and 3 already on the shipment and destination, the
            ' max is 3 and this box becomes 4; the first box gets 0 + 1 = 1.
            intcantcaja = intcantcaja + 1

            strCant = "UPDATE EtiquetaEmpaque set CantidadEmpaque = '" & intcantcaja & "'"
            strCant &= " WHERE EtiquetaEmpaque = '" & TextoSql(txtEtiquetaEmpaque.Text) & "'"

            DBEmpaque.EjecutaQuery(strCant)

            Try
                ' Records the close with the box number. ValidaExisteEECerrada later finds a box
                ' above 0 and refuses a second close. A history failure is ignored.
                _HistEtiquetaEmpaque.RegistraHistEtiquetaEmpaque(txtIDEmbarque.Text.Trim, User.Identity.Name, EtiquetaEmpaque, intcantcaja, Me.lblIDTipoSalida.Text.Trim, intIDTipoContenedor, strVariablesTipoAgrupacion, "CIERRE ETIQUETAEMAPQUE")
            Catch ex As Exception

            End Try

            If DS.Tables(0).Rows.Count > 0 Then
                Dim strCodigoBarras As String = Nothing
                Dim strAutor As String = Nothing
                Dim strTitulo As String = Nothing
                Dim strCantidad As String = Nothing
                Dim intYGrid As Integer = 501
                Dim strEtiquetaGenerar As String = ""

                Dim intYGrid2 As Integer = 0
                Dim intX As Integer
                Dim intJ As Integer = 0
                Dim _ultimoRegistro As Integer = 0
                Dim _numeroRegistros As Integer = 0
                Dim _conteoRegistros As Integer = 0

                _conteoRegistros = DS.Tables(0).Rows.Count - 1

                ' Each page holds 17 content rows (indexes 0 to 16). Above 17 rows the page count
                ' is Ceiling(rows / 17): 40 rows give 3 pages of 17, 17 and 6. Up to 17 rows fit
                ' on one page.
                If DS.Tables(0).Rows.Count > 17 Then
                    _ultimoRegistro = CInt(Math.Ceiling(DS.Tables(0).Rows.Count / 17)) - 1
                    _numeroRegistros = 16
                Else
                    _numeroRegistros = DS.Tables(0).Rows.Count - 1
                End If


                ' The unit total covers all rows and is printed on every page.
                For intWhile As Integer = 0 To DS.Tables(0).Rows.Count - 1
                    strCantidad = DS.Tables(0).Rows(intWhile)!CantidadSurtida.ToString
                    intCantidad = CInt(intCantidad + CDbl(strCantidad))
                Next

                For intWhile As Integer = 0 To _ultimoRegistro
                    ' Each page is a complete label block with its own setup and ^XA to ^XZ,
                    ' appended to one text.
                    strEtiquetaGenerar &= Chr(16) & "CT~~CD,~CC^~CT~" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^XA~TA000~JSN^LT0^MNW^MTD^PON^PMN^LH0,0^JMA^PR4,4~SD15^JUS^LRN^CI0^XZ" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^XA" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^MMT" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^PW812" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^LL1015" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^LS0" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT644,297^A0N,39,40^FH\^FDA^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FO465,304^GB298,0,4^FS"
                    ' Reads rows from intJ, which carries on from the previous page. The loop
                    ' exits after _numeroRegistros + 1 lines, placing them from y 501 down in
                    ' 24-dot steps.
                    For intYGrid2 = 0 To _conteoRegistros
                        strCodigoBarras = DS.Tables(0).Rows(intJ)!EAN13.ToString
                        strAutor = DS.Tables(0).Rows(intJ)!Autor.ToString
                        strTitulo = DS.Tables(0).Rows(intJ)!Titulo.ToString
                        strCantidad = DS.Tables(0).Rows(intJ)!CantidadSurtida.ToString
                        strVariablesEM &= "^FT12," & intYGrid.ToString & "^A0N,20,19^FH\^FD" & strCodigoBarras.PadRight(15, CChar(" ")) & "^FS" & Chr(13) & Chr(10)
                        strVariablesEM &= "^FT184," & intYGrid.ToString & "^A0N,20,19^FH\^FD" & CStr(Mid(strAutor, 1, 15)).PadRight(15, CChar(" ")) & "^FS" & Chr(13) & Chr(10)
                        strVariablesEM &= "^FT334," & intYGrid.ToString & "^A0N,20,19^FH\^FD" & CStr(Mid(strTitulo, 1, 40)).PadRight(30, CChar(" ")) & "^FS" & Chr(13) & Chr(10)
                        strVariablesEM &= "^FT744," & intYGrid.ToString & "^A0N,20,19^FH\^FD" & strCantidad.ToString & "^FS" & Chr(13) & Chr(10)
                        intJ = intJ + 1
                        If intYGrid2 = _numeroRegistros Then
                            Exit For
                        End If
                        intYGrid = intYGrid + 24
                    Next
                    ' Remaining row count for the next page. With 40 rows it goes 39, then 22,
                    ' then 5, so the last page prints 6 lines, ending at row 40.
                    _conteoRegistros = _conteoRegistros - (_numeroRegistros + 1)
                    intYGrid = 501
                    strEtiquetaGenerar &= "^FT667,343^A0N,39,40^FH\^FD" & CStr(intCantidad) & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT452,210^A0N,23,24^FH\^FDTel." & DS.Tables(0).Rows(0)!Companiatelefono1.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FO10,215^GB789,0,3^FS" & vbCrLf
                    strEtiquetaGenerar &= "^FO10,441^GB789,0,2^FS" & vbCrLf
                    strEtiquetaGenerar &= "^FO11,474^GB789,0,5^FS" & vbCrLf
                    strEtiquetaGenerar &= "^FT452,181^A0N,23,24^FH\^FD" & DS.Tables(0).Rows(0)!Companiacodigopostal.ToString & " " & DS.Tables(0).Rows(0)!Companiaestadofederativo.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT468,259^A0N,39,40^FH\^FDPESO^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT466,298^A0N,39,40^FH\^FD" & DS.Tables(0).Rows(0)!peso.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT632,260^A0N,39,40^FH\^FDRUTA^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT11,201^A0N,23,24^FH\^FDTel." & DS.Tables(0).Rows(0)!BodegaTelefono1.ToString & " Fax." & DS.Tables(0).Rows(0)!BodegaFax.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT11,148^A0N,23,24^FH\^FD" & DS.Tables(0).Rows(0)!BodegaColoniaPoblacion.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT450,68^A0N,28,28^FH\^FDOficina Matriz^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT10,94^A0N,23,24^FH\^FD" & DS.Tables(0).Rows(0)!BodegaCalleNumero.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT454,150^A0N,23,24^FH\^FDCol." & DS.Tables(0).Rows(0)!CompaniaColoniaPoblacion.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT12,176^A0N,23,24^FH\^FD" & DS.Tables(0).Rows(0)!BodegaCodigoPostal.ToString & " " & DS.Tables(0).Rows(0)!BodegaEstadoFederativo.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT591,378^A0N,25,26^FH\^FD" & User.Identity.Name & "^FS" & Chr(13) & Chr(10)
                    ' A single recipient address prints the name and address cut to 40 characters
                    ' each; more than one prints VER INTERIOR.
                    If CInt(DS.Tables(0).Rows(0)!MultipleDest.ToString) = 1 Then
                        strEtiquetaGenerar &= "^FT11,292^A0N,12,19^FH\^FD" & Mid(DS.Tables(0).Rows(0)!DestinoNombre.ToString(), 1, 40) & "^FS" & Chr(13) & Chr(10)
                        strEtiquetaGenerar &= "^FT11,320^A0N,12,19^FH\^FD" & Mid(DS.Tables(0).Rows(0)!DestinoCallenumero.ToString(), 1, 40) & "^FS" & Chr(13) & Chr(10)
                        strEtiquetaGenerar &= "^FT14,351^A0N,12,19^FH\^FD" & Mid(DS.Tables(0).Rows(0)!DestinoColoniaPoblacion.ToString() & "  " & DS.Tables(0).Rows(0)!DestinoCodigoPostal.ToString(), 1, 40) & "^FS" & Chr(13) & Chr(10)
                        strEtiquetaGenerar &= "^FT13,381^A0N,12,19^FH\^FD" & Mid(DS.Tables(0).Rows(0)!DestinoEstadoFederativo.ToString() & " " & DS.Tables(0).Rows(0)!Destinopais.ToString(), 1, 40) & "^FS" & Chr(13) & Chr(10)
                    Else
                        strEtiquetaGenerar &= "^FT11,320^A0N,37,36^FH\^FD VER INTERIOR ^FS" & Chr(13) & Chr(10)
                    End If
                    strEtiquetaGenerar &= "^FT469,416^A0N,31,33^FH\^FDFolio:^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT467,379^A0N,34,36^FH\^FDUsuario:^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT453,93^A0N,23,24^FH\^FD" & DS.Tables(0).Rows(0)!CompaniaNota1.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT465,346^A0N,39,40^FH\^FDUNIDADES^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT10,69^A0N,28,28^FH\^FDCentro de Distribuci\A2n^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT451,121^A0N,23,24^FH\^FD" & DS.Tables(0).Rows(0)!CompaniaNota2.ToString() & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT12,263^A0N,39,40^FH\^FDREMITIDO A:^FS" & Chr(13) & Chr(10)
                    If CInt(DS.Tables(0).Rows(0)!MultipleDocto.ToString) = 1 Then

                        '>> Inicia Actualización para las etiquetas de Multidestino - 02feb2017
                        If intIDTipoContenedor <> 1 And Me.lblIDTipoSalida.Text = "4" Then
                            ' For exit type 4 with a container type other than 1, the label shows
                            ' DocumentoAlternativo, a large box number and a larger folio barcode,
                            ' and the product lines are left off.
                            strEtiquetaGenerar &= "^FT560,416^A0N,25,26^FH\^FD" & DS.Tables(0).Rows(0)!DocumentoAlternativo.ToString & "^FS" & Chr(13) & Chr(10)

                            strEtiquetaGenerar &= "^FT310,600^A0N,51,50^FH\^FD" & CStr(intcantcaja) & "^FS" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^FT295,550^A0N,45,45^FH\^FDCAJA^FS" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^BY3,3,150^FT25,800^BCN,,N,N" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^FD>:EV>" & DS.Tables(0).Rows(0)!etiquetaempaque.ToString & ">69^FS" & Chr(13) & Chr(10)
                        Else
                            ' Other boxes print the product lines of this page, the column titles,
                            ' the document id and a small folio barcode.
                            strEtiquetaGenerar &= strVariablesEM
                            strEtiquetaGenerar &= "^FT25,467^A0N,25,26^FH\^FDCODIGO^FS" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^FT181,467^A0N,25,26^FH\^FDAUTOR / TITULO^FS" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^FT682,466^A0N,25,26^FH\^FDCANTIDAD^FS" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^FT39,436^A0N,39,40^FH\^FDCONTENIDO:^FS" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^FT560,416^A0N,25,26^FH\^FD" & DS.Tables(0).Rows(0)!IDDocumentoSalida.ToString() & "^FS" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^FT48,1003^A0N,51,50^FH\^FD" & CStr(intcantcaja) & "^FS" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^FT23,960^A0N,45,45^FH\^FDCAJA^FS" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^BY1,3,34^FT154,1006^BCN,,N,N" & Chr(13) & Chr(10)
                            strEtiquetaGenerar &= "^FD>:EV>" & DS.Tables(0).Rows(0)!etiquetaempaque.ToString & ">69^FS" & Chr(13) & Chr(10)
                        End If
                        '<< Termina Actualización para las etiquetas de Multidestino - 02feb2017


                        strEtiquetaGenerar &= "^FT516,995^A0N,34,40^FH\^FD" & DS.Tables(0).Rows(0)!DocNota3.ToString & "^FS" & Chr(13) & Chr(10)
                    Else
                        strEtiquetaGenerar &= "^FT560,416^A0N,25,26^FH\^FDver interior^FS" & Chr(13) & Chr(10)
                        strEtiquetaGenerar &= "^FT516,995^A0N,34,40^FH\^FD VER INTERIOR ^FS" & Chr(13) & Chr(10)
                    End If
                    strEtiquetaGenerar &= "^FT7,121^A0N,23,24^FH\^FD" & DS.Tables(0).Rows(0)!BodegaContacto.ToString() & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT12,40^A0N,37,36^FH\^FD" & DS.Tables(0).Rows(0)!CompaniaRazonSocial.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FO23,919^GB755,0,2^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT160,956^A0N,34,40^FH\^FD" & DS.Tables(0).Rows(0)!etiquetaempaque.ToString & "^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^FT516,957^A0N,37,36^FH\^FDREFERENCIA^FS" & Chr(13) & Chr(10)
                    strEtiquetaGenerar &= "^PQ1,0,1,Y^XZ"

                    ' Cleared so the next page starts with only its own product lines.
                    strVariablesEM = ""

                Next

                Call _generarEtiqueta.generaEtiquetaEmpaqueTemp(strEtiquetaGenerar, 1)

                ' Resets the exit type to the "0" marker, so AceptarCantProducto re-derives it for
                ' the next box.
                Me.lblIDTipoSalida.Text = "0"
                _Variables.Elimina(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDTipoSalida")

                Call Common_Class.DisplayMsg(Me, "Empaque", "Empaque realizado correctamente.")
                ' limpiaControles decides whether the session continues with the same labels or
                ' all saved state is dropped.
                Call limpiaControles()

                _regresa = True

            End If

        Catch ex As Exception

            _regresa = False
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)

        Finally
            _Variables = Nothing
            _generarEtiqueta = Nothing
            DS = Nothing
            DBEmpaque = Nothing
        End Try

        Return _regresa
    End Function

    ''' <summary>
    ''' Restores the page from every saved variable of the user. It fills the label list, warehouse,
    ''' company, destination combo and selection, shipment, open label, detail and exit type, then
    ''' rebinds the grid and re-applies the container-type rule.
    ''' </summary>
    Private Sub cargaDatosIniciales()
        Dim _db As New DBNew_Class
        Dim resEtiquetamaestra As DataSet
        Dim sSql As String = Nothing
        Dim _NombreVariable As String = Nothing
        Dim EtiquetaMaestra As String = Nothing
        Dim _arreglos
        Dim _contador As Integer = 0
        Dim strTipoAgrupacion As String = Nothing
        Dim _Variables As New VariablesPC_Class

        Try
            ' The grouping type is read first, so the destination case can load the right
            ' destination list whatever order the rows arrive in.
            If CInt(_db.ObtienePrimerDato("select count(*) from variablespc where idusuario = '" & TextoSql(User.Identity.Name) & "' and nombrevariable = '/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion'")) > 0 Then
                strTipoAgrupacion = _Variables.ObtieneValor(User.Identity.Name, "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.TipoAgrupacion")
            End If

            ' sSql starts as Nothing, and & treats Nothing as an empty string.
            sSql = sSql & "select * from variablespc where idusuario = '" & TextoSql(User.Identity.Name) & "'"
            resEtiquetamaestra = _db.ObtienConsulta(sSql)

            If resEtiquetamaestra.Tables(0).Rows.Count > 0 Then
                For Each row As DataRow In resEtiquetamaestra.Tables(0).Rows
                    _NombreVariable = row!NombreVariable.ToString
                    ' Rebuilt for every row but always from the same saved list; the value after
                    ' the loop feeds the final refresh.
                    EtiquetaMaestra = creaArregloEtiquetaMaestra()

                    Select Case _NombreVariable
                        Case "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaMaestraLista"
                            'Llenar ListaBox con la Etiquetamaestra

                            Me.ListBox1.Items.Clear()
                            _arreglos = Split(row!valor.ToString, ",")
                            _contador = UBound(_arreglos)

                            Do While _contador >= 0
                                ' Saved "C,B,A" is added from the end, so the list box shows A, B,
                                ' C.
                                Me.ListBox1.Items.Add(_arreglos(_contador))
                                _contador = _contador - 1
                            Loop

                        Case "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDBodega"
                            Me.txtIDBodega.Text = row!valor.ToString()
                            If Not Me.txtIDBodega.Text = Nothing Then
                            End If

                        Case "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDCompania"
                            Me.txtIDCompania.Text = row!valor.ToString()

                        Case "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDestino"
                            If strTipoAgrupacion <> Nothing Then
                                If strTipoAgrupacion = "Observacion" Then
                                    ' Destinations are reloaded before the saved value is
                                    ' selected, so the value exists in the combo. An absent value
                                    ' throws and is reported by the Catch.
                                    Call cargaDestinosObservacion(EtiquetaMaestra)
                                Else
                                    Call cargaDestinos(EtiquetaMaestra)
                                End If
                            End If
                            Me.dpDestinos.SelectedValue = row!valor.ToString
                            Call cargaZona()

                        Case "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDEmbarque"
                            Me.txtIDEmbarque.Text = row!valor.ToString

                        Case "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.EtiquetaEmpaque"
                            Me.txtEtiquetaEmpaque.Text = row!valor.ToString

                        Case "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDDetalleEmbarque"
                            Me.lblIDDetalleEmbarque.Text = row!valor.ToString

                        Case "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.IDTipoSalida"
                            Me.lblIDTipoSalida.Text = row!valor.ToString()

                        Case "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.Impresora"


                    End Select
                Next
                ' Runs only when a saved list exists, and rebinds the grid for the restored
                ' destination.
                If EtiquetaMaestra <> Nothing Then
                    refreshGrid2(EtiquetaMaestra, Me.dpDestinos.SelectedValue)
                    RecorreGrid2("IDTipoContenedor") '09-09-2017
                End If
            End If


        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Returns the exit type of one of the shipment's documents, or 0 after showing an error.
    ''' </summary>
    Private Function ObtieneTipoSalida() As Integer
        Dim intRegresa As Integer = 0
        Dim strSQL As String = Nothing
        Dim _db As New DBNew_Class

        Try

            strSQL = "Select top 1 ds.IDTipoSalida from RegistroSurtido rs"
            strSQL &= " inner join DocumentoSalida ds on rs.IDDocumentoSalida = ds.IDDocumentoSalida "
            strSQL &= vbTab & "   and rs.IDCompania = ds.IDCompania"
            strSQL &= " where rs.IDEmbarque = '" & TextoSql(Me.txtIDEmbarque.Text.Trim) & "'"
            strSQL &= " group by rs.IDDocumentoSalida,ds.IDTipoSalida"
            intRegresa = CInt(_db.ObtienePrimerDato(strSQL))

        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)
        End Try

        Return intRegresa
    End Function

    ''' <summary>
    ''' True when any document referenced by the label's state 2, 3 or 4 rows has the given exit
    ''' type. For types {1, 3} and a search for 3 the result is True.
    ''' </summary>
    Private Function BuscaTipoSalida(ByVal EtiquetaMaestra As String, ByVal TipoSalidaBusca As Integer) As Boolean
        Dim blnResultado As Boolean = False
        Dim strSQL As String = Nothing
        Dim _db As New DBNew_Class
        Dim _Objds As DataSet

        Try

            strSQL = "Select ds.IDTipoSalida from RegistroSurtido rs"
            strSQL &= " inner join DocumentoSalida ds on rs.IDDocumentoSalida = ds.IDDocumentoSalida "
            strSQL &= vbTab & "   and rs.IDCompania = ds.IDCompania"
            strSQL &= " where rs.EtiquetaMaestra = '" & TextoSql(EtiquetaMaestra) & "' and rs.IDEstadoRegistroSurtido in(2,3,4)"
            strSQL &= " group by rs.IDDocumentoSalida,ds.IDTipoSalida"
            _Objds = _db.ObtienConsulta(strSQL)
            If _Objds.Tables(0).Rows.Count > 0 Then
                For Each row As DataRow In _Objds.Tables(0).Rows
                    If CDbl(row!IDTipoSalida.ToString) = TipoSalidaBusca Then
                        blnResultado = True
                    End If
                Next
            End If


        Catch ex As Exception
            Call Common_Class.DisplayMsg(Me, "Empaque", ex.Message)
        Finally
            _db = Nothing
            _Objds = Nothing
        End Try

        Return blnResultado
    End Function
    ''' <summary>
    ''' Marks a shipment detail ready to close. When the detail has tasks,
    ''' TotalTareasEmbarqueTerminadas and the ready-to-close count are both 0 and the detail loads,
    ''' its shipment and picking states become SurtidoCargandoListoCierre. A truck-loading detail
    ''' with no unloaded rows also becomes Cargado. No tasks or a failed load give False and leave
    ''' _MsgError as it was.
    ''' </summary>
    Private Function ValidaListoCierre(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Integer) As Boolean
        Dim blnResultado As Boolean = False
        Dim objDetEmb As New DetalleEmbarque_Class
        Dim _objDetTarS As New DetalleTareaSurtido_Class
        Dim _objRegSur As New RegistroSurtido_Class
        Dim intPendientes As Integer
        Dim intTareas As Integer
        Dim intPendientesLC As Integer
        Dim blnExisteTareas As Boolean = False

        _objDetTarS.IDEmbarque = IDEmbarque
        _objDetTarS.IDDetalleEmbarque = IDDetalleEmbarque

        ' A count of 0 skips every update and returns False.
        intPendientes = _objDetTarS.TotalTareasEmbarque

        _objRegSur.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)

        intTareas = _objDetTarS.TotalTareasEmbarqueTerminadas
        _objRegSur.IDEmbarque = IDEmbarque.ToString
        _objRegSur.IDDetalleEmbarque = CInt(IDDetalleEmbarque.ToString)

        ' Count of stock rows for this shipment detail that still block the ready-to-close state.
        intPendientesLC = CInt(_objRegSur.CuentaPorCondicion(RegistroSurtido_Class.OpcionCuenta.CuentaListoCierre))

        If intPendientes > 0 Then

            objDetEmb.IDEmbarque = IDEmbarque.ToString
            objDetEmb.IDDetalleEmbarque = CLng(IDDetalleEmbarque.ToString)
            objDetEmb.SeleccionaProceso()

            If Not objDetEmb.Err Then

                If intTareas = 0 And intPendientesLC = 0 Then
                    objDetEmb.IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre
                    objDetEmb.IDEstadoSurtido = EstadoEmbarque.SurtidoCargandoListoCierre
                    If objDetEmb.CargaCamion = "SI" Then
                        If _objRegSur.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.SinCargarParaEmbarque) = 0 Then
                            objDetEmb.IDEstadoCarga = EstadoCarga.Cargado
                        End If
                    End If
                    objDetEmb.Modifica()
                    If objDetEmb.Err Then
                        _MsgError = "Error. " & _
                        objDetEmb.ErrorStr
                    Else
                        blnResultado = True
                    End If
                Else
                    ' With work still pending nothing is changed, but True is returned so the
                    ' caller reports a successful pack.
                    blnResultado = True
                End If

            End If

        End If

        Return blnResultado
    End Function
End Class
