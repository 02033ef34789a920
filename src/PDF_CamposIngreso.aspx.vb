' Lets a user tick columns from incoming documents, their detail lines and related transaction
' records, and builds from those ticks a SQL SELECT template shown in txtConsulta. Page_Load runs
' the permission check on every request; that check can redirect the user away or hide the accept
' and delete buttons. A click on cmdArmar fills the column list in lblCampos, the joins in [From]
' and a fixed WHERE clause with a #Documento# placeholder. It then appends the grouping list from
' Agrupado, which walks the same check boxes in the same order. Campos walks them a third time to
' give the bare result-column names, and Elimina deletes the record named by the IDPDF query value
' through PDF1_Class.
Imports System

''' <summary>
''' Across postbacks the class itself keeps only the ViewState entry FromBase; everything else is
''' read from the controls on each request. The generated query therefore depends solely on the
''' boxes ticked at the moment of the click.
''' </summary>
Public Class PDF_CamposIngreso
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Kept for the Web Forms designer; no code in this class reads or writes it.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Deletes through PDF1_Class using the raw IDPDF query-string value and reports the outcome
    ''' from its Err and ErrorStr properties. On success, Response.Redirect(url) ends the current
    ''' response, so the lines after it do not run in that request. On failure the user stays on
    ''' this page and sees the error.
    ''' </summary>
    Private Sub Elimina()
        Dim MyPDF As New PDF1_Class

        ' QueryString.Get returns Nothing when IDPDF is absent from the URL, and that value is
        ' passed on unchanged.
        MyPDF.IDPDF = Page.Request.QueryString.Get("IDPDF")
        MyPDF.Elimina()
        If MyPDF.Err Then
            Common_Class.DisplayError(Me, MyPDF.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/PDFCab.aspx")

        End If
        MyPDF = Nothing
    End Sub
    ''' <summary>
    ''' Empties the header text boxes and the generated query text. The check boxes, lblCampos,
    ''' [From] and the stored FromBase are left as they are.
    ''' </summary>
    Private Sub Inicializa()
        txtIDPDF.Text = Nothing
        txtNombre.Text = Nothing
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDCompania.Text = Nothing
        txtNombreCompania.Text = Nothing
        txtConsulta.Text = Nothing


    End Sub
    ''' <summary>
    ''' Decides whether the user may see the page and which buttons to show. It calls
    ''' Seguridad_Class.Valida with the user name, the Rol session value and the fixed arguments 1,
    ''' 5 and 203, and adds a last argument when it asks about one specific permission.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim MySeguridad As New Seguridad_Class
        'si es postBack
        If Page.IsPostBack Then
            'quitamos los permisos temporales a la pagina
            MySeguridad.EliminaCookie(Page)
        End If
        'verificamos si puede ver esta página
        If Not MySeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203) Then
            ' Redirect ends the request here, so a user without access never reaches the button
            ' checks below.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' An IDPDF of "0" makes the accept button depend on permission 2, and any other value
            ' on permission 4. VB string equality treats Nothing as an empty string, so a URL
            ' without IDPDF compares "" with "0". That is false, so the permission 4 branch is
            ' taken.
            If Not Page.Request.QueryString.Get("IDPDF") = "0" Then
                cmdAceptar.Visible = MySeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203, 4)
            Else
                cmdAceptar.Visible = MySeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203, 2)
            End If
            'si tiene permiso 3 puede borrar
            cmdBorrar.Visible = MySeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203, 3)
        End If
        MySeguridad = Nothing
    End Sub
    ''' <summary>
    ''' Runs the permission check first on every request, postbacks included, so the button
    ''' visibility is worked out again before each click is handled. The user name label is filled
    ''' only on the first request and is then carried by the control's view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the whole query on each click. It clears the previous text, appends one select
    ''' expression per ticked box, then adds the joins those expressions need. The order of the
    ''' appends fixes the column order and must match Agrupado and Campos, so adding a column means
    ''' a line in all three builders and, where it reads a new table, a join below.
    ''' </summary>
    Private Sub cmdArmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdArmar.Click

        txtConsulta.Text = Nothing
        lblCampos.Text = Nothing


        ' Each line follows the same pattern: if the box is ticked, it adds ", column" when the
        ' list already holds something and " column" when the list is still empty. An empty Label
        ' Text compares equal to Nothing, so the first ticked box gets no comma. Example: ticking
        ' only chkIDDI and chkidcompania gives " DI.IDDocumentoIngreso, DI.IDCompania".
        lblCampos.Text = IIf(chkIDDI.Checked, IIf(lblCampos.Text <> Nothing, ", DI.IDDocumentoIngreso", " DI.IDDocumentoIngreso"), Nothing)
        lblCampos.Text += IIf(chkidBodega.Checked, IIf(lblCampos.Text <> Nothing, ", DI.IDBodega", " DI.IDBodega"), Nothing)
        ' Name columns from lookup tables are aliased because several of those tables have a
        ' column called Nombre. Each alias only works if the matching join is added to [From]
        ' below.
        lblCampos.Text += IIf(chknombodega.Checked, IIf(lblCampos.Text <> Nothing, ",B.Nombre as NombreBodega", " B.Nombre as NombreBodega"), Nothing)
        lblCampos.Text += IIf(chkidcompania.Checked, IIf(lblCampos.Text <> Nothing, ", DI.IDCompania", " DI.IDCompania"), Nothing)
        lblCampos.Text += IIf(chknombrecompania.Checked, IIf(lblCampos.Text <> Nothing, ", C.Nombre as NombreCompania", " C.Nombre as NombreCompania"), Nothing)
        lblCampos.Text += IIf(chkidtipoingreso.Checked, IIf(lblCampos.Text <> Nothing, ", DI.IDTipoIngreso", " DI.IDTipoIngreso"), Nothing)
        lblCampos.Text += IIf(chkNombretipoingreso.Checked, IIf(lblCampos.Text <> Nothing, ", T.Nombre as NombreTipoIngreso", " T.Nombre as NombreTipoIngreso"), Nothing)
        lblCampos.Text += IIf(chkOrigen.Checked, IIf(lblCampos.Text <> Nothing, ", DI.IDOrigen", " DI.IDOrigen"), Nothing)
        lblCampos.Text += IIf(chkNombreOrigen.Checked, IIf(lblCampos.Text <> Nothing, ", O.Nombre as NombreOrigen", " O.Nombre as NombreOrigen"), Nothing)
        lblCampos.Text += IIf(chkDoctoAlt.Checked, IIf(lblCampos.Text <> Nothing, ", DI.DocumentoAlternativo", " DI.DocumentoAlternativo"), Nothing)
        lblCampos.Text += IIf(chkDoctoRef.Checked, IIf(lblCampos.Text <> Nothing, ", DI.DocumentoReferencia", " DI.DocumentoReferencia"), Nothing)
        lblCampos.Text += IIf(chkFechaDocto.Checked, IIf(lblCampos.Text <> Nothing, ", DI.FechaDocumento", " DI.FechaDocumento"), Nothing)
        lblCampos.Text += IIf(chkFechaFin.Checked, IIf(lblCampos.Text <> Nothing, ", DI.FechaFin", " DI.FechaFin"), Nothing)
        ' Header observation and notes get a Cab suffix, detail ones Det and transaction ones TC,
        ' so columns with the same name in DI, DetI and TC stay distinct in the result.
        lblCampos.Text += IIf(chkObsCab.Checked, IIf(lblCampos.Text <> Nothing, ", DI.Observacion as ObservacionCab", " DI.Observacion as ObservacionCab"), Nothing)
        lblCampos.Text += IIf(chkNota1Cab.Checked, IIf(lblCampos.Text <> Nothing, ", DI.Nota1 as Nota1Cab", " DI.Nota1 as Nota1Cab"), Nothing)
        lblCampos.Text += IIf(chkNota2Cab.Checked, IIf(lblCampos.Text <> Nothing, ", DI.Nota2 as Nota2Cab", " DI.Nota2 as Nota2Cab"), Nothing)
        lblCampos.Text += IIf(chkIDDetDI.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.IDDetalleIngreso", " DetI.IDDetalleIngreso"), Nothing)
        lblCampos.Text += IIf(chkIDProducto.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.IDProducto", " DetI.IDProducto"), Nothing)
        lblCampos.Text += IIf(chkNombreProd.Checked, IIf(lblCampos.Text <> Nothing, ", P.Nombre as NombreProducto", " P.Nombre as NombreProducto"), Nothing)
        lblCampos.Text += IIf(chkLFab.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.LoteFabricante", " DetI.LoteFabricante"), Nothing)
        lblCampos.Text += IIf(chkLProv.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.LoteProveedor", " DetI.LoteProveedor"), Nothing)
        lblCampos.Text += IIf(chkCantPedida.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.CantidadPedida", " DetI.CantidadPedida"), Nothing)
        lblCampos.Text += IIf(chkCantRec.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.CantidadRecibida", " DetI.CantidadRecibida"), Nothing)
        lblCampos.Text += IIf(chkObsDet.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.Observacion as ObservacionDet", " DetI.Observacion as ObservacionDet"), Nothing)
        lblCampos.Text += IIf(chkNota1Det.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.Nota1 as Nota1Det", " DetI.Nota1 as Nota1Det"), Nothing)
        lblCampos.Text += IIf(chkNota2Det.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.Nota2 as Nota2Det", " DetI.Nota2 as Nota2Det"), Nothing)

        lblCampos.Text += IIf(chkIDEdoCal.Checked, IIf(lblCampos.Text <> Nothing, ", DetI.IDEstadoCalidad", " DetI.IDEstadoCalidad"), Nothing)
        lblCampos.Text += IIf(chkNombreEdoCal.Checked, IIf(lblCampos.Text <> Nothing, ", EC.Nombre as NombreEstadoCalidad", " EC.Nombre as NombreEstadoCalidad"), Nothing)
        ' TC columns come from the transaction join at the end of this method, and that join in
        ' turn needs the detail-line join.
        lblCampos.Text += IIf(chkConjunto.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDConjunto", " TC.IDConjunto"), Nothing)
        lblCampos.Text += IIf(chkFechaHora.Checked, IIf(lblCampos.Text <> Nothing, ",TC.FechaHora", " TC.FechaHora"), Nothing)

        lblCampos.Text += IIf(chkIDUsuario.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDUsuario", " TC.IDUsuario"), Nothing)
        lblCampos.Text += IIf(chkIDEstadoCalidadTC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDEstadoCalidad as IDEstadoCalidadTC", " TC.IDEstadoCalidad as IDEstadoCalidadTC"), Nothing)
        lblCampos.Text += IIf(chkIDProductoTC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDProducto as IDProductoTC", " TC.IDProducto as IDProductoTC"), Nothing)
        lblCampos.Text += IIf(chkLoteInternoTC.Checked, IIf(lblCampos.Text <> Nothing, ",TC.LoteInterno", " TC.LoteInterno"), Nothing)
        lblCampos.Text += IIf(chkLoteFabricanteTC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.LoteFabricante", " TC.LoteFabricante"), Nothing)
        lblCampos.Text += IIf(chkLoteProveedorTC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.LoteProveedor", " TC.LoteProveedor"), Nothing)
        lblCampos.Text += IIf(chkCantidadTC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.Cantidad", "  TC.Cantidad"), Nothing)
        lblCampos.Text += IIf(chkObservacionTC.Checked, IIf(lblCampos.Text <> Nothing, ",  TC.Observacion as ObservacionTC", " TC.Observacion as ObservacionTC"), Nothing)
        lblCampos.Text += IIf(chkNota1TC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.Nota1 as Nota1TC", " TC.Nota1 as Nota1TC"), Nothing)
        lblCampos.Text += IIf(chkNota2TC.Checked, IIf(lblCampos.Text <> Nothing, ",  TC.Nota2 as Nota2TC", "  TC.Nota2 as Nota2TC"), Nothing)
        lblCampos.Text += IIf(chkPedimento.Checked, IIf(lblCampos.Text <> Nothing, ", TC.Pedimento", " TC.Pedimento"), Nothing)
        lblCampos.Text += IIf(chkFechaPedimento.Checked, IIf(lblCampos.Text <> Nothing, ", TC.FechaPedimento", " TC.FechaPedimento"), Nothing)


        ' [From] is rebuilt from the text it held before the first build, so that text stays
        ' in front of the table name.
        If ViewState("FromBase") Is Nothing Then ViewState("FromBase") = [From].Text
        ' The base table DocumentoIngreso with alias DI is always added, so [From] names it even
        ' when no box is ticked.
        [From].Text = CStr(ViewState("FromBase")) & " DocumentoIngreso DI "

        ' Each lookup join is added only when its name column is selected. LEFT JOIN keeps
        ' documents that have no matching lookup row; they appear with a null name.
        If chknombodega.Checked Then
            [From].Text &= "Left Join Bodega B on DI.IDBodega=B.IDBodega"
        End If

        If chknombrecompania.Checked Then
            [From].Text &= " Left Join Compania C on DI.IDCompania=C.IDCompania"
        End If
        If chkNombretipoingreso.Checked Then
            [From].Text &= " Left Join TipoIngreso T on DI.IDTipoIngreso=T.IDTipoIngreso"
        End If
        If chkNombreOrigen.Checked Then
            [From].Text &= " Left Join Origen O on DI.IDOrigen=O.IDOrigen"
        End If


        ' Detail lines are joined on both document id and company. The join is added once if any
        ' of the listed detail-line, product name, quality-state name or TC columns is ticked.
        If chkIDDetDI.Checked Or chkIDProducto.Checked Or chkLFab.Checked Or chkLProv.Checked Or chkCantPedida.Checked Or chkCantRec.Checked Or chkObsDet.Checked Or chkNota1Det.Checked Or chkNota2Det.Checked Or chkIDEdoCal.Checked Or chkNombreProd.Checked Or chkNombreEdoCal.Checked Or chkConjunto.Checked Or chkFechaHora.Checked Or chkIDUsuario.Checked Or chkIDEstadoCalidadTC.Checked Or chkIDProductoTC.Checked Or chkLoteInternoTC.Checked Or chkLoteFabricanteTC.Checked Or chkLoteProveedorTC.Checked Or chkCantidadTC.Checked Or chkObservacionTC.Checked Or chkNota1TC.Checked Or chkNota2TC.Checked Or chkPedimento.Checked Or chkFechaPedimento.Checked Then
            [From].Text &= " Left Join DetalleIngreso DetI on DI.IDDocumentoIngreso=DetI.IDDocumentoIngreso and DI.IDCompania=DetI.IDCompania "
        End If
        ' Product is matched on product id and company, while EstadoCalidad below is matched on
        ' its id only. Both joins refer to DetI, and the detail-join block above always adds DetI
        ' when either of these name boxes is ticked.
        If chkNombreProd.Checked Then
            [From].Text &= " Left Join Producto P on DetI.IDProducto=P.IDProducto and DetI.IDCompania=P.IDCompania"
        End If

        If chkNombreEdoCal.Checked Then
            [From].Text &= " Left Join EstadoCalidad EC on DetI.IDEstadoCalidad=EC.IDEstadoCalidad"
        End If


        ' This check-box list must stay a subset of the detail-join list above, because the ON
        ' clause below refers to DetI.IDDetalleIngreso. Current and history transaction rows are
        ' combined with UNION ALL, which keeps duplicate rows. Because of Select *, both tables
        ' must return the same number of columns with compatible types.
        If chkConjunto.Checked Or chkFechaHora.Checked Or chkIDUsuario.Checked Or chkIDEstadoCalidadTC.Checked Or chkIDProductoTC.Checked Or chkLoteInternoTC.Checked Or chkLoteFabricanteTC.Checked Or chkLoteProveedorTC.Checked Or chkCantidadTC.Checked Or chkObservacionTC.Checked Or chkNota1TC.Checked Or chkNota2TC.Checked Or chkPedimento.Checked Or chkFechaPedimento.Checked Then
            [From].Text &= " Left Join (Select * from Transconjunto  where idTipoTransaccion=2"
            [From].Text &= "  union all"
            [From].Text &= " Select * from HistTransconjunto  where idTipoTransaccion=2) TC on  DI.IDDocumentoIngreso=TC.IDDocumentoIngreso and DI.IDBodega=TC.IDBodega and DI.IDCompania=TC.IDCompania and DetI.IDDetalleIngreso=TC.IDDetalleIngreso"

        End If
        ' The WHERE clause is always the same and holds the literal token #Documento# in quotes
        ' instead of a real id, so txtConsulta is a template. Run as is, it matches only a
        ' document whose id is the text #Documento#.
        [Where].Text = "WHERE DI.IDDocumentoIngreso='#Documento#' "
        ' Agrupado() is joined to [Group].Text with no separator; its first column starts with a
        ' space, which keeps the two apart. With nothing ticked, lblCampos and Agrupado add no
        ' columns, and the string still carries its spaces and the fixed FROM and WHERE parts.
        txtConsulta.Text = Seleciona.Text & " " & lblCampos.Text & " " & [From].Text & " " & [Where].Text & " " & [Group].Text & Agrupado()
    End Sub
    ''' <summary>
    ''' Returns the grouping expressions for the ticked boxes in the same order as the select list
    ''' built by cmdArmar_Click, but without the aliases, because grouping refers to source columns.
    ''' It starts from Nothing, so the first ticked box gets a leading space instead of a comma, and
    ''' no columns are added when no box is ticked.
    ''' </summary>
    Private Function Agrupado() As String
        Dim Agrupa As String = Nothing
        Agrupa = IIf(chkIDDI.Checked, IIf(Agrupa <> Nothing, ", DI.IDDocumentoIngreso", " DI.IDDocumentoIngreso"), Nothing)
        Agrupa += IIf(chkidBodega.Checked, IIf(Agrupa <> Nothing, ", DI.IDBodega", " DI.IDBodega"), Nothing)
        Agrupa += IIf(chknombodega.Checked, IIf(Agrupa <> Nothing, ",B.Nombre ", " B.Nombre"), Nothing)
        Agrupa += IIf(chkidcompania.Checked, IIf(Agrupa <> Nothing, ", DI.IDCompania", " DI.IDCompania"), Nothing)
        Agrupa += IIf(chknombrecompania.Checked, IIf(Agrupa <> Nothing, ", C.Nombre ", " C.Nombre"), Nothing)
        Agrupa += IIf(chkidtipoingreso.Checked, IIf(Agrupa <> Nothing, ", DI.IDTipoIngreso", " DI.IDTipoIngreso"), Nothing)
        Agrupa += IIf(chkNombretipoingreso.Checked, IIf(Agrupa <> Nothing, ", T.Nombre ", " T.Nombre "), Nothing)
        Agrupa += IIf(chkOrigen.Checked, IIf(Agrupa <> Nothing, ", DI.IDOrigen ", " DI.IDOrigen"), Nothing)
        Agrupa += IIf(chkNombreOrigen.Checked, IIf(Agrupa <> Nothing, ", O.Nombre ", " O.Nombre "), Nothing)
        Agrupa += IIf(chkDoctoAlt.Checked, IIf(Agrupa <> Nothing, ", DI.DocumentoAlternativo", " DI.DocumentoAlternativo"), Nothing)
        Agrupa += IIf(chkDoctoRef.Checked, IIf(Agrupa <> Nothing, ", DI.DocumentoReferencia", " DI.DocumentoReferencia"), Nothing)
        Agrupa += IIf(chkFechaDocto.Checked, IIf(Agrupa <> Nothing, ", DI.FechaDocumento", " DI.FechaDocumento"), Nothing)
        Agrupa += IIf(chkFechaFin.Checked, IIf(Agrupa <> Nothing, ", DI.FechaFin", " DI.FechaFin"), Nothing)
        ' Header and detail observations and notes keep their table prefixes DI and DetI here,
        ' which tells them apart even though their column names are the same.
        Agrupa += IIf(chkObsCab.Checked, IIf(Agrupa <> Nothing, ", DI.Observacion", " DI.Observacion"), Nothing)
        Agrupa += IIf(chkNota1Cab.Checked, IIf(Agrupa <> Nothing, ", DI.Nota1 ", " DI.Nota1 "), Nothing)
        Agrupa += IIf(chkNota2Cab.Checked, IIf(Agrupa <> Nothing, ", DI.Nota2 ", " DI.Nota2 "), Nothing)
        Agrupa += IIf(chkIDDetDI.Checked, IIf(Agrupa <> Nothing, ", DetI.IDDetalleIngreso", " DetI.IDDetalleIngreso"), Nothing)
        Agrupa += IIf(chkIDProducto.Checked, IIf(Agrupa <> Nothing, ", DetI.IDProducto", " DetI.IDProducto"), Nothing)
        Agrupa += IIf(chkNombreProd.Checked, IIf(Agrupa <> Nothing, ", P.Nombre  ", " P.Nombre  "), Nothing)
        Agrupa += IIf(chkLFab.Checked, IIf(Agrupa <> Nothing, ", DetI.LoteFabricante", " DetI.LoteFabricante"), Nothing)
        Agrupa += IIf(chkLProv.Checked, IIf(Agrupa <> Nothing, ", DetI.LoteProveedor", " DetI.LoteProveedor"), Nothing)
        Agrupa += IIf(chkCantPedida.Checked, IIf(Agrupa <> Nothing, ", DetI.CantidadPedida", " DetI.CantidadPedida"), Nothing)
        Agrupa += IIf(chkCantRec.Checked, IIf(Agrupa <> Nothing, ", DetI.CantidadRecibida", " DetI.CantidadRecibida"), Nothing)
        Agrupa += IIf(chkObsDet.Checked, IIf(Agrupa <> Nothing, ", DetI.Observacion", " DetI.Observacion"), Nothing)
        Agrupa += IIf(chkNota1Det.Checked, IIf(Agrupa <> Nothing, ", DetI.Nota1", " DetI.Nota1"), Nothing)
        Agrupa += IIf(chkNota2Det.Checked, IIf(Agrupa <> Nothing, ", DetI.Nota2", " DetI.Nota2"), Nothing)

        Agrupa += IIf(chkIDEdoCal.Checked, IIf(Agrupa <> Nothing, ", DetI.IDEstadoCalidad", " DetI.IDEstadoCalidad"), Nothing)
        Agrupa += IIf(chkNombreEdoCal.Checked, IIf(Agrupa <> Nothing, ", EC.Nombre ", " EC.Nombre  "), Nothing)

        ' TC columns are grouped by their TC source names; the alias suffixes used in the select
        ' list do not appear here.
        Agrupa += IIf(chkConjunto.Checked, IIf(Agrupa <> Nothing, ", TC.IDConjunto", " TC.IDConjunto"), Nothing)
        Agrupa += IIf(chkFechaHora.Checked, IIf(Agrupa <> Nothing, ",TC.FechaHora", " TC.FechaHora"), Nothing)


        Agrupa += IIf(chkIDUsuario.Checked, IIf(Agrupa <> Nothing, ", TC.IDUsuario", " TC.IDUsuario"), Nothing)
        Agrupa += IIf(chkIDEstadoCalidadTC.Checked, IIf(Agrupa <> Nothing, ", TC.IDEstadoCalidad ", " TC.IDEstadoCalidad "), Nothing)
        Agrupa += IIf(chkIDProductoTC.Checked, IIf(Agrupa <> Nothing, ", TC.IDProducto ", " TC.IDProducto "), Nothing)
        Agrupa += IIf(chkLoteInternoTC.Checked, IIf(Agrupa <> Nothing, ",TC.LoteInterno", " TC.LoteInterno"), Nothing)
        Agrupa += IIf(chkLoteFabricanteTC.Checked, IIf(Agrupa <> Nothing, ", TC.LoteFabricante", " TC.LoteFabricante"), Nothing)
        Agrupa += IIf(chkLoteProveedorTC.Checked, IIf(Agrupa <> Nothing, ", TC.LoteProveedor", " TC.LoteProveedor"), Nothing)
        Agrupa += IIf(chkCantidadTC.Checked, IIf(Agrupa <> Nothing, ", TC.Cantidad", "  TC.Cantidad"), Nothing)
        Agrupa += IIf(chkObservacionTC.Checked, IIf(Agrupa <> Nothing, ",  TC.Observacion ", " TC.Observacion "), Nothing)
        Agrupa += IIf(chkNota1TC.Checked, IIf(Agrupa <> Nothing, ", TC.Nota1 ", " TC.Nota1 "), Nothing)
        Agrupa += IIf(chkNota2TC.Checked, IIf(Agrupa <> Nothing, ",  TC.Nota2 ", "  TC.Nota2 "), Nothing)
        Agrupa += IIf(chkPedimento.Checked, IIf(Agrupa <> Nothing, ", TC.Pedimento", " TC.Pedimento"), Nothing)
        Agrupa += IIf(chkFechaPedimento.Checked, IIf(Agrupa <> Nothing, ", TC.FechaPedimento", " TC.FechaPedimento"), Nothing)

        Return Agrupa

    End Function
    ''' <summary>
    ''' Returns the result-column names for the ticked boxes in the same order as the select list.
    ''' Where cmdArmar_Click gives an alias, such as NombreBodega, ObservacionCab or IDProductoTC,
    ''' the alias is used; otherwise the bare column name is. The comma-or-space pattern matches
    ''' Agrupado, and keeping the same check-box order keeps these names lined up with the query's
    ''' columns.
    ''' </summary>
    Private Function Campos() As String
        Dim Agrupa As String = Nothing
        Agrupa = IIf(chkIDDI.Checked, IIf(Agrupa <> Nothing, ", IDDocumentoIngreso", " IDDocumentoIngreso"), Nothing)
        Agrupa += IIf(chkidBodega.Checked, IIf(Agrupa <> Nothing, ", IDBodega", " IDBodega"), Nothing)
        Agrupa += IIf(chknombodega.Checked, IIf(Agrupa <> Nothing, ",NombreBodega ", " NombreBodega"), Nothing)
        Agrupa += IIf(chkidcompania.Checked, IIf(Agrupa <> Nothing, ", IDCompania", " IDCompania"), Nothing)
        Agrupa += IIf(chknombrecompania.Checked, IIf(Agrupa <> Nothing, ", NombreCompania ", " NombreCompania"), Nothing)
        Agrupa += IIf(chkidtipoingreso.Checked, IIf(Agrupa <> Nothing, ", IDTipoIngreso", " IDTipoIngreso"), Nothing)
        Agrupa += IIf(chkNombretipoingreso.Checked, IIf(Agrupa <> Nothing, ", NombreTipoIngreso ", " NombreTipoIngreso "), Nothing)
        Agrupa += IIf(chkOrigen.Checked, IIf(Agrupa <> Nothing, ", IDOrigen ", " IDOrigen"), Nothing)
        Agrupa += IIf(chkNombreOrigen.Checked, IIf(Agrupa <> Nothing, ", NombreOrigen ", " NombreOrigen "), Nothing)
        Agrupa += IIf(chkDoctoAlt.Checked, IIf(Agrupa <> Nothing, ", DocumentoAlternativo", " DocumentoAlternativo"), Nothing)
        Agrupa += IIf(chkDoctoRef.Checked, IIf(Agrupa <> Nothing, ", DocumentoReferencia", " DocumentoReferencia"), Nothing)
        Agrupa += IIf(chkFechaDocto.Checked, IIf(Agrupa <> Nothing, ", FechaDocumento", " FechaDocumento"), Nothing)
        Agrupa += IIf(chkFechaFin.Checked, IIf(Agrupa <> Nothing, ", FechaFin", " FechaFin"), Nothing)
        Agrupa += IIf(chkObsCab.Checked, IIf(Agrupa <> Nothing, ", ObservacionCab ", " ObservacionCab "), Nothing)
        Agrupa += IIf(chkNota1Cab.Checked, IIf(Agrupa <> Nothing, ", Nota1Cab ", " Nota1Cab "), Nothing)
        Agrupa += IIf(chkNota2Cab.Checked, IIf(Agrupa <> Nothing, ", Nota2Cab ", " Nota2Cab "), Nothing)
        Agrupa += IIf(chkIDDetDI.Checked, IIf(Agrupa <> Nothing, ", IDDetalleIngreso", " IDDetalleIngreso"), Nothing)
        Agrupa += IIf(chkIDProducto.Checked, IIf(Agrupa <> Nothing, ", IDProducto", " IDProducto"), Nothing)
        Agrupa += IIf(chkNombreProd.Checked, IIf(Agrupa <> Nothing, ", NombreProducto ", " NombreProducto  "), Nothing)
        Agrupa += IIf(chkLFab.Checked, IIf(Agrupa <> Nothing, ", LoteFabricante", " LoteFabricante"), Nothing)
        Agrupa += IIf(chkLProv.Checked, IIf(Agrupa <> Nothing, ", LoteProveedor", " LoteProveedor"), Nothing)
        Agrupa += IIf(chkCantPedida.Checked, IIf(Agrupa <> Nothing, ", CantidadPedida", " CantidadPedida"), Nothing)
        Agrupa += IIf(chkCantRec.Checked, IIf(Agrupa <> Nothing, ", CantidadRecibida", " CantidadRecibida"), Nothing)
        Agrupa += IIf(chkObsDet.Checked, IIf(Agrupa <> Nothing, ", ObservacionDet", " ObservacionDet"), Nothing)
        Agrupa += IIf(chkNota1Det.Checked, IIf(Agrupa <> Nothing, ", Nota1Det", " Nota1Det"), Nothing)
        Agrupa += IIf(chkNota2Det.Checked, IIf(Agrupa <> Nothing, ", Nota2Det", " Nota2Det"), Nothing)

        Agrupa += IIf(chkIDEdoCal.Checked, IIf(Agrupa <> Nothing, ", IDEstadoCalidad", " IDEstadoCalidad"), Nothing)
        Agrupa += IIf(chkNombreEdoCal.Checked, IIf(Agrupa <> Nothing, ", NombreEstadoCalidad ", " NombreEstadoCalidad  "), Nothing)


        Agrupa += IIf(chkConjunto.Checked, IIf(Agrupa <> Nothing, ", IDConjunto", " IDConjunto"), Nothing)
        Agrupa += IIf(chkFechaHora.Checked, IIf(Agrupa <> Nothing, ",FechaHora", " FechaHora"), Nothing)
        Agrupa += IIf(chkIDUsuario.Checked, IIf(Agrupa <> Nothing, ", IDUsuario", " IDUsuario"), Nothing)

        ' For TC columns that have an alias in the select list, the alias is used here. The others
        ' keep their TC column name without the prefix, for example TC.IDConjunto becomes
        ' IDConjunto.
        Agrupa += IIf(chkIDEstadoCalidadTC.Checked, IIf(Agrupa <> Nothing, ", IDEstadoCalidadTC", " IDEstadoCalidadTC"), Nothing)
        Agrupa += IIf(chkIDProductoTC.Checked, IIf(Agrupa <> Nothing, ", IDProductoTC", " IDProductoTC"), Nothing)
        Agrupa += IIf(chkLoteInternoTC.Checked, IIf(Agrupa <> Nothing, ",LoteInterno", " LoteInterno"), Nothing)
        Agrupa += IIf(chkLoteFabricanteTC.Checked, IIf(Agrupa <> Nothing, ", LoteFabricante", " LoteFabricante"), Nothing)
        Agrupa += IIf(chkLoteProveedorTC.Checked, IIf(Agrupa <> Nothing, ", LoteProveedor", " LoteProveedor"), Nothing)
        Agrupa += IIf(chkCantidadTC.Checked, IIf(Agrupa <> Nothing, ", Cantidad", "  Cantidad"), Nothing)
        Agrupa += IIf(chkObservacionTC.Checked, IIf(Agrupa <> Nothing, ", ObservacionTC", " ObservacionTC"), Nothing)
        Agrupa += IIf(chkNota1TC.Checked, IIf(Agrupa <> Nothing, ",Nota1TC", " Nota1TC"), Nothing)
        Agrupa += IIf(chkNota2TC.Checked, IIf(Agrupa <> Nothing, ",  Nota2TC ", "  Nota2TC"), Nothing)
        Agrupa += IIf(chkPedimento.Checked, IIf(Agrupa <> Nothing, ",Pedimento", "Pedimento"), Nothing)
        Agrupa += IIf(chkFechaPedimento.Checked, IIf(Agrupa <> Nothing, ", FechaPedimento", " FechaPedimento"), Nothing)

        Return Agrupa

    End Function
End Class
