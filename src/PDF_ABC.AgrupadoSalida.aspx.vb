' Builds, on this page, the list of columns to group outgoing-document data by, using the
' checkboxes the user ticked. The single function reads every checkbox in a fixed order and
' appends one table-qualified column name for each checked box. The order of the result therefore
' follows the order of the statements, not the order in which boxes were ticked. Columns come from
' three groups: the document header (DS plus lookup aliases B, C, T, D), its detail lines (DetS
' plus P, EC) and the TC set data. The result is plain text, so any query it is placed into must
' define those same aliases.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Data 'SE DEBE AGREGAR PARA USAR EL DATASET
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Math
Imports System.Object
Partial Public Class PDF_ABC
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns the comma-separated column list. Each statement adds its column only when its
    ''' checkbox is checked, and looks at the text built so far to decide whether the new name needs
    ''' a leading comma.
    ''' </summary>
    Private Function AgrupadoDS() As String
        ' Starts as Nothing, and VB string comparison treats Nothing as equal to an empty string.
        ' So the first checked box takes the branch without a comma, and every later checked box
        ' takes the branch with one.
        Dim strAgrupado As String = Nothing
        ' IIf evaluates both branches before choosing, which causes no harm here because every
        ' branch is a literal. Example: with only chkIDDS and chkLoteDS checked, this line gives "
        ' DS.IDDocumentoSalida" and the Lote line later adds ", DetS.Lote", giving "
        ' DS.IDDocumentoSalida, DetS.Lote".
        strAgrupado = IIf(chkIDDS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.IDDocumentoSalida", " DS.IDDocumentoSalida"), Nothing)
        strAgrupado = strAgrupado + IIf(chkIDBodegaDs.Checked = True, IIf(strAgrupado <> Nothing, ", DS.IDBodega", " DS.IDBodega"), Nothing)
        ' Names from the lookup aliases B, C, T and D are interleaved with the matching DS ID
        ' columns. The differing extra spaces in these literals are only whitespace between SQL
        ' tokens.
        strAgrupado = strAgrupado + IIf(chkNomBodegaDS.Checked = True, IIf(strAgrupado <> Nothing, ",B.Nombre ", " B.Nombre "), Nothing)
        strAgrupado = strAgrupado + IIf(chkIDCompDS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.IDCompania", " DS.IDCompania"), Nothing)
        strAgrupado = strAgrupado + IIf(chkNomCompaniaDs.Checked = True, IIf(strAgrupado <> Nothing, ", C.Nombre ", " C.Nombre "), Nothing)
        strAgrupado = strAgrupado + IIf(chkTipoSalidaDS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.IDTipoSalida", " DS.IDTipoSalida"), Nothing)
        strAgrupado = strAgrupado + IIf(chkNombreSalDS.Checked = True, IIf(strAgrupado <> Nothing, ", T.Nombre  ", " T.Nombre  "), Nothing)
        strAgrupado = strAgrupado + IIf(chkIDDestDS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.IDDestino ", " DS.IDDestino"), Nothing)
        strAgrupado = strAgrupado + IIf(chkNomDest.Checked = True, IIf(strAgrupado <> Nothing, ", D.Nombre ", " D.Nombre "), Nothing)
        strAgrupado = strAgrupado + IIf(chkDocAltDS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.DocumentoAlternativo", " DS.DocumentoAlternativo"), Nothing)
        strAgrupado = strAgrupado + IIf(chkDocRefDS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.DocumentoReferencia", " DS.DocumentoReferencia"), Nothing)
        strAgrupado = strAgrupado + IIf(chkFechaDocDS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.FechaDocumento", " DS.FechaDocumento"), Nothing)
        strAgrupado = strAgrupado + IIf(chkFecFinDS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.FechaFin", " DS.FechaFin"), Nothing)
        strAgrupado = strAgrupado + IIf(chkObsDS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.Observacion", " DS.Observacion"), Nothing)
        strAgrupado = strAgrupado + IIf(chkNota1DS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.Nota1 ", " DS.Nota1 "), Nothing)
        strAgrupado = strAgrupado + IIf(chkNota2DS.Checked = True, IIf(strAgrupado <> Nothing, ", DS.Nota2 ", " DS.Nota2 "), Nothing)
        ''Detalles------- 
        strAgrupado = strAgrupado + IIf(chkDetDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.IDDetalleSalida", " DetS.IDDetalleSalida"), Nothing)
        ' Detail-line columns use the DetS alias, with product and quality-state names taken from
        ' P and EC. Because they are appended after every header statement, they always follow the
        ' header columns in the output.
        strAgrupado = strAgrupado + IIf(chkIDProductoDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.IDProducto", " DetS.IDProducto"), Nothing)
        strAgrupado = strAgrupado + IIf(chkNomProductoDS.Checked = True, IIf(strAgrupado <> Nothing, ", P.Nombre  ", " P.Nombre   "), Nothing)
        strAgrupado = strAgrupado + IIf(chkTipoLoteDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.TipoLote", " DetS.TipoLote"), Nothing)
        strAgrupado = strAgrupado + IIf(chkLoteDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.Lote", " DetS.Lote"), Nothing)
        strAgrupado = strAgrupado + IIf(chkCantReqDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.CantidadRequerida", " DetS.CantidadRequerida"), Nothing)
        strAgrupado = strAgrupado + IIf(chkCantSurtDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.CantidadSurtida", " DetS.CantidadSurtida"), Nothing)
        strAgrupado = strAgrupado + IIf(chkObsDetDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.Observacion", " DetS.Observacion"), Nothing)
        strAgrupado = strAgrupado + IIf(chkNota1DetDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.Nota1", " DetS.Nota1"), Nothing)
        strAgrupado = strAgrupado + IIf(chkNota2DetDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.Nota2", " DetS.Nota2"), Nothing)
        strAgrupado = strAgrupado + IIf(chkIDEdoCalDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.IDEstadoCalidad", " DetS.IDEstadoCalidad"), Nothing)
        ' The leading-space branch exists so that the text stays well formed when a detail or set
        ' column is the first one checked.
        strAgrupado = strAgrupado + IIf(chkNombreEdoCalDS.Checked = True, IIf(strAgrupado <> Nothing, ", EC.Nombre ", " EC.Nombre  "), Nothing)
        strAgrupado = strAgrupado + IIf(chkIDEmbarqueDS.Checked = True, IIf(strAgrupado <> Nothing, ", DetS.IDEmbarque ", " DetS.IDEmbarque  "), Nothing)
        ''Conjunto-------------
        strAgrupado = strAgrupado + IIf(chkConjuntoDS.Checked = True, IIf(strAgrupado <> Nothing, ", TC.IDConjunto", " TC.IDConjunto"), Nothing)
        ' Set columns under the TC alias are appended last. Some literals leave out the space
        ' after the comma, and the result is still valid comma-separated text.
        strAgrupado = strAgrupado + IIf(chkFechaHoraDS.Checked = True, IIf(strAgrupado <> Nothing, ",TC.FechaHora", " TC.FechaHora"), Nothing)
        strAgrupado = strAgrupado + IIf(chkUsuarioDS.Checked = True, IIf(strAgrupado <> Nothing, ", TC.IDUsuario", " TC.IDUsuario"), Nothing)
        strAgrupado = strAgrupado + IIf(chkEdoCalDS.Checked = True, IIf(strAgrupado <> Nothing, ", TC.IDEstadoCalidad ", " TC.IDEstadoCalidad "), Nothing)
        strAgrupado = strAgrupado + IIf(chkIDProdDS.Checked = True, IIf(strAgrupado <> Nothing, ", TC.IDProducto ", " TC.IDProducto "), Nothing)
        strAgrupado = strAgrupado + IIf(chkLIntDS.Checked = True, IIf(strAgrupado <> Nothing, ",TC.LoteInterno", " TC.LoteInterno"), Nothing)
        strAgrupado = strAgrupado + IIf(chkLFabDSTC.Checked = True, IIf(strAgrupado <> Nothing, ", TC.LoteFabricante", " TC.LoteFabricante"), Nothing)
        strAgrupado = strAgrupado + IIf(chkLProvDSTC.Checked = True, IIf(strAgrupado <> Nothing, ", TC.LoteProveedor", " TC.LoteProveedor"), Nothing)
        ' This first-column branch carries two leading spaces; like the other padding, it only
        ' adds whitespace before the name.
        strAgrupado = strAgrupado + IIf(chkCantidadDS.Checked = True, IIf(strAgrupado <> Nothing, ", TC.Cantidad", "  TC.Cantidad"), Nothing)
        strAgrupado = strAgrupado + IIf(chkObsTCDS.Checked = True, IIf(strAgrupado <> Nothing, ",  TC.Observacion ", " TC.Observacion "), Nothing)
        strAgrupado = strAgrupado + IIf(chkNota1TCDS.Checked = True, IIf(strAgrupado <> Nothing, ", TC.Nota1 ", " TC.Nota1 "), Nothing)
        strAgrupado = strAgrupado + IIf(chkNota2TCDS.Checked = True, IIf(strAgrupado <> Nothing, ",  TC.Nota2 ", "  TC.Nota2 "), Nothing)
        strAgrupado = strAgrupado + IIf(chkPedimentoDS.Checked = True, IIf(strAgrupado <> Nothing, ", TC.Pedimento", " TC.Pedimento"), Nothing)
        strAgrupado = strAgrupado + IIf(chkFechaPedimentoDS.Checked = True, IIf(strAgrupado <> Nothing, ", TC.FechaPedimento", " TC.FechaPedimento"), Nothing)

        ' Returns the assembled list with its leading space kept. The text holds only fixed column
        ' names chosen by checkbox state, never text typed by the user.
        Return strAgrupado
    End Function
End Class
