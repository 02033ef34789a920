' Builds a comma-separated list of column names from the checkboxes for the output document, and
' switches which of two panels is shown when the document-type radio list changes. CamposDS reads
' only the Checked state of its checkboxes and returns the list to its caller. The radio handler
' only changes panel visibility, so the two routines share nothing beyond the page's controls.
Partial Class PDF_ABC
    Inherits System.Web.UI.Page

#Region "Metodos"

    ''' <summary>
    ''' Each checked box appends one column name, in a fixed order. The first name added gets a
    ''' leading space and no comma, and every later name gets a comma before it. For example, with
    ''' only chkIDDS and chkLoteDS checked, the result is " IDDocumentoSalida, Lote". If no box is
    ''' checked, no name is appended.
    ''' </summary>
    Private Function CamposDS() As String
        Dim Str As String = Nothing

        ' Str is still Nothing at this point, so assigning instead of appending gives the same
        ' result. The inner test always picks the form without a comma here.
        Str = IIf(chkIDDS.Checked, IIf(Str <> Nothing, ", IDDocumentoSalida", " IDDocumentoSalida"), Nothing)
        Str += IIf(chkIDBodegaDs.Checked, IIf(Str <> Nothing, ", IDBodega", " IDBodega"), Nothing)
        Str += IIf(chkNomBodegaDS.Checked, IIf(Str <> Nothing, ",NombreBodega ", " NombreBodega"), Nothing)
        Str += IIf(chkIDCompDS.Checked, IIf(Str <> Nothing, ", IDCompania", " IDCompania"), Nothing)
        Str += IIf(chkNomCompaniaDs.Checked, IIf(Str <> Nothing, ", NombreCompania ", " NombreCompania"), Nothing)
        Str += IIf(chkTipoSalidaDS.Checked, IIf(Str <> Nothing, ", IDTipoSalida", " IDTipoSalida"), Nothing)
        Str += IIf(chkNombreSalDS.Checked, IIf(Str <> Nothing, ", NombreTipoIngreso ", " NombreTipoIngreso "), Nothing)
        Str += IIf(chkIDDestDS.Checked, IIf(Str <> Nothing, ", IDDestino ", " IDDestino"), Nothing)
        Str += IIf(chkNomDest.Checked, IIf(Str <> Nothing, ", NombreOrigen ", " NombreOrigen "), Nothing)
        Str += IIf(chkDocAltDS.Checked, IIf(Str <> Nothing, ", DocumentoAlternativo", " DocumentoAlternativo"), Nothing)
        Str += IIf(chkDocRefDS.Checked, IIf(Str <> Nothing, ", DocumentoReferencia", " DocumentoReferencia"), Nothing)
        Str += IIf(chkFechaDocDS.Checked, IIf(Str <> Nothing, ", FechaDocumento", " FechaDocumento"), Nothing)
        Str += IIf(chkFecFinDS.Checked, IIf(Str <> Nothing, ", FechaFin", " FechaFin"), Nothing)
        Str += IIf(chkObsDS.Checked, IIf(Str <> Nothing, ", Observacion", " Observacion"), Nothing)
        Str += IIf(chkNota1DS.Checked, IIf(Str <> Nothing, ", Nota1 ", " Nota1 "), Nothing)
        Str += IIf(chkNota2DS.Checked, IIf(Str <> Nothing, ", Nota2 ", " Nota2 "), Nothing)
        ' From this line on, the names come from the detail-level checkboxes. Because they are
        ' appended after the header-level ones, header columns come before detail columns in the
        ' result.
        Str += IIf(chkDetDS.Checked, IIf(Str <> Nothing, ", IDDetalleSalida", " IDDetalleSalida"), Nothing)
        Str += IIf(chkIDProductoDS.Checked, IIf(Str <> Nothing, ", IDProducto", " IDProducto"), Nothing)
        Str += IIf(chkNomProductoDS.Checked, IIf(Str <> Nothing, ", NombreProducto  ", " NombreProducto  "), Nothing)
        Str += IIf(chkTipoLoteDS.Checked, IIf(Str <> Nothing, ", TipoLote", " TipoLote"), Nothing)
        Str += IIf(chkLoteDS.Checked, IIf(Str <> Nothing, ", Lote", " Lote"), Nothing)
        Str += IIf(chkCantReqDS.Checked, IIf(Str <> Nothing, ", CantidadRequerida", " CantidadRequerida"), Nothing)
        Str += IIf(chkCantSurtDS.Checked, IIf(Str <> Nothing, ", CantidadSurtida", " CantidadSurtida"), Nothing)
        Str += IIf(chkObsDetDS.Checked, IIf(Str <> Nothing, ", Observacion", " Observacion"), Nothing)
        Str += IIf(chkNota1DetDS.Checked, IIf(Str <> Nothing, ", Nota1", " Nota1"), Nothing)
        Str += IIf(chkNota2DetDS.Checked, IIf(Str <> Nothing, ", Nota2", " Nota2"), Nothing)
        Str += IIf(chkIDEdoCalDS.Checked, IIf(Str <> Nothing, ", IDEstadoCalidad", " IDEstadoCalidad"), Nothing)
        Str += IIf(chkNombreEdoCalDS.Checked, IIf(Str <> Nothing, ", NombreEstadoCalidad ", " NombreEstadoCalidad  "), Nothing)
        Str += IIf(chkIDEmbarqueDS.Checked, IIf(Str <> Nothing, ", IDEmbarque ", " IDEmbarque  "), Nothing)
        Str += IIf(chkConjuntoDS.Checked, IIf(Str <> Nothing, ", IDConjunto", " IDConjunto"), Nothing)
        Str += IIf(chkFechaHoraDS.Checked, IIf(Str <> Nothing, ",FechaHora", " FechaHora"), Nothing)
        Str += IIf(chkUsuarioDS.Checked, IIf(Str <> Nothing, ", IDUsuario", " IDUsuario"), Nothing)


        ' This group of checkboxes is appended last, so its names follow every earlier checked
        ' name. Some of its names, such as IDProducto and IDEstadoCalidad, are also offered above
        ' under other checkboxes, so checking both adds the name twice.
        Str += IIf(chkEdoCalDS.Checked, IIf(Str <> Nothing, ", IDEstadoCalidad ", " IDEstadoCalidad "), Nothing)
        Str += IIf(chkIDProdDS.Checked, IIf(Str <> Nothing, ", IDProducto ", " IDProducto "), Nothing)
        Str += IIf(chkLIntDS.Checked, IIf(Str <> Nothing, ",LoteInterno", " LoteInterno"), Nothing)
        Str += IIf(chkLFabDSTC.Checked, IIf(Str <> Nothing, ", LoteFabricante", " LoteFabricante"), Nothing)
        Str += IIf(chkLProvDSTC.Checked, IIf(Str <> Nothing, ", LoteProveedor", " LoteProveedor"), Nothing)
        Str += IIf(chkCantidadDS.Checked, IIf(Str <> Nothing, ", Cantidad", "  Cantidad"), Nothing)
        Str += IIf(chkObsTCDS.Checked, IIf(Str <> Nothing, ",  Observacion ", " Observacion "), Nothing)
        Str += IIf(chkNota1TCDS.Checked, IIf(Str <> Nothing, ", Nota1 ", " Nota1 "), Nothing)
        Str += IIf(chkNota2TCDS.Checked, IIf(Str <> Nothing, ",  Nota2 ", "  Nota2 "), Nothing)
        Str += IIf(chkPedimentoDS.Checked, IIf(Str <> Nothing, ", Pedimento", " Pedimento"), Nothing)
        Str += IIf(chkFechaPedimentoDS.Checked, IIf(Str <> Nothing, ", FechaPedimento", " FechaPedimento"), Nothing)

        ' The string is returned as built, without trimming, so it keeps the leading space from
        ' the first name.
        Return Str
    End Function

#End Region

    ''' <summary>
    ''' After this runs, exactly one of the two panels is visible. The value "Ingreso" shows
    ''' pnlIngreso, and any other selected value, including an empty one, shows pnlSalida.
    ''' </summary>
    Private Sub rblDocto_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblDocto.SelectedIndexChanged
        If rblDocto.SelectedValue = "Ingreso" Then
            pnlIngreso.Visible = True
            pnlSalida.Visible = False
        Else
            pnlSalida.Visible = True
            pnlIngreso.Visible = False
        End If
    End Sub

End Class
