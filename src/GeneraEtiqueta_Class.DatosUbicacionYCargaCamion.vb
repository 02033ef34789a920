' Builds label text one detail entry at a time: each call appends the entry's literal Valor,
' followed by the current value of the class member that the entry's Campo names. _DatosUbicacion
' handles warehouse, company and location fields. _DatosCargaCamion handles a smaller set for
' truck-load labels. Both extend the caller's string through a ByRef parameter, so repeated calls
' over a label's entries build the text in order. When the chosen member is zero or empty, the
' whole entry is left out, prefix included.
Imports System.IO.Ports
Imports Microsoft.VisualBasic

Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class


    ''' <summary>
    ''' Appends one location-label entry to CadenaEtiqueta and never clears it, so the caller
    ''' controls the starting text.
    ''' </summary>
    Private Sub _DatosUbicacion(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)

        ' Campo selects which member is rendered; a name not listed below falls through to Case
        ' Else.
        Select Case DetalleEtiqueta.Campo

            Case "IDBodega"
                ' A zero ID counts as no value, so the method returns without appending Valor; the
                ' prefix never appears without its data.
                If IDBodega = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDBodega.ToString

            Case "NombreBodega"
                ' Under VB string comparison an empty string also equals Nothing, so a blank name
                ' is skipped just like an unset one.
                If NombreBodega = Nothing Then Exit Sub
                ' Mid caps the trimmed name at TamanoCampo characters: "Bodega Central" with
                ' TamanoCampo 6 adds "Bodega", while a name shorter than the limit is added whole.
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreBodega.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "IDCompania"
                If IDCompania = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDCompania.ToString

            Case "NombreCompania"
                If NombreCompania = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreCompania.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "IDNave"
                ' For a numeric member, comparing with Nothing is the same as comparing with zero,
                ' so such a check acts like the IDBodega one.
                If IDNave = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDNave.ToString

            Case "NombreNave"
                If NombreNave = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreNave.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "IDArea"
                If IDArea = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDArea.ToString

            Case "NombreArea"
                If NombreArea = Nothing Then Exit Sub
                ' Area, sector, aisle, use and type names are trimmed but not cut to TamanoCampo,
                ' so long values go in at full length.
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreArea.Trim

            Case "IDSector"
                If IDSector = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDSector.ToString

            Case "NombreSector"
                If NombreSector = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreSector.Trim

            Case "IDPasillo"
                If IDPasillo = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDPasillo.Trim

            Case "NombrePasillo"
                If NombrePasillo = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombrePasillo.Trim

            Case "IDLado"
                If IDLado = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDLado.ToString()

            Case "IDUbicacion"
                If IDUbicacion = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDUbicacion.ToString

            Case "IDUsoUbicacion"
                If IDUsoUbicacion = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDUsoUbicacion.ToString

            Case "NombreUsoUbicacion"
                If NombreUso = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreUso.Trim

            Case "IDTipoUbicacion"
                If IDTipoUbicacion = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDTipoUbicacion.ToString

            Case "NombreTipoUbicacion"
                If NombreTipo = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreTipo.Trim

            Case "PosX"
                If PosX = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & PosX.ToString

            Case "PosY"
                If PosY = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & PosY.ToString

            Case "Capacidad"
                If Capacidad = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Capacidad.ToString

            Case "NombreEtiqueta"
                If NombreEtiqueta = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreEtiqueta.Trim, 1, DetalleEtiqueta.TamanoCampo)

            ' Date fields have no empty check and are always appended, using the day on which the
            ' entry is processed, formatted by General_Module.ConvierteFecha.
            Case "Fecha"
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFecha(Date.Today)

            Case "FechaHora"
                ' DateTime.Now is read on each call, so two FechaHora entries on one label can
                ' differ if the clock moves between them.
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFechaHora(DateTime.Now)

            Case "NombreUbicacion"
                If NombreUbicacion = Nothing Then Exit Sub
                ' NombreUbicacion is appended as stored, with neither Trim nor truncation.
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreUbicacion

            Case Else

                ' Any other Campo contributes only its Valor, which lets detail entries carry
                ' fixed text between data fields.
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor

        End Select

    End Sub

    ''' <summary>
    ''' Appends one truck-load label entry using the same company, warehouse, label-name and date
    ''' handling as _DatosUbicacion; location field names land in Case Else and add only their
    ''' Valor.
    ''' </summary>
    Private Sub _DatosCargaCamion(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)

        Select Case DetalleEtiqueta.Campo

            Case "IDConjunto"
                ' IDConjunto is trimmed but not truncated, and an empty or unset value drops the
                ' whole entry.
                If IDConjunto = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDConjunto.Trim

            Case "IDBodega"
                ' IDBodega is tested against Nothing here rather than 0; for a numeric member both
                ' tests skip the same zero value.
                If IDBodega = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDBodega.ToString

            Case "NombreBodega"
                If NombreBodega = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreBodega.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "IDCompania"
                If IDCompania = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDCompania.ToString

            Case "NombreCompania"
                If NombreCompania = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreCompania.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "NombreEtiqueta"
                If NombreEtiqueta = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreEtiqueta.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "Fecha"
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFecha(Date.Today)

            Case "FechaHora"
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFechaHora(DateTime.Now)

            ' Unmatched entries add their Valor unchanged, as in the location method.
            Case Else

                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor

        End Select

    End Sub

End Class
