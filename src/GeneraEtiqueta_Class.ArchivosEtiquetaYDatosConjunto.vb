' Builds label output for a set and works out the file name it is written to. The three
' _ArchivoEtiqueta… routines share one sequence. First they resolve the label type code through
' _TipoEtiqueta, then pick a printer, default _Extension to ".txt", compose the file name and pass
' the label text and name to _GeneraEtiqueta. _Err is checked after each helper, so a failure
' stops the routine before any label is generated. _DatosConjunto is called once per template
' detail, with the same string passed by reference, to grow the label text one field at a time.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Drawing.Printing

Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls



Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Composes the file name from printer, IDUsuario, type code, _IDEtiqueta, file number and
    ''' extension, in that order. For example, printer "P1", user "U7", type code "T", _IDEtiqueta
    ''' 42 and number 1 give "P1U7T421.txt". Because the parts are joined without separators,
    ''' different combinations can produce the same name.
    ''' </summary>
    Private Sub _ArchivoEtiqueta(ByVal CadenaEtiqueta As String,
                                 ByVal iIDTipoEtiqueta As TipoEtiqueta,
                                 Optional ByVal iNumeroArchivo As Integer = 1)
        Dim NombreArchivoEtiqueta As String

        Dim IDTipoEtiqueta As String = ""

        ' A class-level _NumeroArchivo other than 1 overrides the argument, and that includes 0.
        ' The caller's iNumeroArchivo therefore only takes effect while _NumeroArchivo equals 1.
        If Not _NumeroArchivo = 1 Then
            iNumeroArchivo = _NumeroArchivo
        End If

        ' IDTipoEtiqueta is handed to _TipoEtiqueta so that it holds the type code for the file
        ' name. It starts as "" so the concatenation still works if nothing is written to it.
        _TipoEtiqueta(iIDTipoEtiqueta, IDTipoEtiqueta)
        ' _TipoEtiqueta reports problems through _Err rather than by throwing. Leaving here means
        ' no file name is built and _GeneraEtiqueta is never reached.
        If _Err Then
            Exit Sub
        End If
        Dim ImpresoraSelecionada As String = ""

        ' With a String, "= Nothing" is true for both Nothing and "". An explicitly set
        ' IDImpresora wins; otherwise the user's printer is looked up.
        If IDImpresora = Nothing Then
            _UsuarioImpresora(ImpresoraSelecionada)
        Else
            ImpresoraSelecionada = IDImpresora
        End If
        ' This checks _Err after the printer step, which may have come from _UsuarioImpresora. On
        ' the direct IDImpresora branch it simply re-reads the earlier state.
        If _Err Then
            Exit Sub
        End If
        ' The default is stored in the field, not a local. After the first call every later call
        ' reuses ".txt" unless _Extension is changed.
        If _Extension = Nothing Then
            _Extension = ".txt"
        End If

        NombreArchivoEtiqueta = ImpresoraSelecionada & IDUsuario & IDTipoEtiqueta & _
            CStr(_IDEtiqueta) & iNumeroArchivo.ToString & _Extension

        ' The finished text and the composed name go to _GeneraEtiqueta, which is where the label
        ' is actually produced.
        _GeneraEtiqueta(CadenaEtiqueta, _
                        NombreArchivoEtiqueta)

    End Sub
    ''' <summary>
    ''' Packing variant. It always takes the printer from _UsuarioImpresora and ignores IDImpresora.
    ''' It names the file with _EtiquetaMaestra in place of _IDEtiqueta and the file number. Two
    ''' calls with the same printer, user, type and master value therefore yield the same file name.
    ''' </summary>
    Private Sub _ArchivoEtiquetaEmpaque(ByVal CadenaEtiqueta As String,
                                 ByVal iIDTipoEtiqueta As TipoEtiqueta,
                                 Optional ByVal iNumeroArchivo As Integer = 1)
        Dim NombreArchivoEtiqueta As String

        Dim IDTipoEtiqueta As String

        _TipoEtiqueta(iIDTipoEtiqueta, IDTipoEtiqueta)
        If _Err Then
            Exit Sub
        End If
        Dim ImpresoraSelecionada As String = ""
        _UsuarioImpresora(ImpresoraSelecionada)
        If _Err Then
            Exit Sub
        End If
        If _Extension = Nothing Then
            _Extension = ".txt"
        End If

            ' Example: printer "P1", user "U7", type "E" and _EtiquetaMaestra "M5" give
            ' "P1U7EM5.txt".
            NombreArchivoEtiqueta = ImpresoraSelecionada & IDUsuario & IDTipoEtiqueta & _
                _EtiquetaMaestra & _Extension

        _GeneraEtiqueta(CadenaEtiqueta, _
                        NombreArchivoEtiqueta)

    End Sub
    ''' <summary>
    ''' Packing-detail variant. It builds the same name as _ArchivoEtiquetaEmpaque (no _IDEtiqueta
    ''' or file number), but chooses the printer like _ArchivoEtiqueta, preferring IDImpresora.
    ''' </summary>
    Private Sub _ArchivoEtiquetaEmpaqueDetalle(ByVal CadenaEtiqueta As String,
                             ByVal iIDTipoEtiqueta As TipoEtiqueta,
                             Optional ByVal iNumeroArchivo As Integer = 1)
        Dim NombreArchivoEtiqueta As String

        Dim IDTipoEtiqueta As String

        _TipoEtiqueta(iIDTipoEtiqueta, IDTipoEtiqueta)
        If _Err Then
            Exit Sub
        End If
        Dim ImpresoraSelecionada As String = ""
        If IDImpresora = Nothing Then
            _UsuarioImpresora(ImpresoraSelecionada)
        Else
            ImpresoraSelecionada = IDImpresora
        End If
        If _Err Then
            Exit Sub
        End If
        If _Extension = Nothing Then
            _Extension = ".txt"
        End If

        ' The name omits iNumeroArchivo, so detail labels for the same master value share one file
        ' name.
        NombreArchivoEtiqueta = ImpresoraSelecionada & IDUsuario & IDTipoEtiqueta & _
            _EtiquetaMaestra & _Extension

        _GeneraEtiqueta(CadenaEtiqueta, _
                        NombreArchivoEtiqueta)

    End Sub
    ''' <summary>
    ''' Appends one template field to CadenaEtiqueta, which the caller accumulates across calls.
    ''' DetalleEtiqueta.Campo selects which property to print. DetalleEtiqueta.Valor is the fixed
    ''' text placed before the value. When the chosen value is unset, neither the prefix nor the
    ''' value is added, so the whole field drops out of the label.
    ''' </summary>
    Private Sub _DatosConjunto(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)

        Select Case DetalleEtiqueta.Campo

            Case "IDConjunto"
                If Not IDConjunto = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDConjunto.Trim
                End If

            Case "IDBodega"
                ' Numeric fields treat 0 as "not set". A real value of zero is therefore never
                ' printed, and neither is its prefix.
                If Not IDBodega = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDBodega.ToString
                End If

            Case "NombreBodega"
                If Not NombreBodega = Nothing Then
                    ' Mid keeps at most TamanoCampo characters of the trimmed name. For example,
                    ' "Bodega Central" with TamanoCampo 6 prints "Bodega". A shorter name is
                    ' printed whole.
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreBodega.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "IDCompania"
                If Not IDCompania = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDCompania.ToString
                End If

            Case "NombreCompania"
                If Not NombreCompania = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreCompania.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "IDTipoContenedor"
                If Not IDTipoContenedor = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDTipoContenedor.ToString
                End If

            Case "NombreTipoContenedor"
                If Not NombreTipoContenedor = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreTipoContenedor.Trim
                End If

            Case "IDContenedor"
                If Not IDContenedor = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDContenedor.Trim
                End If

            Case "IDDocumentoIngreso"
                If Not IDDocumentoIngreso = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDDocumentoIngreso.Trim
                End If

            Case "IDDetalleIngreso"
                If Not IDDetalleIngreso = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDDetalleIngreso.ToString
                End If

            Case "IDEstadoCalidad"
                If Not IDEstadoCalidad = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDEstadoCalidad.Trim
                End If

            Case "NombreEstadoCalidad"
                If Not NombreEstadoCalidad = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreEstadoCalidad.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "IDProducto"
                If Not IDProducto = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDProducto.Trim.ToString
                End If

            Case "NombreProducto"
                If Not NombreProducto = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreProducto.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "EAN13"
                If Not EAN13 = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & EAN13.Trim
                End If

            Case "DUN14"
                If Not DUN14 = Nothing Then
                    ' DUN14 and UPC128 are appended untrimmed, so any padding in the stored value
                    ' reaches the label.
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & DUN14
                End If

            Case "UPC128"
                If Not UPC128 = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & UPC128
                End If

            Case "IDUnidadMedida"
                If Not IDUnidadMedida = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDUnidadMedida.Trim
                End If

            Case "NombreUnidadMedida"
                If Not NombreUnidadMedida = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreUnidadMedida.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "IDUbicacion"
                If Not IDUbicacion = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDUbicacion.ToString
                End If

            Case "LoteInterno"
                If Not LoteInterno = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & LoteInterno.Trim
                End If

            Case "LoteFabricante"
                If Not LoteFabricante = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & LoteFabricante.Trim
                End If

            Case "LoteProveedor"
                If Not LoteProveedor = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & LoteProveedor.Trim
                End If

            Case "CajaXConjunto"
                If Not CajaXConjunto = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & CajaXConjunto.ToString
                End If

            Case "UnidadXCaja"
                If Not UnidadXCaja = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & UnidadXCaja.ToString
                End If

            Case "Cantidad"
                If Not Cantidad = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Cantidad.ToString
                End If

            Case "Caja"
                ' The box count is recomputed from the quantity before printing. For example,
                ' Cantidad 120 with UnidadXCaja 12 sets _Cajas to 10. If UnidadXCaja is 0 or
                ' negative, _Cajas keeps whatever it held before.
                If UnidadXCaja > 0 Then
                    _Cajas = Cantidad / UnidadXCaja
                End If
                ' The printed value comes from Caja, not from the _Cajas just assigned.
                If Not Caja = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Caja.ToString
                End If

            Case "FechaCaducidad"
                ' For Date fields, "= Nothing" compares with the default Date value. An unassigned
                ' date is skipped, and ConvierteFecha formats any other.
                If Not FechaCaducidad = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFecha(FechaCaducidad)
                End If

            Case "FechaReanalisis"
                If Not FechaReanalisis = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFecha(FechaReanalisis)
                End If

            Case "IDOrigen"
                If Not IDOrigen = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDOrigen
                End If

            Case "NombreOrigen"
                If Not NombreOrigen = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreOrigen
                End If

            Case "IDDestino"
                If Not IDDestino = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & IDDestino
                End If

            Case "NombreDestino"
                If Not NombreDestino = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreDestino
                End If

            Case "NombreEtiqueta"
                If Not NombreEtiqueta = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Mid(NombreEtiqueta.Trim, 1, DetalleEtiqueta.TamanoCampo)
                End If

            Case "Fecha"
                ' Fecha and FechaHora have no unset case. They always print the current day or
                ' moment when the label text is built, not a stored value.
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFecha(Date.Today)

            Case "FechaHora"
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFechaHora(Date.Now)

            Case "FechaDocumento"
                If Not _FechaDocumento = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFecha(_FechaDocumento)
                End If

            Case "Peso"
                ' The check uses the Peso property, but the text printed comes from the _Peso
                ' field.
                If Not Peso = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & _Peso.ToString
                End If

            Case "DocumentoAlternativo"
                If Not _DocumentoAlternativo = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & _DocumentoAlternativo
                End If

            Case "DocumentoReferencia"
                If Not _DocumentoReferencia = Nothing Then
                    ' The test reads the _DocumentoReferencia field, while the printed text comes
                    ' from the DocumentoReferencia property.
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & DocumentoReferencia
                End If

            Case "Contador"
                If Not _Contador = 0 Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & _Contador.ToString
                End If

            Case "FechaFabricacion"
                If Not _FechaFabricacion = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & General_Module.ConvierteFecha(_FechaFabricacion)
                End If

            Case "Especie"
                If Not Especie = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Especie
                End If

            Case "Variedad"
                If Not Variedad = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Variedad
                End If

            Case "Calibre"
                If Not Calibre = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Calibre
                End If

            Case "Categoria"
                If Not Categoria = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Categoria
                End If

            Case "Origen"
                ' Me.Origen names the class member explicitly. This is the same qualifier form as
                ' the other fields, here written out.
                If Not Me.Origen = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Me.Origen
                End If

            Case "NombreGrupoProducto"
                If Not NombreGrupoProducto = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreGrupoProducto
                End If

            Case "NombreDivisionProducto"
                If Not NombreDivisionProducto = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreDivisionProducto
                End If

            Case "NombreFamiliaProducto"
                If Not NombreFamiliaProducto = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & NombreFamiliaProducto
                End If

            Case "IDConjuntoSSCC"
                ' A new EasyWMS_Class is created just to convert the set identifier into its SSCC
                ' form, and it is released right after. The label therefore shows the converted
                ' code rather than the raw IDConjunto.
                Dim Pallet As New EasyWMS_Class

                If Not IDConjunto = Nothing Then
                    CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor & Pallet.ConviertePalletASSCC(IDConjunto)
                End If

                Pallet = Nothing

            Case Else
                ' An unrecognised Campo appends only Valor. This lets templates carry literal text
                ' or printer commands that have no data behind them.
                CadenaEtiqueta = CadenaEtiqueta & DetalleEtiqueta.Valor

        End Select

    End Sub

End Class
