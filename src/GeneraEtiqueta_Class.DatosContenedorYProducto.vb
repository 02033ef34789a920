' Builds a label string one field at a time by appending a detail's prefix text and then a value
' taken from this object's state. _DatosContenedor covers container, warehouse, company and size
' data, and _DatosProducto covers product data. Both routines take the label string ByRef, so the
' object's fields must already be filled before they are called. An empty or zero value drops the
' whole field, prefix included. Fields not listed in a routine only add the prefix text.
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Appends to CadenaEtiqueta the field named by DetalleEtiqueta.Campo. Valor goes first and the
    ''' value second, so a caller calling this for each detail in turn builds the whole label in
    ''' order.
    ''' </summary>
    Private Sub _DatosContenedor(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)

        ' Campo is matched as an exact string under the project's Option Compare setting, which is
        ' case-sensitive under the default Binary, so "peso" would fall to Case Else.
        Select Case DetalleEtiqueta.Campo

            Case "IDContenedor"
                ' VB's string = treats Nothing and "" as equal, so both skip the field with no
                ' prefix. A string of spaces is not skipped: it adds the prefix and then an empty
                ' value after Trim.
                If IDContenedor = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDContenedor.Trim

            Case "NombreContenedor"
                If NombreContenedor = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreContenedor.Trim

            Case "IDBodega"
                ' Zero stands for "no value" here, so a real ID or measure of 0 is never printed.
                ' The same holds for every numeric case below.
                If IDBodega = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDBodega.ToString

            Case "NombreBodega"
                If NombreBodega = Nothing Then Exit Sub
                ' Trimming comes before cutting to TamanoCampo characters. For example, "  Bodega
                ' Central " becomes "Bodega Central", and a TamanoCampo of 6 gives "Bodega". If
                ' TamanoCampo is larger than the text, Mid returns the whole text.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreBodega.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "IDCompania"
                If IDCompania = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDCompania.ToString

            Case "NombreCompania"
                If NombreCompania = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreCompania.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "IDTipoContenedor"
                If IDTipoContenedor = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDTipoContenedor.ToString

            Case "NombreTipoContenedor"
                If NombreTipoContenedor = Nothing Then Exit Sub
                ' Unlike the warehouse and company names, the type name is trimmed but not cut to
                ' TamanoCampo, so it can be longer than the field.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreTipoContenedor.Trim

            Case "Tolerancia"
                If Tolerancia = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Tolerancia.ToString

            Case "Peso"
                If Peso = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Peso.ToString

            Case "Largo"
                If Largo = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Largo.ToString

            Case "Ancho"
                If Ancho = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Ancho.ToString

            Case "Alto"
                If Alto = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Alto.ToString

            Case "Volumen"
                If Volumen = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Volumen.ToString

            Case "NombreEtiqueta"
                If NombreEtiqueta = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreEtiqueta.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "Fecha"
                ' The date cases have no empty check, so they always write the prefix and the
                ' current date or date-time in the format ConvierteFecha or ConvierteFechaHora
                ' produces.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + ConvierteFecha(Date.Today)

            Case "FechaHora"
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + ConvierteFechaHora(Date.Now)

            Case Else
                ' A detail whose Campo matches no case adds only its Valor, which lets fixed text
                ' or codes in the label template pass through unchanged.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor
        End Select
    End Sub

    ''' <summary>
    ''' Works like _DatosContenedor, but "Peso", "Largo", "Ancho", "Alto" and "Volumen" read the
    ''' P-suffixed fields. The same Campo therefore prints a different value depending on which
    ''' routine the caller picks.
    ''' </summary>
    Private Sub _DatosProducto(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)

        Select Case DetalleEtiqueta.Campo

            Case "IDBodega"
                If IDBodega = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDBodega.ToString

            Case "NombreBodega"
                If NombreBodega = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreBodega.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "IDCompania"
                If IDCompania = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDCompania.ToString

            Case "NombreCompania"
                If NombreCompania = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreCompania.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "IDProducto"
                If IDProducto = Nothing Then Exit Sub
                ' The product ID is trimmed but not cut to TamanoCampo, while NombreProducto below
                ' is cut.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDProducto.Trim.ToString

            Case "NombreProducto"
                If NombreProducto = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreProducto.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "Peso"
                If PesoP = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + PesoP.ToString

            Case "Largo"
                If LargoP = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + LargoP.ToString

            Case "Ancho"
                If AnchoP = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + AnchoP.ToString

            Case "Alto"
                If AltoP = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + AltoP.ToString

            Case "Volumen"
                If VolumenP = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + VolumenP.ToString

            Case "EAN13"
                ' The barcode values are added through ToString with no trim or length limit, so
                ' they appear exactly as stored.
                If EAN13 = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + EAN13.ToString

            Case "UPC128"
                If UPC128 = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + UPC128.ToString

            Case "DUN14"
                If DUN14 = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + DUN14.ToString

            Case "NombreEtiqueta"
                If NombreEtiqueta = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreEtiqueta.Trim, 1, DetalleEtiqueta.TamanoCampo)

            Case "Detalle"
                ' A _Detalle of zero leaves the field out, the same way the numeric measures are
                ' handled.
                If _Detalle = 0 Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + _Detalle.ToString

            Case "Fecha"
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + ConvierteFecha(Date.Today)

            Case "FechaHora"
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + ConvierteFechaHora(Date.Now)

            Case "Especie"
                ' These descriptive texts are added with no Trim or cut, so any padding or length
                ' in the stored value reaches the label unchanged.
                If Especie = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Especie

            Case "Observacion"
                If Observacion = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Observacion

            Case "Nota1"
                If Nota1 = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Nota1

            Case "Nota2"
                If Nota2 = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Nota2

            Case "Variedad"
                If Variedad = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Variedad

            Case "Calibre"
                If Calibre = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Calibre

            Case "Categoria"
                If Categoria = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Categoria

            Case "Origen"
                If Origen = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Origen

            Case "NombreGrupoProducto"
                If NombreGrupoProducto = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreGrupoProducto

            Case "NombreDivisionProducto"
                If NombreDivisionProducto = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreDivisionProducto

            Case "NombreFamiliaProducto"
                If NombreFamiliaProducto = Nothing Then Exit Sub
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreFamiliaProducto

            Case Else
                ' Container-only fields such as IDContenedor or Tolerancia land here when building
                ' a product label, so they print only their prefix.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor
        End Select
    End Sub

End Class
