' Builds the printable text of a label by expanding its stored field rows and repeating that text
' once per set, box or piece, according to the print level. _NivelImpresion picks the levels.
' _NivelCajas and _NivelPiezas set the shared _Cantidad before each call to _DetalleEtiqueta, and
' every pass appends to the same ByRef string. The _Datos methods load product, incoming document
' and label data into class fields, and any failure is copied into _Err and _ErrorStr rather than
' thrown. _DetalleEtiquetaDetalle builds a packing label whose rows marked SI take their value, by
' position, from a grouped picking query for one master label.
Imports Microsoft.VisualBasic
Imports System.Linq
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class


#Region "Variables"

#End Region
#Region "Seleccion de archivos"
    ''' <summary>
    ''' Appends one label's text to CadenaEtiqueta, or several identical copies when
    ''' _NumeroDeEtiquetas is above 1. The text comes from the DetalleEtiqueta rows for IDEtiqueta,
    ''' each handed to _CreaEtiqueta with a fixed field size of 40. An empty row set or a failed
    ''' query sets _Err and _ErrorStr and appends nothing.
    ''' </summary>
    Private Sub _DetalleEtiqueta(ByRef CadenaEtiqueta As String)

        Dim Etiqueta As New DetalleEtiqueta_Class
        Dim ds As DataSet = Nothing
        Dim dt As DataTable = Nothing
        Dim i As Integer = 0
        Etiqueta.IDEtiqueta = IDEtiqueta
        ds = Etiqueta.Selecciona
        If Not Etiqueta.Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                Dim CadenaNueva As String
                ' i counts rows alongside the loop and indexes dt.Rows, so it must be bumped once
                ' per row. Null Campo and Valor become Nothing, while SaltoLinea is converted
                ' directly and must not be null.
                For Each dr As DataRow In dt.Rows

                    Etiqueta.Campo = IIf(dt.Rows(CInt(i)).IsNull("Campo"), Nothing, dt.Rows(CInt(i))("Campo"))
                    Etiqueta.TamanoCampo = CInt(40)
                    Etiqueta.SaltoLinea = CStr(dt.Rows(CInt(i))("SaltoLinea"))
                    Etiqueta.Valor = IIf(dt.Rows(CInt(i)).IsNull("Valor"), Nothing, dt.Rows(CInt(i))("Valor"))

                    _CreaEtiqueta(CadenaNueva, Etiqueta)
                    i += +1
                Next
                ' With _NumeroDeEtiquetas = 3 the output is CadenaNueva three times, each followed
                ' by a line break, plus one more break. The counter is then reset to 1, so later
                ' calls append a single copy unless it is set again.
                If _NumeroDeEtiquetas > 1 Then
                    Dim CadenaGranTotal As String
                    Dim j As Integer
                    For j = 0 To _NumeroDeEtiquetas - 1
                        CadenaGranTotal += CadenaNueva + vbCrLf
                    Next
                    _NumeroDeEtiquetas = 1
                    CadenaEtiqueta += CadenaGranTotal + vbCrLf

                Else
                    CadenaEtiqueta += CadenaNueva
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleEtiqueta para el IDEtiqueta " + Etiqueta.IDEtiqueta.ToString
            End If
        Else
            _Err = Etiqueta.Err
            _ErrorStr = Etiqueta.ErrorStr
        End If

        ' Both the set and the table are released on every path, including the error branches,
        ' where dt may still be Nothing.
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        Etiqueta = Nothing
    End Sub

    ''' <summary>
    ''' Prints one label per piece. The count is read from Cantidad once, as a VB For bound is
    ''' evaluated once, and _Cantidad is set to 1 before each call so every label shows a single
    ''' unit. A Cantidad of 0 or less prints nothing.
    ''' </summary>
    Private Sub _NivelPiezas(ByRef CadenaEtiqueta As String)
        Dim i As Integer


        Dim Cantidad2 As Integer
        Cantidad2 = CInt(Me.Cantidad)
        For i = 1 To Cantidad2
            _Cantidad = 1
            _DetalleEtiqueta(CadenaEtiqueta)
        Next

    End Sub

    ''' <summary>
    ''' Returns how many boxes a quantity fills, counting a partial box as a whole one, and passes
    ''' back in RestoCajas the units left over for that partial box. For 25 units at 10 per box,
    ''' Fix(2.5) gives 2, the remainder 5 adds a box, and the result is 3 with RestoCajas = 5.
    ''' </summary>
    Private Function _CuentaCajas(ByVal dCantidad As Double, ByVal dUnidadXCaja As Double, ByRef RestoCajas As Integer) As Integer
        Dim dNumeroCajas As Double
        ' Stays 0 when the division or conversion throws, so callers print no boxes.
        _CuentaCajas = 0
        Try
            dNumeroCajas = dCantidad / dUnidadXCaja
            dNumeroCajas = Fix(dNumeroCajas)
            ' The remainder is rounded up to a whole number. At 20.3 units the remainder 0.3
            ' becomes 1, so an extra box is counted. At 25.5 units it becomes 6. A zero
            ' UnidadXCaja gives a NaN remainder, CInt throws, and the catch returns 0 boxes with
            ' _Err set.
            RestoCajas = CInt(Math.Ceiling(dCantidad Mod dUnidadXCaja))
            If RestoCajas > 0 Then
                dNumeroCajas += 1
            End If
            _CuentaCajas = CInt(dNumeroCajas)
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString
        End Try
    End Function

    ''' <summary>
    ''' Prints one label per box counted by _CuentaCajas. When everything fits in one box, the
    ''' current _Cantidad is left as it is. Otherwise the first label carries the leftover units and
    ''' the rest carry a full box: 25 units at 10 per box give labels of 5, 10 and 10, and 30 units
    ''' give three of 10 because the leftover is 0.
    ''' </summary>
    Private Sub _NivelCajas(ByRef CadenaEtiqueta As String)

        Dim i As Integer
        Dim ContCajasNivel As Integer
        Dim dRestoCajas As Integer
        ContCajasNivel = _CuentaCajas(Me.Cantidad, Me.UnidadXCaja, dRestoCajas)
        For i = 1 To ContCajasNivel

            ' A positive Cantidad up to UnidadXCaja yields a single box from _CuentaCajas (for 6
            ' at 10, Fix gives 0 and the remainder 6 adds one), so this branch prints once.
            If Me.Cantidad <= Me.UnidadXCaja Then
                'Sólo se imprime la cantidad
                _DetalleEtiqueta(CadenaEtiqueta)
            Else
                If i = 1 Then
                    'Trabajando con la propiedad cantidad completa !!!
                    If dRestoCajas = 0 Then
                        _Cantidad = Me.UnidadXCaja
                        _DetalleEtiqueta(CadenaEtiqueta)
                    Else
                        _Cantidad = dRestoCajas
                        _DetalleEtiqueta(CadenaEtiqueta)
                    End If

                Else
                    _Cantidad = Me.UnidadXCaja
                    _DetalleEtiqueta(CadenaEtiqueta)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' The set level is one label for the whole quantity, using whatever _Cantidad already holds.
    ''' </summary>
    Private Sub _NivelConjunto(ByRef CadenaEtiqueta As String)
        _DetalleEtiqueta(CadenaEtiqueta)
    End Sub
    ''' <summary>
    ''' Chooses which levels to print for IDNivelImpresionEtiqueta. Combined levels run in the fixed
    ''' order set, boxes, pieces, all appending to the same CadenaEtiqueta, so the set label comes
    ''' first. A value matching no case appends nothing.
    ''' </summary>
    Private Sub _NivelImpresion(ByRef CadenaEtiqueta As String)
        Select Case IDNivelImpresionEtiqueta
            Case NivelImpresionEtiqueta.Conjunto
                _NivelConjunto(CadenaEtiqueta)
            Case NivelImpresionEtiqueta.Cajas
                _NivelCajas(CadenaEtiqueta)
            Case NivelImpresionEtiqueta.Piezas
                _NivelPiezas(CadenaEtiqueta)
            Case NivelImpresionEtiqueta.ConjuntoCajas
                _NivelConjunto(CadenaEtiqueta)

                _NivelCajas(CadenaEtiqueta)
            Case NivelImpresionEtiqueta.ConjuntoPiezas
                _NivelConjunto(CadenaEtiqueta)

                _NivelPiezas(CadenaEtiqueta)
            Case NivelImpresionEtiqueta.ConjuntoCajasPiezas
                _NivelConjunto(CadenaEtiqueta)
                _NivelCajas(CadenaEtiqueta)
                _NivelPiezas(CadenaEtiqueta)

        End Select
    End Sub

    ''' <summary>
    ''' Loads the product for IDCompania and IDProducto and copies its barcodes and descriptive
    ''' fields into the class, resolving the group, family and division IDs to names through
    ''' EntidadABC_Class.readIndex. On failure only _Err and _ErrorStr change, leaving earlier
    ''' values in the fields.
    ''' </summary>
    Private Sub _DatosProducto()

        Dim Producto As New Producto_Class
        Dim DivisionConjunto As New DivisionConjunto_Class

        Producto.IDCompania = IDCompania
        Producto.IDProducto = IDProducto.ToString
        Producto.SeleccionaProceso()
        If Not Producto.Err Then
            _EAN13 = Producto.EAN13
            _UPC128 = Producto.UPC128
            _DUN14 = Producto.DUN14
            _Especie = Producto.Especie
            _Variedad = Producto.Variedad
            _Calibre = Producto.Calibre
            _Categoria = Producto.Categoria
            _Origen = Producto.Origen
            _NombreGrupoProducto = EntidadABC_Class.readIndex(Producto.IDGrupoProducto, EntidadABC_Class.Entidad.GrupoProducto)
            _NombreFamiliaProducto = EntidadABC_Class.readIndex(Producto.IDFamiliaProducto, EntidadABC_Class.Entidad.FamiliaProducto)
            _NombreDivisionProducto = EntidadABC_Class.readIndex(Producto.IDDivisionProducto, EntidadABC_Class.Entidad.DivisionProducto)
        Else
            _Err = Producto.Err
            _ErrorStr = Producto.ErrorStr
        End If

        Producto = Nothing
    End Sub

    ''' <summary>
    ''' Reads the incoming document by its key and keeps its origin, alternate and reference
    ''' document numbers and date for the label; errors are copied to _Err and _ErrorStr.
    ''' </summary>
    Private Sub _DatosDocumentoIngreso()

        Dim DocumentoIngreso As New DocumentoIngreso_Class
        DocumentoIngreso.IDDocumentoIngreso = IDDocumentoIngreso
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If Not DocumentoIngreso.Err Then
            _IDOrigen = DocumentoIngreso.IDOrigen
            _NombreOrigen = DocumentoIngreso.NombreOrigen
            _DocumentoAlternativo = DocumentoIngreso.DocumentoAlternativo
            _FechaDocumento = DocumentoIngreso.FechaDocumento
            _DocumentoReferencia = DocumentoIngreso.DocumentoReferencia
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
        End If

        DocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Fetches the label's name and file extension by IDEtiqueta, copying any error to _Err and
    ''' _ErrorStr.
    ''' </summary>
    Private Sub _DatosEtiqueta()

        Dim Etiqueta As New Etiqueta_Class
        Etiqueta.IDEtiqueta = IDEtiqueta
        Etiqueta.SeleccionaProceso()
        If Not Etiqueta.Err Then
            _NombreEtiqueta = Etiqueta.Nombre
            _Extension = Etiqueta.Extension
        Else
            _Err = Etiqueta.Err
            _ErrorStr = Etiqueta.ErrorStr
        End If
        Etiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Builds a packing label for EtiquetaMaestra and appends it once to CadenaEtiqueta, ignoring
    ''' _NumeroDeEtiquetas. Rows whose Detalle is SI take their data from the picking query instead
    ''' of _CreaEtiqueta. reg is added to each such row's DetalleNum to shift which picking row is
    ''' read.
    ''' </summary>
    Public Sub _DetalleEtiquetaDetalle(ByRef CadenaEtiqueta As String, ByRef EtiquetaMaestra As String, ByVal reg As Integer)

        Dim Etiqueta As New DetalleEtiqueta_Class
        Dim ds As DataSet = Nothing
        Dim dt As DataTable = Nothing
        Dim i As Integer = 0


        Etiqueta.IDEtiqueta = IDEtiqueta
        ds = Etiqueta.Selecciona
        If Not Etiqueta.Err Then

            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                Dim ds2 As DataSet
                Dim CadenaNueva As String
                Dim CadenaDetalleEtiqueta As String

                'cargarlos datos para el empaque
                CargarPropiedades(EtiquetaMaestra)
                ' The picking rows are fetched once and shared by every SI row below.
                ds2 = DetalleSurtidoEtiqueta(EtiquetaMaestra)

                For Each dr As DataRow In dt.Rows

                    Etiqueta.Campo = IIf(dt.Rows(CInt(i)).IsNull("Campo"), Nothing, dt.Rows(CInt(i))("Campo"))
                    Etiqueta.TamanoCampo = CInt(40)
                    Etiqueta.SaltoLinea = CStr(dt.Rows(CInt(i))("SaltoLinea"))
                    Etiqueta.Valor = IIf(dt.Rows(CInt(i)).IsNull("Valor"), Nothing, dt.Rows(CInt(i))("Valor"))
                    Etiqueta.Detalle = IIf(dt.Rows(CInt(i)).IsNull("Detalle"), Nothing, dt.Rows(CInt(i))("Detalle"))
                    ' For an SI row, Valor is appended as a fixed prefix followed by the picking
                    ' value. With DetalleNum 1 and reg 2 the value comes from the third picking
                    ' row, column Campo. A missing row yields Nothing, which concatenates as
                    ' empty, so only Valor appears.
                    If Etiqueta.Detalle = "SI" Then
                        Etiqueta.DetalleNum = IIf(dt.Rows(CInt(i)).IsNull("DetalleNum"), Nothing, dt.Rows(CInt(i))("DetalleNum"))
                        CadenaDetalleEtiqueta = DetalleEtiquetaEmpaque(EtiquetaMaestra, Etiqueta.Campo, Etiqueta.DetalleNum + reg, ds2)
                        CadenaNueva += Etiqueta.Valor + CadenaDetalleEtiqueta
                    Else
                        _CreaEtiqueta(CadenaNueva, Etiqueta)
                    End If
                    i += +1
                Next
                ' CadenaNueva starts as Nothing, which VB concatenation treats as an empty string.
                CadenaEtiqueta += CadenaNueva
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleEtiqueta para el IDEtiqueta " + Etiqueta.IDEtiqueta.ToString
            End If
        Else
            _Err = Etiqueta.Err
            _ErrorStr = Etiqueta.ErrorStr
        End If

        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        Etiqueta = Nothing
    End Sub

    ''' <summary>
    ''' Returns the value of column Campo from the row whose 1-based position equals NoDetalle, or
    ''' Nothing when no row has that position or the value is null. Campo must name a column of the
    ''' picking query, and NoDetalle must convert to a number.
    ''' </summary>
    Private Function DetalleEtiquetaEmpaque(ByVal EtiquetaMaestra As String, ByVal Campo As String, ByVal NoDetalle As String, ByVal DS As DataSet) As String

        Dim dt As DataTable
        Dim i As Integer = 0
        Dim Cad As String = Nothing
        dt = DS.Tables(0)
        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows

                ' Every row is checked, but positions are unique, so at most one assignment takes
                ' place.
                If CInt(i + 1) = CDbl(NoDetalle) Then
                    Cad = IIf(dt.Rows(CInt(i)).IsNull(Campo), Nothing, dt.Rows(CInt(i))(Campo))
                End If
                i += +1
            Next
        End If

        DetalleEtiquetaEmpaque = Cad


    End Function

    ''' <summary>
    ''' Returns the picking lines packed under one master label, grouped by document line, product
    ''' and lot with CantidadSurtida and Peso summed. They are joined to warehouse, company,
    ''' product, outgoing document, destination, recipient, packing label, exit type and scale data.
    ''' Lookups that may have no match use LEFT JOIN, so those columns come back null instead of
    ''' dropping the row.
    ''' </summary>
    Public Function DetalleSurtidoEtiqueta(ByVal EtiquetaMaestra As String) As DataSet


        Dim cADM As New DBNew_Class
        Dim resultado As DataSet
        Dim cadena As String

        cadena = " SELECT RS.IDCompania,C.Nombre NombreCompania, c.CalleNumero callecia,c.ColoniaPoblacion colcia,c.DelegacionMunicipio delegacioncia,c.EstadoFederativo edocia,c.Pais paiscia, " + vbCrLf
        cadena += "c.CodigoPostal cpcia,B.IDBodega, B.Nombre NombreBodega,b.razonsocial RazonBodega,b.CalleNumero CalleBodega,B.ColoniaPoblacion ColBodega,B.DelegacionMunicipio DelBodega," + vbCrLf
        cadena += "B.EstadoFederativo EdoBodega,B.CodigoPostal CPBodega,ds.IDTipoSalida,ts.Nombre NombreSalida,RS.IDDocumentoSalida,DS.DocumentoAlternativo,DS.DocumentoReferencia,ds.Observacion,DS.Nota1," + vbCrLf
        cadena += "DS.Nota2,RS.IDDetalleSalida,RS.IDSubDetalleSalida,RS.IDEmbarque,RS.EtiquetaMaestra, " + vbCrLf
        ' TotalPzs sums every picked quantity for the master label, so each grouped row carries
        ' the same total.
        cadena += "(select SUM(cantidadsurtida)from RegistroSurtido where EtiquetaMaestra=RS.EtiquetaMaestra)TotalPzs," + vbCrLf
        cadena += "(select max(TC.FechaHora) from TransConjunto as TC(NOLOCK) where  TC.IDTipoTransaccion=66 " + vbCrLf
        cadena += "and TC.IDBodega=RS.IDBodega and TC.IDCompania=RS.IDCompania and TC.IDDocumentoSalida=RS.IDDocumentoSalida and  TC.IDDetalleSalida=RS.IDDetalleSalida " + vbCrLf
        cadena += "and  TC.IDSubDetalleSalida=RS.IDSubDetalleSalida and TC.EtiquetaMaestra=RS.EtiquetaMaestra and TC.IDConjunto=RS.IDConjunto and TC.IDProducto=RS.IDProducto" + vbCrLf
        cadena += "group by RS.IDBodega,RS.IDConjunto) 'FechaHoraEmpaque'," + vbCrLf
        cadena += "Bas.Nombre NombreBascula," + vbCrLf
        cadena += "P.EAN13,RS.IDProducto,P.Nombre NombreProducto,p.Leyenda,p.Especie,p.Variedad,p.Calibre,p.Categoria," + vbCrLf
        cadena += "sum(RS.cantidadsurtida) CantidadSurtida,RS.IDEstadoCalidad,RS.IDTipoLote, RS.Lote,RS.IDAnden,RS.IDUsuario,sum(RS.Peso)Peso,DS.IDDestino,D.Nombre NombreDestino, " + vbCrLf
        ' Each address part is swapped for an empty string when null, because adding NULL to a
        ' string in SQL Server makes the whole Destinatario NULL.
        cadena += "(CASE WHEN DE.CalleNumero is NULL THEN '' else DE.CalleNumero end + ' ' + CASE WHEN DE.ColoniaPoblacion is NULL THEN '' else DE.ColoniaPoblacion end + ' ' + " + vbCrLf
        cadena += "CASE WHEN DE.DelegacionMunicipio is NULL THEN '' else DE.DelegacionMunicipio end  + ' ' + CASE WHEN DE.EstadoFederativo is NULL THEN '' else DE.EstadoFederativo end  + ' ' + " + vbCrLf
        cadena += "CASE WHEN DE.Pais is NULL THEN '' ELSE DE.Pais END  + ' ' + CASE WHEN DE.CodigoPostal is NULL then '' else DE.CodigoPostal end ) as Destinatario, " + vbCrLf
        cadena += "EE.Peso PesoEmpaque,EE.Volumen " + vbCrLf
        cadena += ",(Select Top 1(IDUsuario) FROM TransConjunto(NOLOCK) WHERE IDTipoTransaccion =66 AND RS.IDDocumentoSalida=IDDocumentoSalida AND RS.IDDetalleSalida=IDDetalleSalida ORDER BY FechaHora Desc) IDUsuarioEmpaque " + vbCrLf
        cadena += "FROM RegistroSurtido RS(NOLOCK)  inner join Bodega B(NOLOCK) on B.IDBodega=RS.IDBodega" + vbCrLf
        cadena += "INNER JOIN Compania C(NOLOCK) on C.IDCompania=RS.IDCompania" + vbCrLf
        cadena += "INNER JOIN Producto P(NOLOCK) on P.IDCompania=RS.IDCompania and P.IDProducto=RS.IDProducto" + vbCrLf
        cadena += "INNER JOIN DocumentoSalida DS(NOLOCK) on RS.IDCompania=DS.IDCompania and RS.IDDocumentoSalida=DS.IDDocumentoSalida " + vbCrLf
        cadena += "LEFT JOIN Destino D(NOLOCK) on DS.IDDestino=D.IDDestino" + vbCrLf
        cadena += "LEFT JOIN DestinatarioEmpaque DE(NOLOCK) on DS.IDDocumentoSalida=DE.IDDocumentoSalida" + vbCrLf
        cadena += "LEFT JOIN EtiquetaEmpaque EE(NOLOCK) on EE.etiquetaempaque=RS.EtiquetaMaestra" + vbCrLf
        cadena += "LEFT join TipoSalida ts(NOLOCK) on DS.IDTipoSalida=ts.IDTipoSalida" + vbCrLf
        cadena += "LEFT JOIN Bascula Bas(NOLOCK) on EE.IDBascula=Bas.IDBascula and Bas.IDBodega=RS.IDBodega" + vbCrLf
        ' Single quotes in EtiquetaMaestra are doubled so the value stays inside the SQL literal.
        cadena += "WHERE RS.etiquetamaestra='" & Replace(EtiquetaMaestra, "'", "''") & "' " + vbCrLf
        ' The query has no ORDER BY, so the positions DetalleEtiquetaEmpaque counts follow the
        ' order in which the server returns the groups.
        cadena += "GROUP BY RS.IDDocumentosalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida,RS.IDProducto,P.Nombre ,RS.IDCompania,C.Nombre , B.IDBodega, B.Nombre," + vbCrLf
        cadena += "RS.IDEmbarque,RS.EtiquetaMaestra,RS.IDEstadoCalidad,RS.IDTipoLote, RS.Lote,RS.IDAnden,P.EAN13,DS.IDDestino,D.Nombre,DE.CalleNumero,DE.ColoniaPoblacion," + vbCrLf
        cadena += "DE.DelegacionMunicipio,DE.EstadoFederativo,DE.Pais,DE.CodigoPostal,EE.Volumen,c.CalleNumero ,c.ColoniaPoblacion ,c.DelegacionMunicipio ,c.EstadoFederativo ," + vbCrLf
        cadena += "c.Pais ,c.CodigoPostal,b.razonsocial ,b.CalleNumero ,B.ColoniaPoblacion ,B.DelegacionMunicipio ,B.EstadoFederativo ,B.CodigoPostal ,rs.IDUsuario," + vbCrLf
        cadena += "DS.DocumentoAlternativo,DS.DocumentoReferencia,DS.IDTipoSalida,ts.Nombre," + vbCrLf
        cadena += "DS.Observacion,DS.Nota1,DS.Nota2,p.Leyenda,p.Especie,p.Variedad,p.Calibre,p.Categoria,Bas.Nombre,EE.Peso,RS.IDBodega,RS.IDConjunto" + vbCrLf

        ' The result set goes back to the caller, and the query object is disposed before
        ' returning.
        resultado = cADM.ObtienConsulta(cadena)
        DetalleSurtidoEtiqueta = resultado
        If resultado IsNot Nothing Then
            resultado.Dispose()
            resultado = Nothing
        End If
        cADM.Dispose()
        cADM = Nothing

    End Function

#End Region
End Class
