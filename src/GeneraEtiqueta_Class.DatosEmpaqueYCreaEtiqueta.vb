' Builds the printable text of a label one template detail at a time, appending to a string passed
' by reference. _CreaEtiqueta is called once per DetalleEtiqueta in print order. A detail with a
' Campo is routed by the class's _TipoDatos code to a per-group appender such as _DatosEmpaque or
' _DatosEmpaqueDetalle, while a detail without one is written as fixed text. The appenders read
' values from this class's fields, which must hold the record's data before the first call, and
' write Valor as a prefix followed by the value. _CreaEtiqueta adds line breaks afterwards
' according to SaltoLinea.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Web.Mobile
Imports System.Math
Imports System.Web
Imports System.Data.SqlClient
Imports System.Web.HttpServerUtility
Imports System.Web.HttpContext
Imports System.Data.SqlClient.SqlDataReader
Imports System.Resources
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LORSANIX.WebUserControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class GeneraEtiqueta_Class

    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Appends one label field from the packing detail data to CadenaEtiqueta.
    ''' DetalleEtiqueta.Valor is written as a prefix in front of the value, so a field that is
    ''' skipped loses its prefix too. The caller adds any line break afterwards.
    ''' </summary>
    Private Sub _DatosEmpaqueDetalle(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)
        ' Each Case appends at most once per call; a Campo that matches none of these strings goes
        ' to Case Else.
        Select Case DetalleEtiqueta.Campo
            Case "EtiquetaMaestra"
                ' Comparing with Nothing tests against the type's default value. Empty text, and a
                ' zero number if the value is numeric, both count as absent, and the field and its
                ' prefix are left out. EtiquetaMaestra is the only value here that gets trimmed.
                If EtiquetaMaestra <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + EtiquetaMaestra.Trim()
            Case "IDBodega"
                ' IDBodega is converted with ToString; because a zero counts as absent, a
                ' warehouse id of 0 prints neither prefix nor number.
                If IDBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDBodega.ToString
            Case "NombreBodega"
                ' Mid cuts the trimmed name to TamanoCampo characters. For example, "Bodega
                ' Central" with TamanoCampo 6 becomes "Bodega". A shorter name is kept whole, a
                ' size of 0 gives an empty value, and a negative size makes Mid throw.
                If NombreBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreBodega.Trim(), 1, DetalleEtiqueta.TamanoCampo)
            Case "IDCompania"
                If IDCompania <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDCompania.ToString
            Case "NombreCompania"
                ' Same truncation to TamanoCampo as NombreBodega. None of the other text fields
                ' here are cut to length.
                If NombreCompania <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreCompania.Trim(), 1, DetalleEtiqueta.TamanoCampo)
            Case "IDDocumentoSalida"
                ' IDDocumentoSalida is appended as held, with no ToString and no trimming.
                If IDDocumentoSalida <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDDocumentoSalida
            Case "IDDetalleSalida"
                ' IDDetalleSalida and the IDSubDetalleSalida below are converted with ToString,
                ' and a zero in either leaves that field and its prefix out.
                If IDDetalleSalida <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDDetalleSalida.ToString
            Case "IDSubDetalleSalida"
                If IDSubDetalleSalida <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDSubDetalleSalida.ToString
            Case "IDAnden"
                If IDAnden <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDAnden.ToString

            Case "Peso"
                ' A Peso of zero or empty is omitted in the same way as an empty text field.
                If Peso <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Peso.ToString
            Case "IDEmbarque"
                ' This path reads the underscored _IDEmbarque, while _DatosEmpaque reads
                ' IDEmbarque for the same Campo.
                If _IDEmbarque <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + _IDEmbarque
            Case "IDProducto"
                ' The template name IDProducto reads IDProductoDet here, and IDEstadoCalidad,
                ' IDTipoLote and Lote likewise read their Det members, so the detail and packing
                ' paths keep separate product values.
                If IDProductoDet <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDProductoDet
            Case "NombreProducto"
                If NombreProducto <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreProducto
            Case "IDEstadoCalidad"
                If IDEstadoCalidadDet <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDEstadoCalidadDet
            Case "IDTipoLote"
                If TipoLoteDet <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + TipoLoteDet
            Case "Lote"
                If LoteDet <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + LoteDet
            Case "CantidadSurtida"
                ' A picked quantity of zero is treated as absent and leaves no prefix on the
                ' label.
                If CantidadSurtida <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + CantidadSurtida.ToString


            Case "IDDestino"
                If IDDestino <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDDestino

            Case "NombreDestino"
                If NombreDestino <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreDestino

            Case "EAN13"
                ' EAN13 is appended exactly as held; no length or check-digit handling happens
                ' here.
                If EAN13 <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + EAN13

            Case "PesoE"
                If PesoE <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + PesoE.ToString
            ' The template name Volumen reads VolumenE, and PesoE is a Campo separate from Peso,
            ' so templates must use these exact names.
            Case "Volumen"
                If VolumenE <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + VolumenE.ToString
            Case "Destinatario"
                If Destinatario <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Destinatario

            Case "IDUsuario"
                If IDUsuario <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDUsuario

            Case "FechaHoraEmpaque"
                ' CStr formats the date with the current culture, so the printed date format
                ' follows the server's culture settings.
                If FechaHoraEmpaque <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + CStr(FechaHoraEmpaque)
            Case "NombreBascula"
                If NombreBascula <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreBascula
            Case "Total"
                ' Total is converted with ToString, and a zero total is left out.
                If Total <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Total.ToString

            Case "callecia"
                ' The lowercase names from callecia to cpcia carry the company address parts and
                ' must be written in templates exactly in this case.
                If callecia <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + callecia
            Case "colcia"
                If colcia <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + colcia
            Case "delegacioncia"
                If delegacioncia <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + delegacioncia
            Case "edocia"
                If edocia <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + edocia
            Case "paiscia"
                If paiscia <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + paiscia
            Case "cpcia"
                If cpcia <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + cpcia
            Case "RazonBodega"
                ' The Bodega address fields follow the same pattern for the warehouse, starting
                ' with RazonBodega.
                If RazonBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + RazonBodega
            Case "CalleBodega"
                If CalleBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + CalleBodega
            Case "ColBodega"
                If ColBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + ColBodega
            Case "DelBodega"
                If DelBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + DelBodega
            Case "EdoBodega"
                If EdoBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + EdoBodega
            Case "CPBodega"
                If CPBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + CPBodega

            Case "IDTipoSalida"
                ' The absence test runs before ToString, so a zero IDTipoSalida is skipped rather
                ' than printed as 0.
                If IDTipoSalida <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDTipoSalida.ToString
            Case "NombreTipoSalida"
                If NombreTipoSalida <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreTipoSalida
            Case "DocumentoAlternativo"
                If DocumentoAlternativo <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + DocumentoAlternativo

            Case "DocumentoReferencia"
                If DocumentoReferencia <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + DocumentoReferencia
            Case "Observacion"
                If Observacion <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Observacion
            Case "Nota1"
                If Nota1 <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Nota1
            Case "Nota2"
                If Nota2 <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Nota2
            Case "TotalPzs"
                ' TotalPzs is appended without ToString, unlike Total above.
                If TotalPzs <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + TotalPzs
            Case "Leyenda"
                If Leyenda <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Leyenda
            Case "Especie"
                If Especie <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Especie
            Case "Variedad"
                If Variedad <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Variedad
            Case "Calibre"
                If Calibre <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Calibre
            Case "Categoria"
                If Categoria <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Categoria
            Case "IDUsuarioEmpaque"
                If IDUsuarioEmpaque <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDUsuarioEmpaque
            ' An unrecognised field name still prints its Valor text, with no data after it.
            Case Else

                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor

        End Select

    End Sub

    ''' <summary>
    ''' Appends one label field from the packing label data (EtiquetaEmpaque, ReimprimeEtiquetaEmpaque)
    ''' to CadenaEtiqueta, in the same way as _DatosEmpaqueDetalle.
    ''' </summary>
    Private Sub _DatosEmpaque(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)
        ' This path shares only part of its Campo names with the detail path. EtiquetaEmpaque, the
        ' destination address parts, PesoTeorico, PesoBascula, label numbering, Factura,
        ' UsuarioSurtio and Fecha are handled only here.
        Select Case DetalleEtiqueta.Campo
            Case "EtiquetaMaestra"
                If EtiquetaMaestra <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + EtiquetaMaestra.Trim()
            Case "EtiquetaEmpaque"
                ' The packing label's own identifier is read from sEtiquetaEmpaque.
                If sEtiquetaEmpaque <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + sEtiquetaEmpaque
            Case "IDBodega"
                If IDBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDBodega.ToString
            Case "NombreBodega"
                ' The same TamanoCampo cut as in _DatosEmpaqueDetalle; for example, with
                ' TamanoCampo 6 only the first six characters of the trimmed name print.
                If NombreBodega <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreBodega.Trim(), 1, DetalleEtiqueta.TamanoCampo)
            Case "IDCompania"
                If IDCompania <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDCompania.ToString
            Case "NombreCompania"
                If NombreCompania <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Mid(NombreCompania.Trim(), 1, DetalleEtiqueta.TamanoCampo)
            Case "IDUsuario"
                If IDUsuario <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDUsuario
            Case "IDDocumentoSalida"
                If IDDocumentoSalida <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDDocumentoSalida
            Case "IDEmbarque"
                If IDEmbarque <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDEmbarque
            Case "IDDestino"
                If IDDestino <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDDestino
            Case "NombreDestino"
                If NombreDestino <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreDestino
            Case "IDTipoSalida"
                If IDTipoSalida <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDTipoSalida.ToString
            Case "NombreTipoSalida"
                If NombreTipoSalida <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreTipoSalida
            Case "IDAnden"
                ' IDAnden is appended here without ToString, while the detail path converts it.
                If IDAnden <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDAnden
            Case "CalleNumero"
                If CalleNumero <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + CalleNumero
            Case "ColoniaPoblacion"
                If ColoniaPoblacion <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + ColoniaPoblacion
            Case "DelegacionMunicipio"
                If DelegacionMunicipio <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + DelegacionMunicipio
            Case "EstadoFederativo"
                If EstadoFederativo <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + EstadoFederativo
            Case "CodigoPostal"
                If CodigoPostal <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + CodigoPostal
            Case "Telefono"
                If Telefono <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Telefono
            Case "RFC"
                If RFC <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + RFC
            Case "PesoTeorico"
                ' PesoTeorico and PesoBascula are separate fields, so a template can print both
                ' weights on one label.
                If PesoTeorico <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + PesoTeorico
            Case "PesoBascula"
                If PesoBascula <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + PesoBascula
            Case "NombreBascula"
                If NombreBascula <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NombreBascula
            Case "NumeroEtiqueta"
                ' The template names NumeroEtiqueta and NumeroEtiquetas read NumeroDeEtiqueta and
                ' NumeroDeEtiquetas; a Campo misspelt by one letter falls to Case Else and prints
                ' only its prefix.
                If NumeroDeEtiqueta <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NumeroDeEtiqueta
            Case "NumeroEtiquetas"
                If NumeroDeEtiquetas <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + NumeroDeEtiquetas
            Case "FechaHora"
                ' Like FechaHoraEmpaque, FechaHora is turned into text by CStr under the server's
                ' culture.
                If FechaHora <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + CStr(FechaHora)
            Case "Factura"
                If Factura <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Factura
            Case "UsuarioSurtio"
                ' The person who picked is read through the underscored _UsuarioSurtio field.
                If _UsuarioSurtio <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + _UsuarioSurtio
            Case "IDProducto"
                If IDProducto <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + IDProducto
            Case "Cantidad"
                ' A Cantidad of zero is skipped along with its prefix.
                If Cantidad <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Cantidad.ToString
            Case "Observacion"
                If Observacion <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Observacion
            Case "Nota1"
                If Nota1 <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Nota1
            Case "Nota2"
                If Nota2 <> Nothing Then CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Nota2
            Case "Fecha"
                ' Fecha has no absence test and prints whenever the template asks for it. It uses
                ' the day the text is built, not a stored date, so a reprint shows the reprint
                ' day.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + General_Module.ConvierteFecha(Date.Today)
            Case Else

                ' As in _DatosEmpaqueDetalle, an unknown Campo leaves only its prefix text.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor

        End Select

    End Sub

    ''' <summary>
    ''' Adds one detail line to the label text. CadenaEtiqueta builds up across calls, so details
    ''' must be passed in print order.
    ''' </summary>
    Private Sub _CreaEtiqueta(ByRef CadenaEtiqueta As String, ByVal DetalleEtiqueta As DetalleEtiqueta_Class)


        ' A detail with no Campo is fixed text. An empty Campo also counts as Nothing here, so it
        ' takes this fixed-text path.
        If DetalleEtiqueta.Campo <> Nothing Then

            ' _TipoDatos picks the data group the field is read from. A code not listed here, such
            ' as 10 or 11, appends no field text, but the line break below is still applied.
            Select Case _TipoDatos
                ' _TipoDatos is not changed here, so the same data group is used for every detail
                ' passed in a sequence of calls.
                Case 1 '"Inventario"
                    _DatosInventario(CadenaEtiqueta, DetalleEtiqueta)
                Case 2 '"Ingreso"
                    _DatosIngreso(CadenaEtiqueta, DetalleEtiqueta)
                Case 3 '"Empaque"
                    _DatosEmpaque(CadenaEtiqueta, DetalleEtiqueta)
                Case 4 '"CargaCamion"
                    _DatosCargaCamion(CadenaEtiqueta, DetalleEtiqueta)
                Case 5 '"Ubicacion"
                    _DatosUbicacion(CadenaEtiqueta, DetalleEtiqueta)
                Case 6 '"Producto"
                    _DatosProducto(CadenaEtiqueta, DetalleEtiqueta)
                Case 7 '"Contenedor"
                    _DatosContenedor(CadenaEtiqueta, DetalleEtiqueta)
                Case 8 '"Conjunto"
                    _DatosConjunto(CadenaEtiqueta, DetalleEtiqueta)
                Case 9 '"Salida Retail"
                    _DatosSalidaRetail(CadenaEtiqueta, DetalleEtiqueta)
                ' Codes 3 and 12 both carry packing data but read different field sets, so the
                ' same Campo, such as IDProducto, can print different members.
                Case 12 ' Datos Empaque Detalle
                    _DatosEmpaqueDetalle(CadenaEtiqueta, DetalleEtiqueta)

            End Select

            ' A data field gets a CR LF only when SaltoLinea is exactly "SI". Any other value,
            ' empty included, continues on the same line.
            If DetalleEtiqueta.SaltoLinea = "SI" Then
                ' Example: with _TipoDatos 3, Campo IDBodega, Valor BOD: and IDBodega 7,
                ' SaltoLinea SI gives BOD:7 then CR LF. With IDBodega 0 only the CR LF is added,
                ' which leaves an empty line.
                CadenaEtiqueta = CadenaEtiqueta + Chr(13) + Chr(10)
            End If
        Else
            ' Fixed text follows the opposite default from data fields: it gets a line break
            ' unless SaltoLinea is exactly "NO", so an empty SaltoLinea does break here.
            If DetalleEtiqueta.SaltoLinea = "NO" Then
                ' Fixed text is appended whole, and TamanoCampo is not applied to it, so the
                ' following detail continues on the same line.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor
            Else
                ' Example: Valor ENVIO with SaltoLinea empty or SI appends ENVIO followed by CR
                ' LF.
                CadenaEtiqueta = CadenaEtiqueta + DetalleEtiqueta.Valor + Chr(13) + Chr(10)
            End If
        End If
    End Sub

End Class
