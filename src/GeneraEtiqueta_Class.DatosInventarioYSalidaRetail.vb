' Builds label text one detail at a time. Each call reads the detail's Campo and appends the
' detail's Valor, followed by the matching value held in this class, to the caller's string. That
' string is passed ByRef, so successive calls extend it in call order. There are two variants, one
' for inventory labels and one for retail dispatch labels. Both follow the rule that a field with
' no data (zero, empty or Date.MinValue) adds nothing at all, not even its Valor, while an
' unrecognized Campo appends Valor alone.
Option Strict Off
Option Explicit On

Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Inventory variant. Values come from this class's own members, so they must be set before the
    ''' call; otherwise the matching segment is dropped.
    ''' </summary>
    Private Sub _DatosInventario(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)

        Select Case DetalleEtiqueta.Campo
            Case "IDConjunto"
                ' Comparing a String with vbNullString treats Nothing and "" alike, so either one
                ' skips the whole segment, including its Valor prefix.
                If IDConjunto <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDConjunto.Trim()
                End If

            Case "IDBodega"
                If IDBodega <> 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDBodega.ToString()
                End If

            Case "NombreBodega"
                If NombreBodega <> vbNullString Then
                    ' The name is trimmed, then cut to TamanoCampo characters. With TamanoCampo 5,
                    ' "  Central Norte " becomes "Centr", while names shorter than the limit are
                    ' kept whole.
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreBodega.Trim(), 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "IDCompania"
                If IDCompania <> 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDCompania.ToString()
                End If

            Case "NombreCompania"
                If NombreCompania <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreCompania.Trim(), 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "IDTipoInventario"
                ' Numeric identifiers use zero as the "not set" marker, so an ID that is genuinely
                ' 0 can never be printed.
                If Me.IDTipoInventario <> 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Me.IDTipoInventario.ToString()
                End If

            Case "NombreTipoInventario"
                If Me.NombreTipoInventario <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(Me.NombreTipoInventario.Trim(), 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "NombreEtiqueta"
                If Me.NombreEtiqueta <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(Me.NombreEtiqueta.Trim(), 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "Fecha"
                ' The date is always printed and is taken from today's date rather than any stored
                ' value, so this case has no empty check.
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & ConvierteFecha(DateTime.Today)

            Case "FechaHora"
                ' This uses the current moment, so two labels built a second apart can differ
                ' here.
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & ConvierteFechaHora(DateTime.Now)

            ' Any other Campo is treated as fixed label text, and its Valor is appended unchanged.
            Case Else
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor

        End Select

    End Sub

    ''' <summary>
    ''' Retail dispatch variant. Warehouse and company names are trimmed and truncated as in the
    ''' inventory variant, but order, invoice, pallet, supplier and destination values are appended
    ''' as stored, untrimmed and uncut.
    ''' </summary>
    Private Sub _DatosSalidaRetail(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)

        Select Case DetalleEtiqueta.Campo
            Case "IDBodega"
                If IDBodega <> 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDBodega.ToString()
                End If

            Case "NombreBodega"
                If NombreBodega <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreBodega.Trim(), 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "IDCompania"
                If IDCompania <> 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDCompania.ToString()
                End If

            Case "NombreCompania"
                If NombreCompania <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreCompania.Trim(), 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "OrdenCompra1"
                If OrdenCompra1 <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & OrdenCompra1.ToString()
                End If

            Case "OrdenCompra2"
                If OrdenCompra2 <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & OrdenCompra2.ToString()
                End If

            Case "OrdenCompra3"
                If OrdenCompra3 <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & OrdenCompra3.ToString()
                End If

            Case "Fecha"
                ' Uses the stored Fecha. Date.MinValue, the default of an unassigned Date, marks
                ' it as absent and drops the segment.
                If Fecha <> Date.MinValue Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & ConvierteFecha(Fecha)
                End If

            Case "Bultos"
                ' Bultos is compared with vbNullString, so it is held as text; an empty value
                ' omits the segment rather than printing zero.
                If Bultos <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Bultos.ToString()
                End If

            Case "Factura"
                If Factura <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Factura.ToString()
                End If

            Case "Pallet"
                If Pallet <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Pallet.ToString()
                End If

            Case "Proveedor"
                If Proveedor <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Proveedor.ToString()
                End If

            Case "Destino"
                If Me.Destino <> vbNullString Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Me.Destino.ToString()
                End If

            ' Unknown Campo values pass their Valor through as literal text, the same as in the
            ' inventory variant.
            Case Else
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor

        End Select

    End Sub


End Class
