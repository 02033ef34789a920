' Builds the text of a query over outgoing documents from a set of checkboxes when the build
' button is clicked, and shows it in txtConsulta. The field list is collected in lblCampos, the
' FROM clause in From and the filter in Where, then all are joined with Seleciona and Group. Each
' checked lookup-name box adds both a column and the join whose alias that column uses, so the
' field and join sections must stay in step. Detail and transaction-set columns also add the joins
' they depend on.
Imports LORSANIX.Utilerias

Imports System.Web


Partial Public Class PDF_ABC
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds the whole query on every click from the current checkbox states, overwriting
    ''' txtConsulta, lblCampos, From and Where.
    ''' </summary>
    Private Sub cmdArmarDS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdArmarDS.Click
        txtConsulta.Text = Nothing
        ' The list starts empty, so the first checked field gets only a leading space and each
        ' later one gets a comma. For example, with only chkIDDS and chkIDBodegaDs checked the
        ' list becomes " DS.IDDocumentoSalida, DS.IDBodega".
        lblCampos.Text = Nothing
        ' This first field is assigned rather than appended because it opens the list. An
        ' unchecked box yields Nothing.
        lblCampos.Text = IIf(chkIDDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDDocumentoSalida", " DS.IDDocumentoSalida"), Nothing)
        lblCampos.Text += IIf(chkIDBodegaDs.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDBodega", " DS.IDBodega"), Nothing)
        ' Lookup names are aliased, for example NombreBodega, because every lookup table has a
        ' Nombre column. The prefixes B, C, T, D, P, EC and TC must match the join aliases below.
        lblCampos.Text += IIf(chkNomBodegaDS.Checked, IIf(lblCampos.Text <> Nothing, ",B.Nombre as NombreBodega", " B.Nombre as NombreBodega"), Nothing)
        ' Header IDs come straight from DS and need no join.
        lblCampos.Text += IIf(chkIDCompDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDCompania", " DS.IDCompania"), Nothing)
        lblCampos.Text += IIf(chkNomCompaniaDs.Checked, IIf(lblCampos.Text <> Nothing, ", C.Nombre as NombreCompania", " C.Nombre as NombreCompania"), Nothing)
        lblCampos.Text += IIf(chkTipoSalidaDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDTipoSalida", " DS.IDTipoSalida"), Nothing)
        ' The aliases are used as they stand. They are the column names the result rows will
        ' carry.
        lblCampos.Text += IIf(chkNombreSalDS.Checked, IIf(lblCampos.Text <> Nothing, ", T.Nombre as NombreTipoIngreso", " T.Nombre as NombreTipoIngreso"), Nothing)
        lblCampos.Text += IIf(chkIDDestDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.IDDestino", " DS.IDDestino"), Nothing)
        lblCampos.Text += IIf(chkNomDest.Checked, IIf(lblCampos.Text <> Nothing, ", D.Nombre as NombreOrigen", " D.Nombre as NombreOrigen"), Nothing)

        ' These are plain header columns of DocumentoSalida.
        lblCampos.Text += IIf(chkDocAltDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.DocumentoAlternativo", " DS.DocumentoAlternativo"), Nothing)
        lblCampos.Text += IIf(chkDocRefDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.DocumentoReferencia", " DS.DocumentoReferencia"), Nothing)
        lblCampos.Text += IIf(chkFechaDocDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.FechaDocumento", " DS.FechaDocumento"), Nothing)
        lblCampos.Text += IIf(chkFecFinDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.FechaFin", " DS.FechaFin"), Nothing)
        ' Observacion, Nota1 and Nota2 exist in DS, DetS and TC alike. The Cab, Det and TC
        ' suffixes keep the result column names distinct.
        lblCampos.Text += IIf(chkObsDS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.Observacion as ObservacionCab", " DS.Observacion as ObservacionCab"), Nothing)
        lblCampos.Text += IIf(chkNota1DS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.Nota1 as Nota1Cab", " DS.Nota1 as Nota1Cab"), Nothing)
        lblCampos.Text += IIf(chkNota2DS.Checked, IIf(lblCampos.Text <> Nothing, ", DS.Nota2 as Nota2Cab", " DS.Nota2 as Nota2Cab"), Nothing)
        ' DetS columns are only valid because every box from here to the end of the list is in the
        ' condition that adds the DetalleSalida join.
        lblCampos.Text += IIf(chkDetDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.IDDetalleSalida", " DetS.IDDetalleSalida"), Nothing)
        lblCampos.Text += IIf(chkIDProductoDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.IDProducto", " DetS.IDProducto"), Nothing)
        lblCampos.Text += IIf(chkNomProductoDS.Checked, IIf(lblCampos.Text <> Nothing, ", P.Nombre as NombreProducto", " P.Nombre as NombreProducto"), Nothing)
        lblCampos.Text += IIf(chkLoteDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.Lote", " DetS.Lote"), Nothing)
        lblCampos.Text += IIf(chkTipoLoteDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.TipoLote", " DetS.TipoLote"), Nothing)
        lblCampos.Text += IIf(chkCantReqDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.CantidadRequerida", " DetS.CantidadRequerida"), Nothing)
        lblCampos.Text += IIf(chkCantSurtDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.CantidadSurtida", " DetS.CantidadSurtida"), Nothing)
        lblCampos.Text += IIf(chkObsDetDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.Observacion as ObservacionDet", " DetS.Observacion as ObservacionDet"), Nothing)
        lblCampos.Text += IIf(chkNota1DetDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.Nota1 as Nota1Det", " DetS.Nota1 as Nota1Det"), Nothing)
        lblCampos.Text += IIf(chkNota2DetDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.Nota2 as Nota2Det", " DetS.Nota2 as Nota2Det"), Nothing)
        lblCampos.Text += IIf(chkIDEdoCalDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.IDEstadoCalidad", " DetS.IDEstadoCalidad"), Nothing)
        lblCampos.Text += IIf(chkNombreEdoCalDS.Checked, IIf(lblCampos.Text <> Nothing, ", EC.Nombre as NombreEstadoCalidad", " EC.Nombre as NombreEstadoCalidad"), Nothing)
        lblCampos.Text += IIf(chkIDEmbarqueDS.Checked, IIf(lblCampos.Text <> Nothing, ", DetS.IDEmbarque", " DetS.IDEmbarque"), Nothing)

        ' TC columns come from the derived table joined near the end. That join refers to DetS,
        ' which is why these boxes also trigger the detail join.
        lblCampos.Text += IIf(chkConjuntoDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDConjunto", " TC.IDConjunto"), Nothing)
        lblCampos.Text += IIf(chkFechaHoraDS.Checked, IIf(lblCampos.Text <> Nothing, ",TC.FechaHora", " TC.FechaHora"), Nothing)
        lblCampos.Text += IIf(chkUsuarioDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDUsuario", " TC.IDUsuario"), Nothing)
        ' IDEstadoCalidad and IDProducto also appear in DetS, so the TC versions are renamed to
        ' avoid duplicate column names.
        lblCampos.Text += IIf(chkEdoCalDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDEstadoCalidad as IDEstadoCalidadTC", " TC.IDEstadoCalidad as IDEstadoCalidadTC"), Nothing)
        lblCampos.Text += IIf(chkIDProdDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.IDProducto as IDProductoTC", " TC.IDProducto as IDProductoTC"), Nothing)
        lblCampos.Text += IIf(chkLIntDS.Checked, IIf(lblCampos.Text <> Nothing, ",TC.LoteInterno", " TC.LoteInterno"), Nothing)
        lblCampos.Text += IIf(chkLFabDSTC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.LoteFabricante", " TC.LoteFabricante"), Nothing)
        lblCampos.Text += IIf(chkLProvDSTC.Checked, IIf(lblCampos.Text <> Nothing, ", TC.LoteProveedor", " TC.LoteProveedor"), Nothing)
        lblCampos.Text += IIf(chkCantidadDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.Cantidad", "  TC.Cantidad"), Nothing)
        lblCampos.Text += IIf(chkObsTCDS.Checked, IIf(lblCampos.Text <> Nothing, ",  TC.Observacion as ObservacionTC", " TC.Observacion as ObservacionTC"), Nothing)
        lblCampos.Text += IIf(chkNota1TCDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.Nota1 as Nota1TC", " TC.Nota1 as Nota1TC"), Nothing)
        lblCampos.Text += IIf(chkNota2TCDS.Checked, IIf(lblCampos.Text <> Nothing, ",  TC.Nota2 as Nota2TC", "  TC.Nota2 as Nota2TC"), Nothing)
        lblCampos.Text += IIf(chkPedimentoDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.Pedimento", " TC.Pedimento"), Nothing)
        lblCampos.Text += IIf(chkFechaPedimentoDS.Checked, IIf(lblCampos.Text <> Nothing, ", TC.FechaPedimento", " TC.FechaPedimento"), Nothing)

        ' The header table is always present. Each lookup join below is added only when its name
        ' column is selected.
        From.Text = "FROM DocumentoSalida DS "
        If chkNomBodegaDS.Checked = True Then
            ' No leading space is needed here because the FROM text already ends with one.
            From.Text += "Left Join Bodega B on DS.IDBodega=B.IDBodega"
        End If
        If chkNomCompaniaDs.Checked = True Then
            From.Text += " Left Join Compania C on DS.IDCompania=C.IDCompania"
        End If
        If chkNombreSalDS.Checked = True Then
            From.Text += " Left Join TipoSalida T on DS.IDTipoSalida=T.IDTipoSalida"
        End If
        If chkNomDest.Checked = True Then
            From.Text += " Left Join Destino D on DS.IDDestino=D.IDDestino"
        End If

        ' The detail table is joined if any detail or transaction-set field is checked. The join uses both the
        ' document ID and the company.
        If chkDetDS.Checked = True Or chkIDProductoDS.Checked = True Or chkNomProductoDS.Checked = True Or chkTipoLoteDS.Checked = True Or chkLoteDS.Checked = True Or chkCantReqDS.Checked = True Or chkCantSurtDS.Checked = True Or chkObsDetDS.Checked = True Or chkNota1DetDS.Checked = True Or chkNota2DetDS.Checked = True Or chkIDEdoCalDS.Checked = True Or chkNombreEdoCalDS.Checked = True Or chkIDEmbarqueDS.Checked = True _
            Or chkConjuntoDS.Checked = True Or chkFechaHoraDS.Checked = True Or chkUsuarioDS.Checked = True Or chkEdoCalDS.Checked = True Or chkIDProdDS.Checked = True Or chkLIntDS.Checked = True Or chkLFabDSTC.Checked = True Or chkLProvDSTC.Checked = True Or chkCantidadDS.Checked = True Or chkObsTCDS.Checked = True Or chkNota1TCDS.Checked = True Or chkNota2TCDS.Checked = True Or chkPedimentoDS.Checked = True Or chkFechaPedimentoDS.Checked = True Then
            ' The trailing space separates this join from any join appended after it.
            From.Text += " Left Join DetalleSalida DetS on DS.IDDocumentoSalida=DetS.IDDocumentoSalida and DS.IDCompania=DetS.IDCompania "
        End If
        ' This join refers to DetS. chkNomProductoDS is part of the detail condition above, so
        ' DetS is always joined before it. Products are matched per company as well.
        If chkNomProductoDS.Checked = True Then
            From.Text += " Left Join Producto P on DetS.IDProducto=P.IDProducto and DetS.IDCompania=P.IDCompania"
        End If

        ' This relies on DetS in the same way. chkNombreEdoCalDS is among the detail boxes.
        If chkNombreEdoCalDS.Checked = True Then
            From.Text += " Left Join EstadoCalidad EC on DetS.IDEstadoCalidad=EC.IDEstadoCalidad"
        End If

        ' This condition is a subset of the detail condition, so this join is always appended
        ' after the DetS join it references.
        If chkConjuntoDS.Checked = True Or chkFechaHoraDS.Checked = True Or chkUsuarioDS.Checked = True Or chkEdoCalDS.Checked = True Or chkIDProdDS.Checked = True Or chkLIntDS.Checked = True Or chkLFabDSTC.Checked = True Or chkLProvDSTC.Checked = True Or chkCantidadDS.Checked = True Or chkObsTCDS.Checked = True Or chkNota1TCDS.Checked = True Or chkNota2TCDS.Checked = True Or chkPedimentoDS.Checked = True Or chkFechaPedimentoDS.Checked = True Then
            ' Current and historical transaction-set rows are combined, each filtered to
            ' idTipoTransaccion=2. Select * with union all needs both tables to have matching
            ' column layouts, and rows found in both tables are kept twice.
            From.Text += " Left Join (Select * from Transconjunto  where idTipoTransaccion=2"
            From.Text += "  union all"
            ' A transaction-set row matches only on document, warehouse, company, detail and
            ' sub-detail together.
            From.Text += " Select * from HistTransconjunto  where idTipoTransaccion=2) TC on  DS.IDDocumentoSalida=TC.IDDocumentoSalida and DS.IDBodega=TC.IDBodega and DS.IDCompania=TC.IDCompania and DetS.IDDetalleSalida=TC.IDDetalleSalida and  DetS.IDSubDetalleSalida=TC.IDSubDetalleSalida "
        End If

        ' The filter holds the literal token '#Documento#' rather than a document ID. This handler
        ' does not substitute it.
        Where.Text = "WHERE DS.IDDocumentoSalida='#Documento#' "

        ' Group.Text and AgrupadoDS() are concatenated with no space between them. If no box is
        ' checked, the field list is empty and only Seleciona precedes FROM.
        txtConsulta.Text = Seleciona.Text + " " + lblCampos.Text + " " + From.Text + " " + Where.Text + " " + Group.Text + AgrupadoDS()

    End Sub

End Class
