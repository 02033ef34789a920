' Turns the user's checkbox selections into a comma-separated list of column names, and shows the
' input or output options panel that matches the chosen document type. Campos walks every checkbox
' in a fixed order (header, detail, quality status, traceability) and appends one name for each
' checked box. The order of the list therefore follows the order of the code, not the order in
' which boxes were clicked. The drop-down handler hides both panels before showing one, so at most
' one panel is visible after it runs.
Imports System.Drawing
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Partial Public Class PDF_ABC
    Inherits System.Web.UI.Page


#Region "chk:Cabecero"
#Region "Cabecero"
#End Region

#Region "Detalle"
#End Region

#Region "Ingreso"
#Region "Ingreso:Detalle"
#End Region

#Region "Ingreso:Trazabilidad"
#End Region
#End Region
#End Region

#Region "Concatenar"
    ''' <summary>
    ''' Returns Nothing when no box is checked; otherwise it returns the checked names joined by
    ''' commas. For example, checking only chkidBodega and chkFechaDocto gives " IDBodega,
    ''' FechaDocumento".
    ''' </summary>
    Private Function Campos() As String
        ' Starts as Nothing so the inner IIf tests below can tell whether a name has already been
        ' added; VB treats a Nothing string as equal to "" in the comparison.
        Dim cadena As String = Nothing

        ' Because cadena is still Nothing at this point, this line can only yield the form without
        ' a comma, or Nothing.
        cadena = IIf(Me.chkIDDI.Checked = True, IIf(cadena <> Nothing, ", IDDocumentoIngreso", " IDDocumentoIngreso"), Nothing)
        ' Each step picks the ", Name" form once cadena holds something and the " Name" form
        ' otherwise, so the result never starts with a comma. Appending Nothing leaves cadena
        ' unchanged. IIf evaluates both branches, which does no harm here because they are plain
        ' literals.
        cadena += IIf(Me.chkidBodega.Checked = True, IIf(cadena <> Nothing, ", IDBodega", " IDBodega"), Nothing)
        cadena += IIf(Me.chknombodega.Checked = True, IIf(cadena <> Nothing, ",NombreBodega ", " NombreBodega"), Nothing)
        cadena += IIf(Me.chkidcompania.Checked = True, IIf(cadena <> Nothing, ", IDCompania", " IDCompania"), Nothing)
        cadena += IIf(Me.chknombrecompania.Checked = True, IIf(cadena <> Nothing, ", NombreCompania ", " NombreCompania"), Nothing)
        cadena += IIf(Me.chkidtipoingreso.Checked = True, IIf(cadena <> Nothing, ", IDTipoIngreso", " IDTipoIngreso"), Nothing)
        cadena += IIf(Me.chkNombretipoingreso.Checked = True, IIf(cadena <> Nothing, ", NombreTipoIngreso ", " NombreTipoIngreso "), Nothing)
        cadena += IIf(Me.chkOrigen.Checked = True, IIf(cadena <> Nothing, ", IDOrigen ", " IDOrigen"), Nothing)
        cadena += IIf(Me.chkNombreOrigen.Checked = True, IIf(cadena <> Nothing, ", NombreOrigen ", " NombreOrigen "), Nothing)

        cadena += IIf(Me.chkDoctoAlt.Checked = True, IIf(cadena <> Nothing, ", DocumentoAlternativo", " DocumentoAlternativo"), Nothing)
        cadena += IIf(Me.chkDoctoRef.Checked = True, IIf(cadena <> Nothing, ", DocumentoReferencia", " DocumentoReferencia"), Nothing)
        cadena += IIf(Me.chkFechaDocto.Checked = True, IIf(cadena <> Nothing, ", FechaDocumento", " FechaDocumento"), Nothing)
        cadena += IIf(Me.chkFechaFin.Checked = True, IIf(cadena <> Nothing, ", FechaFin", " FechaFin"), Nothing)
        cadena += IIf(Me.chkObsCab.Checked = True, IIf(cadena <> Nothing, ", ObservacionCab ", " ObservacionCab "), Nothing)
        cadena += IIf(Me.chkNota1Cab.Checked = True, IIf(cadena <> Nothing, ", Nota1Cab ", " Nota1Cab "), Nothing)
        cadena += IIf(Me.chkNota2Cab.Checked = True, IIf(cadena <> Nothing, ", Nota2Cab ", " Nota2Cab "), Nothing)
        '....Detalle
        cadena += IIf(Me.chkIDDetDI.Checked = True, IIf(cadena <> Nothing, ", IDDetalleIngreso", " IDDetalleIngreso"), Nothing)
        ' Detail-line names continue the same running string, so they always follow every header
        ' name that was checked.
        cadena += IIf(Me.chkIDProducto.Checked = True, IIf(cadena <> Nothing, ", IDProducto", " IDProducto"), Nothing)
        cadena += IIf(Me.chkNombreProd.Checked = True, IIf(cadena <> Nothing, ", NombreProducto ", " NombreProducto  "), Nothing)
        cadena += IIf(Me.chkLFab.Checked = True, IIf(cadena <> Nothing, ", LoteFabricante", " LoteFabricante"), Nothing)
        cadena += IIf(Me.chkLProv.Checked = True, IIf(cadena <> Nothing, ", LoteProveedor", " LoteProveedor"), Nothing)
        cadena += IIf(Me.chkCantPedida.Checked = True, IIf(cadena <> Nothing, ", CantidadPedida", " CantidadPedida"), Nothing)
        cadena += IIf(Me.chkCantRec.Checked = True, IIf(cadena <> Nothing, ", CantidadRecibida", " CantidadRecibida"), Nothing)
        cadena += IIf(Me.chkObsDet.Checked = True, IIf(cadena <> Nothing, ", ObservacionDet", " ObservacionDet"), Nothing)
        cadena += IIf(Me.chkNota1Det.Checked = True, IIf(cadena <> Nothing, ", Nota1Det", " Nota1Det"), Nothing)
        cadena += IIf(Me.chkNota2Det.Checked = True, IIf(cadena <> Nothing, ", Nota2Det", " Nota2Det"), Nothing)
        'Ingreso.............
        '...Detalle
        cadena += IIf(Me.chkIDEdoCal.Checked = True, IIf(cadena <> Nothing, ", IDEstadoCalidad", " IDEstadoCalidad"), Nothing)
        ' Quality-status names come next; the spacing inside each literal is carried into the
        ' result exactly as written.
        cadena += IIf(Me.chkNombreEdoCal.Checked = True, IIf(cadena <> Nothing, ", NombreEstadoCalidad ", " NombreEstadoCalidad  "), Nothing)
        cadena += IIf(Me.chkConjunto.Checked = True, IIf(cadena <> Nothing, ", IDConjunto", " IDConjunto"), Nothing)
        cadena += IIf(Me.chkFechaHora.Checked = True, IIf(cadena <> Nothing, ",FechaHora", " FechaHora"), Nothing)
        cadena += IIf(Me.chkIDUsuario.Checked = True, IIf(cadena <> Nothing, ", IDUsuario", " IDUsuario"), Nothing)
        '...Trazabilidad
        cadena += IIf(Me.chkIDEstadoCalidadTC.Checked = True, IIf(cadena <> Nothing, ", IDEstadoCalidadTC", " IDEstadoCalidadTC"), Nothing)
        ' Traceability names use the same pattern, so they land after all header, detail and
        ' quality-status names.
        cadena += IIf(Me.chkIDProductoTC.Checked = True, IIf(cadena <> Nothing, ", IDProductoTC", " IDProductoTC"), Nothing)
        cadena += IIf(Me.chkLoteInternoTC.Checked = True, IIf(cadena <> Nothing, ",LoteInterno", " LoteInterno"), Nothing)
        cadena += IIf(Me.chkLoteFabricanteTC.Checked = True, IIf(cadena <> Nothing, ", LoteFabricante", " LoteFabricante"), Nothing)
        cadena += IIf(Me.chkLoteProveedorTC.Checked = True, IIf(cadena <> Nothing, ", LoteProveedor", " LoteProveedor"), Nothing)
        cadena += IIf(Me.chkCantidadTC.Checked = True, IIf(cadena <> Nothing, ", Cantidad", "  Cantidad"), Nothing)
        cadena += IIf(Me.chkObservacionTC.Checked = True, IIf(cadena <> Nothing, ", ObservacionTC", " ObservacionTC"), Nothing)
        cadena += IIf(Me.chkNota1TC.Checked = True, IIf(cadena <> Nothing, ",Nota1TC", " Nota1TC"), Nothing)
        cadena += IIf(Me.chkNota2TC.Checked = True, IIf(cadena <> Nothing, ",  Nota2TC ", "  Nota2TC"), Nothing)
        cadena += IIf(Me.chkPedimento.Checked = True, IIf(cadena <> Nothing, ",Pedimento", "Pedimento"), Nothing)
        cadena += IIf(Me.chkFechaPedimento.Checked = True, IIf(cadena <> Nothing, ", FechaPedimento", " FechaPedimento"), Nothing)


        ' The caller receives Nothing rather than an empty string when nothing was selected.
        Return cadena
    End Function
#End Region

#Region "Mostrar Panel"


    ''' <summary>
    ''' Runs on each selection change of ddlDocumento: value 0 shows the input panel and value 1
    ''' shows the output panel.
    ''' </summary>
    Private Sub ddlDocumento_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlDocumento.SelectedIndexChanged
        ' Both panels are hidden first so that a previous choice never stays visible; any value
        ' other than 0 or 1 leaves both hidden.
        Me.pnlIngreso.Visible = False
        Me.pnlSalida.Visible = False

        ' SelectedValue is a string, so VB converts it in order to compare it with the number 0.
        ' Exit Sub skips the remaining test once the input panel is shown.
        If Me.ddlDocumento.SelectedValue = 0 Then
            Me.pnlIngreso.Visible = True
            Exit Sub
        ElseIf Me.ddlDocumento.SelectedValue = 1 Then
            Me.pnlSalida.Visible = True
        End If
    End Sub


#End Region
End Class
