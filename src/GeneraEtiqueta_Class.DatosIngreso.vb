' Turns one field definition of a label template into text appended to a label string, using the
' data values held by GeneraEtiqueta_Class. The method reads the field name from
' DetalleEtiqueta.Campo and picks the matching class value. It then appends the field's Valor text
' followed by that value. A caller builds a whole label by calling it once per template field with
' the same string, so the order of calls fixes the order of the output. Apart from the box count
' recalculated in the Caja case, it only reads class state.
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Partial Public Class GeneraEtiqueta_Class : Inherits ErrorGenerica_Class

#Region " Propiedades y Metodos Privado "

    ''' <summary>
    ''' CadenaEtiqueta is passed ByRef and grows in place, and nothing is returned. DetalleEtiqueta
    ''' supplies Campo, which selects the value, Valor, the text written before it, and TamanoCampo,
    ''' which caps the length of the fields cut with Mid.
    ''' </summary>
    Private Sub _DatosIngreso(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)
        Select Case DetalleEtiqueta.Campo
            Case "IDConjunto"
                ' In Visual Basic a String compared with Nothing treats Nothing as an empty
                ' string, so a null or empty ID skips the whole field, Valor prefix included. The
                ' same guard skips zero on numeric fields and the default value on Date fields.
                If IDConjunto <> Nothing Then
                    ' With Preingreso set, the ID is written inside the literal text REPLACE( ...
                    ' ). For example, Valor "A" and IDConjunto " P12 " give "AREPLACE(P12)", and
                    ' otherwise "AP12".
                    If Preingreso Then
                        CadenaEtiqueta &= DetalleEtiqueta.Valor & "REPLACE(" & IDConjunto.Trim & ")"
                    Else
                        CadenaEtiqueta &= DetalleEtiqueta.Valor & IDConjunto.Trim
                    End If
                End If
            Case "IDBodega"
                If IDBodega <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDBodega.ToString
                End If
            Case "NombreBodega"
                If NombreBodega <> Nothing Then
                    ' Mid keeps at most TamanoCampo characters from position 1, so with
                    ' TamanoCampo 10, "Bodega Central" becomes "Bodega Cen" and a shorter name is
                    ' kept whole. A TamanoCampo of zero writes only the prefix, and a negative one
                    ' makes Mid throw.
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Mid(NombreBodega.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If
            Case "IDCompania"
                If IDCompania <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDCompania.ToString
                End If
            Case "NombreCompania"
                If NombreCompania <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Mid(NombreCompania.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If
            Case "IDTipoContenedor"
                If IDTipoContenedor <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDTipoContenedor.ToString
                End If
            Case "NombreTipoContenedor"
                If NombreTipoContenedor <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & NombreTipoContenedor.Trim
                End If
            Case "IDContenedor"
                If IDContenedor <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDContenedor.Trim
                End If
            Case "IDDocumentoIngreso"
                If IDDocumentoIngreso <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDDocumentoIngreso.Trim
                End If
            Case "IDDetalleIngreso"
                If IDDetalleIngreso <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDDetalleIngreso.ToString
                End If
            Case "IDEstadoCalidad"
                If IDEstadoCalidad <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDEstadoCalidad.Trim
                End If
            Case "NombreEstadoCalidad"
                If NombreEstadoCalidad <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Mid(NombreEstadoCalidad.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If
            Case "IDProducto"
                If IDProducto <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDProducto.Trim.ToString
                End If
            Case "NombreProducto"
                If NombreProducto <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Mid(NombreProducto.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If
            Case "EAN13"
                If EAN13 <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & EAN13.Trim
                End If
            Case "DUN14"
                If DUN14 <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & DUN14.ToString
                End If
            Case "UPC128"
                If UPC128 <> Nothing Then
                    ' UPC128 is appended as stored, with no Trim.
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & UPC128
                End If
            Case "IDUnidadMedida"
                If IDUnidadMedida <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDUnidadMedida.Trim
                End If
            Case "NombreUnidadMedida"
                If NombreUnidadMedida <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Mid(NombreUnidadMedida.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If
            Case "IDUbicacion"
                If IDUbicacion <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDUbicacion.ToString
                End If
            Case "LoteInterno"
                If LoteInterno <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & LoteInterno.Trim
                End If
            Case "LoteFabricante"
                If LoteFabricante <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & LoteFabricante.Trim
                End If
            Case "LoteProveedor"
                If LoteProveedor <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & LoteProveedor.Trim
                End If
            Case "CajaXConjunto"
                If CajaXConjunto <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & CajaXConjunto.ToString
                End If
            Case "UnidadXCaja"
                If UnidadXCaja <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & UnidadXCaja.ToString
                End If
            Case "Cantidad"
                If Cantidad <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Cantidad.ToString
                End If
            Case "Caja"
                ' The box count is recomputed before Caja is tested. Visual Basic / is floating
                ' division, so Cantidad 100 and UnidadXCaja 12 give 8.333..., which is converted
                ' to the type of _Cajas on assignment. When UnidadXCaja is zero or less, _Cajas
                ' keeps its previous value and no division by zero happens.
                If UnidadXCaja > 0 Then
                    _Cajas = Cantidad / UnidadXCaja
                End If
                If Caja <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Caja.ToString
                End If
            Case "FechaCaducidad"
                If FechaCaducidad <> Nothing Then
                    ' ConvierteFecha sets the date text's format, not the template field.
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & ConvierteFecha(FechaCaducidad)
                End If
            Case "FechaReanalisis"
                If FechaReanalisis <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & ConvierteFecha(FechaReanalisis)
                End If
            Case "IDOrigen"
                If IDOrigen <> Nothing Then
                    ' Origin and destination values are appended as stored, with no Trim or length
                    ' cap, unlike the name fields cut with Mid.
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDOrigen
                End If
            Case "NombreOrigen"
                If NombreOrigen <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & NombreOrigen
                End If
            Case "IDDestino"
                If IDDestino <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & IDDestino
                End If
            Case "NombreDestino"
                If NombreDestino <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & NombreDestino
                End If
            Case "NombreEtiqueta"
                If NombreEtiqueta <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Mid(NombreEtiqueta.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If
            Case "Fecha"
                ' Fecha and FechaHora have no guard and always write the current date, or date and
                ' time, read at the moment this field is processed.
                CadenaEtiqueta &= DetalleEtiqueta.Valor & ConvierteFecha(Date.Today)
            Case "FechaHora"
                CadenaEtiqueta &= DetalleEtiqueta.Valor & ConvierteFechaHora(Date.Now)
            Case "Especie"
                If Especie <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Especie
                End If
            Case "Variedad"
                If Variedad <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Variedad
                End If
            Case "Calibre"
                If Calibre <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Calibre
                End If
            Case "Categoria"
                If Categoria <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Categoria
                End If
            Case "Origen"
                If Origen <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Origen
                End If
            Case "NombreGrupoProducto"
                If NombreGrupoProducto <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & NombreGrupoProducto
                End If
            Case "NombreDivisionProducto"
                If NombreDivisionProducto <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & NombreDivisionProducto
                End If
            Case "NombreFamiliaProducto"
                If NombreFamiliaProducto <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & NombreFamiliaProducto
                End If
            Case "IDConjuntoSSCC"
                ' A new EasyWMS_Class is created for every IDConjuntoSSCC field, even when
                ' IDConjunto is empty and nothing is written. ConviertePalletASSCC receives the
                ' untrimmed IDConjunto, unaffected by Preingreso, and its result is appended.
                Dim BaseDatos As New EasyWMS_Class

                If IDConjunto <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & BaseDatos.ConviertePalletASSCC(IDConjunto)
                End If

                ' This only drops the local reference and leaves the object to the garbage
                ' collector.
                BaseDatos = Nothing
            Case "Observacion"
                If Observacion <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Observacion
                End If
            Case "Nota1"
                If Nota1 <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Nota1
                End If
            Case "Nota2"
                If Nota2 <> Nothing Then
                    CadenaEtiqueta &= DetalleEtiqueta.Valor & Nota2
                End If
            ' A field name that matches no case writes Valor alone, so a template entry can carry
            ' fixed text with no data value.
            Case Else
                CadenaEtiqueta &= DetalleEtiqueta.Valor
        End Select
    End Sub

#End Region

End Class
