' Builds the column list for a grouped report of entry documents from the page's check boxes.
' Agrupado reads each box in a fixed order and appends an alias-qualified column reference such as
' DI.IDBodega for every checked one. The list mixes document header columns (DI with B, C, T, O),
' detail columns (DetI with P, EC) and TC columns. Any statement that embeds it needs tables under
' those aliases.
Imports iTextSharp.text.pdf
Imports System.Data.OleDb

Partial Public Class PDF_ABC
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns the checked columns as one comma-separated string. The order always follows the
    ''' code, not the order the boxes were clicked. For example, with only chkIDDI and chknombodega
    ''' checked the result is " DI.IDDocumentoIngreso,B.Nombre ". With no box checked the result
    ''' stays Nothing.
    ''' </summary>
    Private Function Agrupado() As String

        ' Starts as Nothing. In Visual Basic string comparison Nothing counts as an empty string,
        ' so the separator tests below treat it as "no column yet".
        Dim strCampos As String = Nothing


        ' Plain assignment resets the list on every call. strCampos is still Nothing here, so the
        ' inner test is always false and the first fragment never gets a leading comma.
        strCampos = IIf(chkIDDI.Checked = True, IIf(strCampos <> Nothing, ", DI.IDDocumentoIngreso", " DI.IDDocumentoIngreso"), Nothing)
        ' Each later line appends with +=. When its box is clear, IIf yields Nothing, which adds
        ' no text. When checked, the inner IIf puts ", " before the column only if an earlier
        ' column was added, so exactly one comma sits between entries.
        strCampos += IIf(chkidBodega.Checked = True, IIf(strCampos <> Nothing, ", DI.IDBodega", " DI.IDBodega"), Nothing)
        strCampos += IIf(chknombodega.Checked = True, IIf(strCampos <> Nothing, ",B.Nombre ", " B.Nombre"), Nothing)
        strCampos += IIf(chkidcompania.Checked = True, IIf(strCampos <> Nothing, ", DI.IDCompania", " DI.IDCompania"), Nothing)
        strCampos += IIf(chknombrecompania.Checked = True, IIf(strCampos <> Nothing, ", C.Nombre ", " C.Nombre"), Nothing)
        strCampos += IIf(chkidtipoingreso.Checked = True, IIf(strCampos <> Nothing, ", DI.IDTipoIngreso", " DI.IDTipoIngreso"), Nothing)
        ' Extra leading or trailing spaces in some fragments only pad the list and do not change
        ' which columns are named.
        strCampos += IIf(chkNombretipoingreso.Checked = True, IIf(strCampos <> Nothing, ", T.Nombre ", " T.Nombre "), Nothing)
        strCampos += IIf(chkOrigen.Checked = True, IIf(strCampos <> Nothing, ", DI.IDOrigen ", " DI.IDOrigen"), Nothing)
        strCampos += IIf(chkNombreOrigen.Checked = True, IIf(strCampos <> Nothing, ", O.Nombre ", " O.Nombre "), Nothing)
        strCampos += IIf(chkDoctoAlt.Checked = True, IIf(strCampos <> Nothing, ", DI.DocumentoAlternativo", " DI.DocumentoAlternativo"), Nothing)
        strCampos += IIf(chkDoctoRef.Checked = True, IIf(strCampos <> Nothing, ", DI.DocumentoReferencia", " DI.DocumentoReferencia"), Nothing)
        strCampos += IIf(chkFechaDocto.Checked = True, IIf(strCampos <> Nothing, ", DI.FechaDocumento", " DI.FechaDocumento"), Nothing)
        strCampos += IIf(chkFechaFin.Checked = True, IIf(strCampos <> Nothing, ", DI.FechaFin", " DI.FechaFin"), Nothing)
        strCampos += IIf(chkObsCab.Checked = True, IIf(strCampos <> Nothing, ", DI.Observacion", " DI.Observacion"), Nothing)
        strCampos += IIf(chkNota1Cab.Checked = True, IIf(strCampos <> Nothing, ", DI.Nota1 ", " DI.Nota1 "), Nothing)
        strCampos += IIf(chkNota2Cab.Checked = True, IIf(strCampos <> Nothing, ", DI.Nota2 ", " DI.Nota2 "), Nothing)
        ' From here the columns come from the DetI detail rows and their product (P) and
        ' quality-state (EC) lookups.
        strCampos += IIf(chkIDDetDI.Checked = True, IIf(strCampos <> Nothing, ", DetI.IDDetalleIngreso", " DetI.IDDetalleIngreso"), Nothing)
        strCampos += IIf(chkIDProducto.Checked = True, IIf(strCampos <> Nothing, ", DetI.IDProducto", " DetI.IDProducto"), Nothing)
        strCampos += IIf(chkNombreProd.Checked = True, IIf(strCampos <> Nothing, ", P.Nombre  ", " P.Nombre  "), Nothing)
        strCampos += IIf(chkLFab.Checked = True, IIf(strCampos <> Nothing, ", DetI.LoteFabricante", " DetI.LoteFabricante"), Nothing)
        strCampos += IIf(chkLProv.Checked = True, IIf(strCampos <> Nothing, ", DetI.LoteProveedor", " DetI.LoteProveedor"), Nothing)
        strCampos += IIf(chkCantPedida.Checked = True, IIf(strCampos <> Nothing, ", DetI.CantidadPedida", " DetI.CantidadPedida"), Nothing)
        strCampos += IIf(chkCantRec.Checked = True, IIf(strCampos <> Nothing, ", DetI.CantidadRecibida", " DetI.CantidadRecibida"), Nothing)
        strCampos += IIf(chkObsDet.Checked = True, IIf(strCampos <> Nothing, ", DetI.Observacion", " DetI.Observacion"), Nothing)
        strCampos += IIf(chkNota1Det.Checked = True, IIf(strCampos <> Nothing, ", DetI.Nota1", " DetI.Nota1"), Nothing)
        strCampos += IIf(chkNota2Det.Checked = True, IIf(strCampos <> Nothing, ", DetI.Nota2", " DetI.Nota2"), Nothing)
        strCampos += IIf(chkIDEdoCal.Checked = True, IIf(strCampos <> Nothing, ", DetI.IDEstadoCalidad", " DetI.IDEstadoCalidad"), Nothing)
        strCampos += IIf(chkNombreEdoCal.Checked = True, IIf(strCampos <> Nothing, ", EC.Nombre ", " EC.Nombre  "), Nothing)
        ' The remaining columns all use the TC alias, which appears in no other fragment.
        strCampos += IIf(chkConjunto.Checked = True, IIf(strCampos <> Nothing, ", TC.IDConjunto", " TC.IDConjunto"), Nothing)
        strCampos += IIf(chkFechaHora.Checked = True, IIf(strCampos <> Nothing, ",TC.FechaHora", " TC.FechaHora"), Nothing)
        strCampos += IIf(chkIDUsuario.Checked = True, IIf(strCampos <> Nothing, ", TC.IDUsuario", " TC.IDUsuario"), Nothing)
        strCampos += IIf(chkIDEstadoCalidadTC.Checked = True, IIf(strCampos <> Nothing, ", TC.IDEstadoCalidad ", " TC.IDEstadoCalidad "), Nothing)
        strCampos += IIf(chkIDProductoTC.Checked = True, IIf(strCampos <> Nothing, ", TC.IDProducto ", " TC.IDProducto "), Nothing)
        strCampos += IIf(chkLoteInternoTC.Checked = True, IIf(strCampos <> Nothing, ",TC.LoteInterno", " TC.LoteInterno"), Nothing)
        strCampos += IIf(chkLoteFabricanteTC.Checked = True, IIf(strCampos <> Nothing, ", TC.LoteFabricante", " TC.LoteFabricante"), Nothing)
        strCampos += IIf(chkLoteProveedorTC.Checked = True, IIf(strCampos <> Nothing, ", TC.LoteProveedor", " TC.LoteProveedor"), Nothing)
        strCampos += IIf(chkCantidadTC.Checked = True, IIf(strCampos <> Nothing, ", TC.Cantidad", "  TC.Cantidad"), Nothing)
        strCampos += IIf(chkObservacionTC.Checked = True, IIf(strCampos <> Nothing, ",  TC.Observacion ", " TC.Observacion "), Nothing)
        strCampos += IIf(chkNota1TC.Checked = True, IIf(strCampos <> Nothing, ", TC.Nota1 ", " TC.Nota1 "), Nothing)
        strCampos += IIf(chkNota2TC.Checked = True, IIf(strCampos <> Nothing, ",  TC.Nota2 ", "  TC.Nota2 "), Nothing)
        strCampos += IIf(chkPedimento.Checked = True, IIf(strCampos <> Nothing, ", TC.Pedimento", " TC.Pedimento"), Nothing)
        strCampos += IIf(chkFechaPedimento.Checked = True, IIf(strCampos <> Nothing, ", TC.FechaPedimento", " TC.FechaPedimento"), Nothing)
        ' Returns whatever accumulated. This may be Nothing, so a caller that needs at least one
        ' column must check before using it.
        Agrupado = strCampos
    End Function

End Class
