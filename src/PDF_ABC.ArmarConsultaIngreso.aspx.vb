' Builds the text of a SQL SELECT over the DocumentoIngreso table from the page's checkboxes when
' cmdArmar is clicked. Each checked box adds one column to lblCampos, and boxes that need a lookup
' name, detail data or transaction data also add LEFT JOINs to From. The column list and the join
' list are driven by the same checkboxes, so each alias a selected column uses has its join added.
' The pieces are then joined with Seleciona, Where, Group and the result of Agrupado into
' txtConsulta; nothing here runs the query.
Imports Base.Page
Imports LORSANIX.WebUserControl
Imports System.Data.SqlClient


Partial Class PDF_ABC
    Inherits System.Web.UI.Page

#Region "Armar Consultas"
    ''' <summary>
    ''' Steps run in a fixed order: the select list first, then the FROM clause, then WHERE, and
    ''' only at the end the whole query is assembled from the controls' current text.
    ''' </summary>
    Private Sub cmdArmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdArmar.Click
        ' Clearing both outputs first means each click rebuilds the query from scratch instead of
        ' appending to the previous one.
        txtConsulta.Text = Nothing
        lblCampos.Text = Nothing

        ' Every column line follows one pattern. The inner IIf compares the label to Nothing,
        ' which VB treats as an empty string, so the first column gets a leading space and each
        ' later one gets ", ". With only chkIDDI and chkidBodega checked, the label becomes "
        ' DI.IDDocumentoIngreso, DI.IDBodega". An unchecked box adds Nothing, which leaves the
        ' text unchanged. This line uses = rather than +=, which gives the same result because the
        ' label was just cleared.
        lblCampos.Text = IIf(chkIDDI.Checked = True, IIf(lblCampos.Text <> Nothing, ", DI.IDDocumentoIngreso", " DI.IDDocumentoIngreso"), Nothing)
        lblCampos.Text += IIf(chkidBodega.Checked, IIf(lblCampos.Text <> Nothing, ", DI.IDBodega", " DI.IDBodega"), Nothing)
        ' The alias B only exists because this same checkbox adds the Bodega join below. Adding a
        ' new name column needs both the column line and its join.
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
        lblCampos.Text += IIf(chkObsCab.Checked, IIf(lblCampos.Text <> Nothing, ", DI.Observacion as ObservacionCab", " DI.Observacion as ObservacionCab"), Nothing)
        lblCampos.Text += IIf(chkNota1Cab.Checked, IIf(lblCampos.Text <> Nothing, ", DI.Nota1 as Nota1Cab", " DI.Nota1 as Nota1Cab"), Nothing)
        lblCampos.Text += IIf(chkNota2Cab.Checked, IIf(lblCampos.Text <> Nothing, ", DI.Nota2 as Nota2Cab", " DI.Nota2 as Nota2Cab"), Nothing)

        ' Columns from here on come from DetI. Each of these boxes is listed in the condition that
        ' adds the DetalleIngreso join.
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


        ' The TC columns that share a name with DetI columns are aliased with a TC suffix, so the
        ' result set keeps both columns apart.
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

        '*************************************************************************************************************************************************************************************
        ''From
        '*************************************************************************************************************************************************************************************
        From.Text = "FROM DocumentoIngreso DI "
        ' Every join here is LEFT, so a document still appears when its lookup row is absent; the
        ' name column is then null. Bodega matches on IDBodega alone, with no company key.
        If chknombodega.Checked Then
            From.Text += "Left Join Bodega B on DI.IDBodega=B.IDBodega"
        End If
        If chknombrecompania.Checked Then
            From.Text += " Left Join Compania C on DI.IDCompania=C.IDCompania"
        End If
        If chkNombretipoingreso.Checked Then
            From.Text += " Left Join TipoIngreso T on DI.IDTipoIngreso=T.IDTipoIngreso"
        End If
        If chkNombreOrigen.Checked Then
            From.Text += " Left Join Origen O on DI.IDOrigen=O.IDOrigen"
        End If

        ' This condition must include NombreProd, NombreEdoCal and the TC boxes. The P and EC
        ' joins and the TC join below reference DetI, so the detail join has to exist and come first.
        If chkIDDetDI.Checked Or chkIDProducto.Checked Or chkLFab.Checked Or chkLProv.Checked Or chkCantPedida.Checked Or chkCantRec.Checked Or chkObsDet.Checked Or chkNota1Det.Checked Or chkNota2Det.Checked Or chkIDEdoCal.Checked Or _
            chkNombreProd.Checked Or chkNombreEdoCal.Checked Or _
            chkConjunto.Checked Or chkFechaHora.Checked Or chkIDUsuario.Checked Or chkIDEstadoCalidadTC.Checked Or chkIDProductoTC.Checked Or chkLoteInternoTC.Checked Or chkLoteFabricanteTC.Checked Or chkLoteProveedorTC.Checked Or chkCantidadTC.Checked Or chkObservacionTC.Checked Or _
            chkNota1TC.Checked Or chkNota2TC.Checked Or chkPedimento.Checked Or chkFechaPedimento.Checked Then
            ' The detail join matches on both document id and company. A document with several
            ' detail rows yields one result row per detail.
            From.Text += " Left Join DetalleIngreso DetI on DI.IDDocumentoIngreso=DetI.IDDocumentoIngreso and DI.IDCompania=DetI.IDCompania "
        End If

        ' Producto matches on product and company. EstadoCalidad below matches on IDEstadoCalidad
        ' only.
        If chkNombreProd.Checked Then
            From.Text += " Left Join Producto P on DetI.IDProducto=P.IDProducto and DetI.IDCompania=P.IDCompania"
        End If
        If chkNombreEdoCal.Checked Then
            From.Text += " Left Join EstadoCalidad EC on DetI.IDEstadoCalidad=EC.IDEstadoCalidad"
        End If


        ' This is the same set of TC checkboxes as in the detail-join condition above. When a TC
        ' column is added, both conditions must be kept in step.
        If chkConjunto.Checked Or chkFechaHora.Checked Or chkIDUsuario.Checked Or chkIDEstadoCalidadTC.Checked Or chkIDProductoTC.Checked Or chkLoteInternoTC.Checked Or chkLoteFabricanteTC.Checked Or chkLoteProveedorTC.Checked Or chkCantidadTC.Checked Or chkObservacionTC.Checked Or _
            chkNota1TC.Checked Or chkNota2TC.Checked Or chkPedimento.Checked Or chkFechaPedimento.Checked Then
            ' Current and historical transaction rows are merged with UNION ALL, each half
            ' filtered to idTipoTransaccion=2, so Select * needs compatible column lists in both
            ' tables. Several TC rows can match one detail row, which multiplies the output rows.
            From.Text += " Left Join (Select * from Transconjunto  where idTipoTransaccion=2"
            From.Text += "  union all"
            From.Text += " Select * from HistTransconjunto  where idTipoTransaccion=2) TC on  DI.IDDocumentoIngreso=TC.IDDocumentoIngreso and DI.IDBodega=TC.IDBodega and DI.IDCompania=TC.IDCompania and DetI.IDDetalleIngreso=TC.IDDetalleIngreso"
        End If
        ' The WHERE clause holds the literal token '#Documento#' inside quotes. This method does
        ' no substitution, so txtConsulta carries the token as written.
        Where.Text = "WHERE DI.IDDocumentoIngreso='#Documento#' "
        ''consulta
        txtConsulta.Text = Seleciona.Text + " " + lblCampos.Text + " " + From.Text + " " + Where.Text + " " + Group.Text + Agrupado()
    End Sub

#End Region

End Class
