' Builds the text of a SQL query over output documents from a grid of checkboxes and shows it to
' the user in txtConsulta. On every load, ValidaPermisos checks the user's rights through
' Seguridad_Class and decides which buttons are visible. The query is built only when cmdArmarDS
' is clicked. The click handler collects the ticked columns in lblCampos, writes the matching
' joins to From and a fixed filter to Where, then appends the grouping list from AgrupadoDS so
' that every selected column is also grouped. The click handler, AgrupadoDS and CamposDS all walk
' the checkboxes in the same order, so a new column must be added to all three at the same
' position.
Imports System.Data.SqlClient
Imports itextsharp.text
Partial Public Class PDF_CamposSalida
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs before Load. InitializeComponent is the designer hook and holds no statements, so this
    ''' step sets nothing up beyond calling it.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#Region " Codigo generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere la llamada a este método.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object
#End Region
    ''' <summary>
    ''' Clears the identifier, name and query text boxes so the form starts blank. It touches only
    ''' these text boxes, not the checkboxes, the built labels or the buttons.
    ''' </summary>
    Private Sub Inicializa()
        txtIDPDF.Text = Nothing  ' inicializamos todos los controles
        txtNombre.Text = Nothing
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDCompania.Text = Nothing
        txtNombreCompania.Text = Nothing
        txtConsulta.Text = Nothing
    End Sub
    ''' <summary>
    ''' Called from Page_Load on every request, first-time and postback alike. Click handlers run
    ''' after Load, so button visibility always reflects the current user's rights before any click
    ''' is handled.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim Security As New Seguridad_Class
        ' EliminaCookie is called only on postbacks, and always before the access check. On the
        ' first request the cookie is left as it is.
        If Page.IsPostBack Then
            Security.EliminaCookie(Page)
        End If
        ' Verificamos si tiene acceso a para ver la forma
        If Security.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203) = False Then
            ' Response.Redirect with a single argument ends the response, so the visibility
            ' settings below are reached only by users who pass the five-argument check.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else

            ' QueryString.Get returns Nothing when IDPDF is absent, and VB compares Nothing as an
            ' empty string. So only the literal value 0 takes the second branch; a missing
            ' parameter or any other value takes the first one.
            If Page.Request.QueryString.Get("IDPDF") <> "0" Then    ' si está vacío el ID, está insertando
                ' Accept is shown only when the six-argument Valida call with 4 succeeds. The
                ' other branch asks the same question with 2, so each case hangs on a different
                ' right.
                cmdAceptar.Visible = Security.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203, 4)
            Else
                cmdAceptar.Visible = Security.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203, 2)
            End If
            ' The delete button's visibility is set the same way whichever branch ran above, with
            ' 3 as the last argument.
            cmdBorrar.Visible = Security.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203, 3)
        End If
        ' Security is a local variable, so setting it to Nothing only drops this method's own
        ' reference.
        Security = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        ' Permissions are checked on every load, but the user name label is written only on the
        ' first request, not on postbacks.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
        End If

    End Sub

    'SubForma DocumentoSalida
    Private Sub cmdArmarDS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdArmarDS.Click
        ' The query box and the column list are emptied first, so each click rebuilds the query
        ' from scratch instead of adding to a previous build.
        txtConsulta.Text = Nothing
        lblCampos.Text = Nothing
        ' Each line adds one column when its box is ticked. The inner IIf puts a comma in front
        ' only if the list already holds something, so the first ticked column gets just a leading
        ' space. For example, ticking only the document ID and lot boxes gives "
        ' DS.IDDocumentoSalida, DetS.Lote". This first line assigns instead of appending.
        lblCampos.Text = IIf(chkIDDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDDocumentoSalida", " DS.IDDocumentoSalida"), Nothing)
        lblCampos.Text += IIf(chkIDBodegaDs.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDBodega", " DS.IDBodega"), Nothing)
        ' Each name column gets an alias such as NombreBodega or NombreCompania, so the several
        ' Nombre columns taken from different lookup tables stay distinct in the result.
        lblCampos.Text += IIf(chkNomBodegaDS.Checked, IIf(lblCampos.Text <> Nothing, ",B.Nombre as NombreBodega", " B.Nombre as NombreBodega"), Nothing)
        lblCampos.Text += IIf(chkIDCompDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDCompania", " DS.IDCompania"), Nothing)
        lblCampos.Text += IIf(chkNomCompaniaDs.Checked, IIf(lblCampos.Text <> Nothing, ", C.Nombre as NombreCompania", " C.Nombre as NombreCompania"), Nothing)
        lblCampos.Text += IIf(chkTipoSalidaDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDTipoSalida", " DS.IDTipoSalida"), Nothing)
        lblCampos.Text += IIf(chkNombreSalDS.Checked, IIf(lblCampos.Text <> Nothing, ", T.Nombre as NombreTipoIngreso", " T.Nombre as NombreTipoIngreso"), Nothing)
        lblCampos.Text += IIf(chkIDDestDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDDestino", " DS.IDDestino"), Nothing)
        lblCampos.Text += IIf(chkNomDest.Checked, IIf(lblCampos.Text <> Nothing, ", O.Nombre as NombreOrigen", " O.Nombre as NombreOrigen"), Nothing)
        lblCampos.Text += IIf(chkDocAltDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.DocumentoAlternativo", " DS.DocumentoAlternativo"), Nothing)
        lblCampos.Text += IIf(chkDocRefDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.DocumentoReferencia", " DS.DocumentoReferencia"), Nothing)
        lblCampos.Text += IIf(chkFechaDocDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.FechaDocumento", " DS.FechaDocumento"), Nothing)
        lblCampos.Text += IIf(chkFecFinDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.FechaFin", " DS.FechaFin"), Nothing)
        lblCampos.Text += IIf(chkObsDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.Observacion as ObservacionCab", " DS.Observacion as ObservacionCab"), Nothing)
        lblCampos.Text += IIf(chkNota1DS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.Nota1 as Nota1Cab", " DS.Nota1 as Nota1Cab"), Nothing)
        lblCampos.Text += IIf(chkNota2DS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.Nota2 as Nota2Cab", " DS.Nota2 as Nota2Cab"), Nothing)

        '     Detalle de Salida

        lblCampos.Text += IIf(chkDetDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.IDDetalleSalida", " DetS.IDDetalleSalida"), Nothing)
        ' Line-item columns come from DetS. Those that share a name with header columns
        ' (Observacion, Nota1, Nota2) get Det aliases, so they do not clash with the Cab ones
        ' above or the TC ones below.
        lblCampos.Text += IIf(chkIDProductoDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.IDProducto", " DetS.IDProducto"), Nothing)
        lblCampos.Text += IIf(chkNomProductoDS.Checked, IIf(lblCampos.Text <> Nothing, ", P.Nombre as NombreProducto", " P.Nombre as NombreProducto"), Nothing)
        lblCampos.Text += IIf(chkTipoLoteDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.TipoLote", " DetS.TipoLote"), Nothing)
        lblCampos.Text += IIf(chkLoteDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.Lote", " DetS.Lote"), Nothing)
        lblCampos.Text += IIf(chkCantReqDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.CantidadRequerida", " DetS.CantidadRequerida"), Nothing)
        lblCampos.Text += IIf(chkCantSurtDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.CantidadSurtida", " DetS.CantidadSurtida"), Nothing)
        lblCampos.Text += IIf(chkObsDetDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.Observacion as ObservacionDet", " DetS.Observacion as ObservacionDet"), Nothing)
        lblCampos.Text += IIf(chkNota1DetDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.Nota1 as Nota1Det", " DetS.Nota1 as Nota1Det"), Nothing)
        lblCampos.Text += IIf(chkNota2DetDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.Nota2 as Nota2Det", " DetS.Nota2 as Nota2Det"), Nothing)
        lblCampos.Text += IIf(chkIDEdoCalDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.IDEstadoCalidad", " DetS.IDEstadoCalidad"), Nothing)
        lblCampos.Text += IIf(chkNombreEdoCalDS.Checked, IIf(lblCampos.Text <> Nothing, ", EC.Nombre as NombreEstadoCalidad", " EC.Nombre as NombreEstadoCalidad"), Nothing)
        lblCampos.Text += IIf(chkIDEmbarqueDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.IDEmbarque", " DetS.IDEmbarque"), Nothing)
        ' Transacconjunto

        lblCampos.Text += IIf(chkConjuntoDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDConjunto", " TC.IDConjunto"), Nothing)
        lblCampos.Text += IIf(chkFechaHoraDS.Checked, IIf(lblCampos.Text <> Nothing, ",TC.FechaHora", " TC.FechaHora"), Nothing)
        lblCampos.Text += IIf(chkUsuarioDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDUsuario", " TC.IDUsuario"), Nothing)
        ' The transaction set's quality-state and product IDs get a TC suffix because DetS has
        ' columns with the same names.
        lblCampos.Text += IIf(chkEdoCalDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDEstadoCalidad as IDEstadoCalidadTC", " TC.IDEstadoCalidad as IDEstadoCalidadTC"), Nothing)
        lblCampos.Text += IIf(chkIDProdDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDProducto as IDProductoTC", " TC.IDProducto as IDProductoTC"), Nothing)
        lblCampos.Text += IIf(chkLIntDS.Checked, IIf(lblCampos.Text <> Nothing, ",TC.LoteInterno", " TC.LoteInterno"), Nothing)
        lblCampos.Text += IIf(chkLFabDSTC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.LoteFabricante", " TC.LoteFabricante"), Nothing)
        lblCampos.Text += IIf(chkLProvDSTC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.LoteProveedor", " TC.LoteProveedor"), Nothing)
        ' The extra spaces in some of these literals only pad the text and have no effect on the
        ' SQL.
        lblCampos.Text += IIf(chkCantidadDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.Cantidad", "  TC.Cantidad"), Nothing)
        lblCampos.Text += IIf(chkObsTCDS.Checked, IIf(lblCampos.Text <> Nothing, ",  TC.Observacion as ObservacionTC", " TC.Observacion as ObservacionTC"), Nothing)
        lblCampos.Text += IIf(chkNota1TCDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.Nota1 as Nota1TC", " TC.Nota1 as Nota1TC"), Nothing)
        lblCampos.Text += IIf(chkNota2TCDS.Checked, IIf(lblCampos.Text <> Nothing, ",  TC.Nota2 as Nota2TC", "  TC.Nota2 as Nota2TC"), Nothing)
        lblCampos.Text += IIf(chkPedimentoDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.Pedimento", " TC.Pedimento"), Nothing)
        lblCampos.Text += IIf(chkFechaPedimentoDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.FechaPedimento", " TC.FechaPedimento"), Nothing)

        ' The table list replaces the label's text, so a second build starts again from FROM. The
        ' trailing space keeps the next JOIN apart from the alias.
        From.Text = "FROM DocumentoSalida DS "
        ' Each lookup join is added only when its name column is ticked. Ticking an ID box alone
        ' never joins the lookup table, because the ID is read straight from DS.
        If chkNomBodegaDS.Checked Then
            ' The name columns come through LEFT JOINs, so a document with no matching warehouse,
            ' company, type or destination row still appears, with NULL names.
            From.Text += "Left Join Bodega B on DS.IDBodega=B.IDBodega"
        End If
        If chkNomCompaniaDs.Checked Then
            From.Text += " Left Join Compania C on DS.IDCompania=C.IDCompania"
        End If

        If chkNombreSalDS.Checked Then
            From.Text += " Left Join TipoSalida T on DS.IDTipoSalida=T.IDTipoSalida"
        End If
        If chkNomDest.Checked Then
            From.Text += " Left Join Destino O on DS.IDDestino=O.IDDestino"
        End If
        ' The line table is joined when any line-item or transaction-set column is ticked. This
        ' includes the product name and quality-state name, whose joins below refer to DetS, and the
        ' TC columns, whose ON clause does too. It is joined on both document and company.
        If chkDetDS.Checked Or chkIDProductoDS.Checked Or chkNomProductoDS.Checked Or chkTipoLoteDS.Checked Or chkLoteDS.Checked Or chkCantReqDS.Checked Or chkCantSurtDS.Checked Or chkObsDetDS.Checked Or chkNota1DetDS.Checked Or chkNota2DetDS.Checked Or chkIDEdoCalDS.Checked Or chkNombreEdoCalDS.Checked Or chkIDEmbarqueDS.Checked _
            Or chkConjuntoDS.Checked Or chkFechaHoraDS.Checked Or chkUsuarioDS.Checked Or chkEdoCalDS.Checked Or chkIDProdDS.Checked Or chkLIntDS.Checked Or chkLFabDSTC.Checked Or chkLProvDSTC.Checked Or chkCantidadDS.Checked Or chkObsTCDS.Checked Or chkNota1TCDS.Checked Or chkNota2TCDS.Checked Or chkPedimentoDS.Checked Or chkFechaPedimentoDS.Checked Then
            ' Joining the lines turns one row per document into one row per line item. A document
            ' without lines still yields a single row, with NULL in the line columns.
            From.Text += " Left Join DetalleSalida DetS on DS.IDDocumentoSalida=DetS.IDDocumentoSalida and DS.IDCompania=DetS.IDCompania "
        End If
        ' Product is matched on company as well as ID, so products that share an ID across
        ' companies are not mixed together.
        If chkNomProductoDS.Checked Then
            From.Text += " Left Join Producto P on DetS.IDProducto=P.IDProducto and DetS.IDCompania=P.IDCompania"
        End If
        ' The quality-state lookup is matched on its ID alone, with no company condition.
        If chkNombreEdoCalDS.Checked Then
            From.Text += " Left Join EstadoCalidad EC on DetS.IDEstadoCalidad=EC.IDEstadoCalidad"
        End If
        ' The ON clause below uses DetS columns; the DetalleSalida join above is added for these
        ' boxes too.
        If chkConjuntoDS.Checked Or chkFechaHoraDS.Checked Or chkUsuarioDS.Checked Or chkEdoCalDS.Checked Or chkIDProdDS.Checked Or chkLIntDS.Checked Or chkLFabDSTC.Checked Or chkLProvDSTC.Checked Or chkCantidadDS.Checked Or chkObsTCDS.Checked Or chkNota1TCDS.Checked Or chkNota2TCDS.Checked Or chkPedimentoDS.Checked Or chkFechaPedimentoDS.Checked Then
            ' The derived table merges current and historical transaction-set rows with UNION ALL,
            ' which keeps a row from each table even when both hold the same one. Only rows with
            ' transaction type 2 are taken. Because each side uses Select *, the two tables must
            ' have matching column lists for the union to run.
            From.Text += " Left Join (Select * from Transconjunto  where idTipoTransaccion=2"
            From.Text += "  union all"
            ' The alias TC applies to the whole merged set, so the select and grouping lists refer
            ' to it exactly as they would to a table.
            From.Text += " Select * from HistTransconjunto  where idTipoTransaccion=2) TC on "
            ' Transaction rows are matched to the document by document, warehouse and company, and
            ' to the line by detail and sub-detail IDs. A single line can therefore expand into
            ' several rows, one for each matching transaction.
            From.Text += " DS.IDDocumentoSalida=TC.IDDocumentoSalida and DS.IDBodega=TC.IDBodega and DS.IDCompania=TC.IDCompania and DetS.IDDetalleSalida=TC.IDDetalleSalida and  DetS.IDSubDetalleSalida=TC.IDSubDetalleSalida "
        End If

        ' The filter holds the literal token #Documento# inside quotes. Nothing in this handler
        ' replaces it, so the built text carries the token exactly as written.
        Where.Text = "WHERE DS.IDDocumentoSalida='#Documento#' "


        ' The parts are joined with single spaces, except that the AgrupadoDS list follows
        ' Group.Text directly. The leading space of the list's first entry serves as the separator
        ' there. The result is only shown in txtConsulta; this handler does not run it.
        txtConsulta.Text = Seleciona.Text + " " + lblCampos.Text + " " + From.Text + " " + Where.Text + " " + Group.Text + AgrupadoDS()
    End Sub

    ''' <summary>
    ''' Returns the grouping list. It holds the same columns in the same order as the click handler,
    ''' but as table-qualified expressions without aliases, since a grouping clause takes
    ''' expressions. Because every selected column is also grouped, rows that repeat exactly, such
    ''' as those produced by the line and transaction joins, collapse into one. With no box ticked
    ''' it returns an empty string.
    ''' </summary>
    Private Function AgrupadoDS() As String
        Dim Newwhere As String = ""
        ' Newwhere starts as an empty string, which VB treats as equal to Nothing, so the first
        ' ticked column still gets no comma in front of it.
        Newwhere += IIf(chkIDDS.Checked, IIf(Newwhere <> Nothing, ", DS.IDDocumentoSalida", " DS.IDDocumentoSalida"), Nothing)
        Newwhere += IIf(chkIDBodegaDs.Checked, IIf(Newwhere <> Nothing, ", DS.IDBodega", " DS.IDBodega"), Nothing)
        ' Name columns are grouped by their qualified expressions (B.Nombre, C.Nombre and so on)
        ' rather than their select aliases. The trailing spaces only pad the text.
        Newwhere += IIf(chkNomBodegaDS.Checked, IIf(Newwhere <> Nothing, ",B.Nombre ", " B.Nombre "), Nothing)
        Newwhere += IIf(chkIDCompDS.Checked, IIf(Newwhere <> Nothing, ", DS.IDCompania", " DS.IDCompania"), Nothing)
        Newwhere += IIf(chkNomCompaniaDs.Checked, IIf(Newwhere <> Nothing, ", C.Nombre ", " C.Nombre "), Nothing)
        Newwhere += IIf(chkTipoSalidaDS.Checked, IIf(Newwhere <> Nothing, ", DS.IDTipoSalida", " DS.IDTipoSalida"), Nothing)
        Newwhere += IIf(chkNombreSalDS.Checked, IIf(Newwhere <> Nothing, ", T.Nombre  ", " T.Nombre  "), Nothing)
        Newwhere += IIf(chkIDDestDS.Checked, IIf(Newwhere <> Nothing, ", DS.IDDestino ", " DS.IDDestino"), Nothing)
        Newwhere += IIf(chkNomDest.Checked, IIf(Newwhere <> Nothing, ", O.Nombre ", " O.Nombre "), Nothing)
        Newwhere += IIf(chkDocAltDS.Checked, IIf(Newwhere <> Nothing, ", DS.DocumentoAlternativo", " DS.DocumentoAlternativo"), Nothing)
        Newwhere += IIf(chkDocRefDS.Checked, IIf(Newwhere <> Nothing, ", DS.DocumentoReferencia", " DS.DocumentoReferencia"), Nothing)
        Newwhere += IIf(chkFechaDocDS.Checked, IIf(Newwhere <> Nothing, ", DS.FechaDocumento", " DS.FechaDocumento"), Nothing)
        Newwhere += IIf(chkFecFinDS.Checked, IIf(Newwhere <> Nothing, ", DS.FechaFin", " DS.FechaFin"), Nothing)
        Newwhere += IIf(chkObsDS.Checked, IIf(Newwhere <> Nothing, ", DS.Observacion", " DS.Observacion"), Nothing)
        Newwhere += IIf(chkNota1DS.Checked, IIf(Newwhere <> Nothing, ", DS.Nota1 ", " DS.Nota1 "), Nothing)
        Newwhere += IIf(chkNota2DS.Checked, IIf(Newwhere <> Nothing, ", DS.Nota2 ", " DS.Nota2 "), Nothing)

        '     Detalle de Salida

        Newwhere += IIf(chkDetDS.Checked, IIf(Newwhere <> Nothing, ", DetS.IDDetalleSalida", " DetS.IDDetalleSalida"), Nothing)
        Newwhere += IIf(chkIDProductoDS.Checked, IIf(Newwhere <> Nothing, ", DetS.IDProducto", " DetS.IDProducto"), Nothing)
        Newwhere += IIf(chkNomProductoDS.Checked, IIf(Newwhere <> Nothing, ", P.Nombre  ", " P.Nombre   "), Nothing)
        Newwhere += IIf(chkTipoLoteDS.Checked, IIf(Newwhere <> Nothing, ", DetS.TipoLote", " DetS.TipoLote"), Nothing)
        Newwhere += IIf(chkLoteDS.Checked, IIf(Newwhere <> Nothing, ", DetS.Lote", " DetS.Lote"), Nothing)
        Newwhere += IIf(chkCantReqDS.Checked, IIf(Newwhere <> Nothing, ", DetS.CantidadRequerida", " DetS.CantidadRequerida"), Nothing)
        Newwhere += IIf(chkCantSurtDS.Checked, IIf(Newwhere <> Nothing, ", DetS.CantidadSurtida", " DetS.CantidadSurtida"), Nothing)
        Newwhere += IIf(chkObsDetDS.Checked, IIf(Newwhere <> Nothing, ", DetS.Observacion", " DetS.Observacion"), Nothing)
        Newwhere += IIf(chkNota1DetDS.Checked, IIf(Newwhere <> Nothing, ", DetS.Nota1", " DetS.Nota1"), Nothing)
        Newwhere += IIf(chkNota2DetDS.Checked, IIf(Newwhere <> Nothing, ", DetS.Nota2", " DetS.Nota2"), Nothing)
        Newwhere += IIf(chkIDEdoCalDS.Checked, IIf(Newwhere <> Nothing, ", DetS.IDEstadoCalidad", " DetS.IDEstadoCalidad"), Nothing)
        Newwhere += IIf(chkNombreEdoCalDS.Checked, IIf(Newwhere <> Nothing, ", EC.Nombre ", " EC.Nombre  "), Nothing)
        Newwhere += IIf(chkIDEmbarqueDS.Checked, IIf(Newwhere <> Nothing, ", DetS.IDEmbarque ", " DetS.IDEmbarque  "), Nothing)
        ' Transacconjunto

        Newwhere += IIf(chkConjuntoDS.Checked, IIf(Newwhere <> Nothing, ", TC.IDConjunto", " TC.IDConjunto"), Nothing)
        Newwhere += IIf(chkFechaHoraDS.Checked, IIf(Newwhere <> Nothing, ",TC.FechaHora", " TC.FechaHora"), Nothing)
        Newwhere += IIf(chkUsuarioDS.Checked, IIf(Newwhere <> Nothing, ", TC.IDUsuario", " TC.IDUsuario"), Nothing)
        ' TC.IDEstadoCalidad and TC.IDProducto stay table-qualified, which keeps them apart from
        ' the DetS columns of the same name in the grouping.
        Newwhere += IIf(chkEdoCalDS.Checked, IIf(Newwhere <> Nothing, ", TC.IDEstadoCalidad ", " TC.IDEstadoCalidad "), Nothing)
        Newwhere += IIf(chkIDProdDS.Checked, IIf(Newwhere <> Nothing, ", TC.IDProducto ", " TC.IDProducto "), Nothing)
        Newwhere += IIf(chkLIntDS.Checked, IIf(Newwhere <> Nothing, ",TC.LoteInterno", " TC.LoteInterno"), Nothing)
        Newwhere += IIf(chkLFabDSTC.Checked, IIf(Newwhere <> Nothing, ", TC.LoteFabricante", " TC.LoteFabricante"), Nothing)
        Newwhere += IIf(chkLProvDSTC.Checked, IIf(Newwhere <> Nothing, ", TC.LoteProveedor", " TC.LoteProveedor"), Nothing)
        Newwhere += IIf(chkCantidadDS.Checked, IIf(Newwhere <> Nothing, ", TC.Cantidad", "  TC.Cantidad"), Nothing)
        Newwhere += IIf(chkObsTCDS.Checked, IIf(Newwhere <> Nothing, ",  TC.Observacion ", " TC.Observacion "), Nothing)
        Newwhere += IIf(chkNota1TCDS.Checked, IIf(Newwhere <> Nothing, ", TC.Nota1 ", " TC.Nota1 "), Nothing)
        Newwhere += IIf(chkNota2TCDS.Checked, IIf(Newwhere <> Nothing, ",  TC.Nota2 ", "  TC.Nota2 "), Nothing)
        Newwhere += IIf(chkPedimentoDS.Checked, IIf(Newwhere <> Nothing, ", TC.Pedimento", " TC.Pedimento"), Nothing)
        Newwhere += IIf(chkFechaPedimentoDS.Checked, IIf(Newwhere <> Nothing, ", TC.FechaPedimento", " TC.FechaPedimento"), Nothing)
        Return Newwhere
    End Function
    ''' <summary>
    ''' Returns the ticked columns without table prefixes, in the same checkbox order as the select
    ''' list. The name columns appear under their select aliases, such as NombreBodega and
    ''' NombreProducto, and the other columns under their bare names.
    ''' </summary>
    Private Function CamposDS() As String
        Dim Newwhere As String = Nothing
        ' Newwhere starts as Nothing and this first line assigns rather than appends, so the list
        ' is built fresh on each call.
        Newwhere = IIf(chkIDDS.Checked, IIf(Newwhere <> Nothing, ", IDDocumentoSalida", " IDDocumentoSalida"), Nothing)
        Newwhere += IIf(chkIDBodegaDs.Checked, IIf(Newwhere <> Nothing, ", IDBodega", " IDBodega"), Nothing)
        Newwhere += IIf(chkNomBodegaDS.Checked, IIf(Newwhere <> Nothing, ",NombreBodega ", " NombreBodega"), Nothing)
        Newwhere += IIf(chkIDCompDS.Checked, IIf(Newwhere <> Nothing, ", IDCompania", " IDCompania"), Nothing)
        Newwhere += IIf(chkNomCompaniaDs.Checked, IIf(Newwhere <> Nothing, ", NombreCompania ", " NombreCompania"), Nothing)
        Newwhere += IIf(chkTipoSalidaDS.Checked, IIf(Newwhere <> Nothing, ", IDTipoSalida", " IDTipoSalida"), Nothing)
        Newwhere += IIf(chkNombreSalDS.Checked, IIf(Newwhere <> Nothing, ", NombreTipoIngreso ", " NombreTipoIngreso "), Nothing)
        Newwhere += IIf(chkIDDestDS.Checked, IIf(Newwhere <> Nothing, ", IDDestino ", " IDDestino"), Nothing)
        Newwhere += IIf(chkNomDest.Checked, IIf(Newwhere <> Nothing, ", NombreOrigen ", " NombreOrigen "), Nothing)
        Newwhere += IIf(chkDocAltDS.Checked, IIf(Newwhere <> Nothing, ", DocumentoAlternativo", " DocumentoAlternativo"), Nothing)
        Newwhere += IIf(chkDocRefDS.Checked, IIf(Newwhere <> Nothing, ", DocumentoReferencia", " DocumentoReferencia"), Nothing)
        Newwhere += IIf(chkFechaDocDS.Checked, IIf(Newwhere <> Nothing, ", FechaDocumento", " FechaDocumento"), Nothing)
        Newwhere += IIf(chkFecFinDS.Checked, IIf(Newwhere <> Nothing, ", FechaFin", " FechaFin"), Nothing)
        Newwhere += IIf(chkObsDS.Checked, IIf(Newwhere <> Nothing, ", Observacion", " Observacion"), Nothing)
        Newwhere += IIf(chkNota1DS.Checked, IIf(Newwhere <> Nothing, ", Nota1 ", " Nota1 "), Nothing)
        Newwhere += IIf(chkNota2DS.Checked, IIf(Newwhere <> Nothing, ", Nota2 ", " Nota2 "), Nothing)

        '     Detalle de Salida

        Newwhere += IIf(chkDetDS.Checked, IIf(Newwhere <> Nothing, ", IDDetalleSalida", " IDDetalleSalida"), Nothing)
        Newwhere += IIf(chkIDProductoDS.Checked, IIf(Newwhere <> Nothing, ", IDProducto", " IDProducto"), Nothing)
        Newwhere += IIf(chkNomProductoDS.Checked, IIf(Newwhere <> Nothing, ", NombreProducto  ", " NombreProducto  "), Nothing)
        Newwhere += IIf(chkTipoLoteDS.Checked, IIf(Newwhere <> Nothing, ", TipoLote", " TipoLote"), Nothing)
        Newwhere += IIf(chkLoteDS.Checked, IIf(Newwhere <> Nothing, ", Lote", " Lote"), Nothing)
        Newwhere += IIf(chkCantReqDS.Checked, IIf(Newwhere <> Nothing, ", CantidadRequerida", " CantidadRequerida"), Nothing)
        Newwhere += IIf(chkCantSurtDS.Checked, IIf(Newwhere <> Nothing, ", CantidadSurtida", " CantidadSurtida"), Nothing)
        ' With prefixes removed, some entries share a name. For example, Observacion, Nota1,
        ' Nota2, IDProducto and IDEstadoCalidad can each appear more than once when boxes from
        ' different sections are ticked.
        Newwhere += IIf(chkObsDetDS.Checked, IIf(Newwhere <> Nothing, ", Observacion", " Observacion"), Nothing)
        Newwhere += IIf(chkNota1DetDS.Checked, IIf(Newwhere <> Nothing, ", Nota1", " Nota1"), Nothing)
        Newwhere += IIf(chkNota2DetDS.Checked, IIf(Newwhere <> Nothing, ", Nota2", " Nota2"), Nothing)
        Newwhere += IIf(chkIDEdoCalDS.Checked, IIf(Newwhere <> Nothing, ", IDEstadoCalidad", " IDEstadoCalidad"), Nothing)
        Newwhere += IIf(chkNombreEdoCalDS.Checked, IIf(Newwhere <> Nothing, ", NombreEstadoCalidad ", " NombreEstadoCalidad  "), Nothing)
        Newwhere += IIf(chkIDEmbarqueDS.Checked, IIf(Newwhere <> Nothing, ", IDEmbarque ", " IDEmbarque  "), Nothing)
        ' Transacconjunto

        Newwhere += IIf(chkConjuntoDS.Checked, IIf(Newwhere <> Nothing, ", IDConjunto", " IDConjunto"), Nothing)
        Newwhere += IIf(chkFechaHoraDS.Checked, IIf(Newwhere <> Nothing, ",FechaHora", " FechaHora"), Nothing)
        Newwhere += IIf(chkUsuarioDS.Checked, IIf(Newwhere <> Nothing, ", IDUsuario", " IDUsuario"), Nothing)
        Newwhere += IIf(chkEdoCalDS.Checked, IIf(Newwhere <> Nothing, ", IDEstadoCalidad ", " IDEstadoCalidad "), Nothing)
        Newwhere += IIf(chkIDProdDS.Checked, IIf(Newwhere <> Nothing, ", IDProducto ", " IDProducto "), Nothing)
        Newwhere += IIf(chkLIntDS.Checked, IIf(Newwhere <> Nothing, ",LoteInterno", " LoteInterno"), Nothing)
        Newwhere += IIf(chkLFabDSTC.Checked, IIf(Newwhere <> Nothing, ", LoteFabricante", " LoteFabricante"), Nothing)
        Newwhere += IIf(chkLProvDSTC.Checked, IIf(Newwhere <> Nothing, ", LoteProveedor", " LoteProveedor"), Nothing)
        Newwhere += IIf(chkCantidadDS.Checked, IIf(Newwhere <> Nothing, ", Cantidad", "  Cantidad"), Nothing)
        Newwhere += IIf(chkObsTCDS.Checked, IIf(Newwhere <> Nothing, ",  Observacion ", " Observacion "), Nothing)
        Newwhere += IIf(chkNota1TCDS.Checked, IIf(Newwhere <> Nothing, ", Nota1 ", " Nota1 "), Nothing)
        Newwhere += IIf(chkNota2TCDS.Checked, IIf(Newwhere <> Nothing, ",  Nota2 ", "  Nota2 "), Nothing)
        Newwhere += IIf(chkPedimentoDS.Checked, IIf(Newwhere <> Nothing, ", Pedimento", " Pedimento"), Nothing)
        Newwhere += IIf(chkFechaPedimentoDS.Checked, IIf(Newwhere <> Nothing, ", FechaPedimento", " FechaPedimento"), Nothing)
        Return Newwhere
    End Function
End Class
